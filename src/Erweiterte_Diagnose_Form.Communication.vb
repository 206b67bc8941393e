' Supplies the diagnostics form with a histogram painter, text formatters for durations and
' distances, two-dimensional array resizers, a tick-counted delay and the serial request/reply
' exchange with the connected device. Every request goes through SendFrame, which flushes stale
' input and sends five bytes plus a folded-sum checksum. The matching reader then polls MSComm1
' for a six-byte reply, checks its header byte (85 for parameter replies, 86 for diagnostic
' replies) and verifies the checksum with crc. LiesRAMparameter, Liesparameter and Lies_Diagnose
' return 1 on success and set the shared CommError flag on failure, so callers can test it after a
' series of reads. Delay and both readers pump the message loop with DoEvents while they wait,
' counting in the shared Delay_Time and TimeCnt fields, so UI events can run during a transfer.
Option Explicit On
Imports Microsoft.Win32
Imports System.Globalization
Imports System.Drawing.Drawing2D

Partial Public Class Erweiterte_Diagnose_Form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paints two percentage bar charts from Counter_Array: a three-bar group from entries 1 to 3
    ''' and a ten-bar group from entries 10 to 19, each bar labelled with its rounded percentage.
    ''' Counter_Array_Name supplies the titles and axis labels.
    ''' </summary>
    Private Sub Histogramm_draw(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Histogramm_PictureBox.Paint

        Dim Cnt As Long
        Dim Counts As UInt64
        Dim ii As Long
        Dim Ausgabe_x_mittel(3) As Integer
        Dim Ausgabe_x_schnell(10) As Integer

        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        Dim Counts_Percent_mittel As UInt64
        ' A tenth of the group total, rounded to a whole number on assignment, so dividing a count
        ' by it and multiplying by 10 yields a percentage. Example: counts 50, 30, 20 give 10, so
        ' bars 1 and 2 become 30 and 20, and bar 0 gets 100 - 30 - 20 = 50.
        Counts_Percent_mittel = Counter_Array(1) / 10 + Counter_Array(2) / 10 + Counter_Array(3) / 10

        ' A total that rounds to 0 here leaves all three bars at 0 instead of dividing by zero.
        If Counts_Percent_mittel > 0 Then
            If Counter_Array(2) > 0 Then
                Ausgabe_x_mittel(1) = Counter_Array(2) / Counts_Percent_mittel * 10
            Else
                Ausgabe_x_mittel(1) = 0
            End If

            If Counter_Array(3) > 0 Then
                Ausgabe_x_mittel(2) = Counter_Array(3) / Counts_Percent_mittel * 10
            Else
                Ausgabe_x_mittel(2) = 0
            End If

            ' Bar 0 takes the remainder rather than its own quotient, so rounding errors land
            ' there and the three bars add to 100 before clamping.
            Ausgabe_x_mittel(0) = 100 - Ausgabe_x_mittel(1) - Ausgabe_x_mittel(2)
        End If
        Counts = 0
        Cnt = 0
        ' Total of the ten counters at entries 10 to 19; each bar below is its share of this total
        ' in percent, rounded per bar, so these ten need not add to exactly 100.
        Do
            Counts = Counts + Counter_Array(Cnt + 10)
            Cnt = Cnt + 1
        Loop While (Cnt <= 9)

        If Counts > 0 Then
            Cnt = 0
            Do
                If Counter_Array(Cnt + 10) > 0 Then
                    Ausgabe_x_schnell(Cnt) = Counter_Array(Cnt + 10) / Counts * 100
                Else
                    Ausgabe_x_schnell(Cnt) = 0
                End If
                Cnt = Cnt + 1
            Loop While (Cnt < 10)
        End If

        Dim step_x As Single
        ' Horizontal layout unit: the plot spans 30 units starting at x = 50, leaving 15 pixels on
        ' the right. Example: a 365-pixel-wide box gives step_x = 10, the three-bar area at
        ' 50..110 and the ten-bar area at 150..350. Each bar has a two-unit slot and is drawn one
        ' unit wide at the slot centre.
        step_x = (Histogramm_PictureBox.Width - 65) / 30
        Dim pos_mittel_zoom_start As Integer
        pos_mittel_zoom_start = 50
        Dim pos_mittel_zoom_ende As Integer
        pos_mittel_zoom_ende = pos_mittel_zoom_start + step_x * 6
        Dim pos_schnell_zoom_start As Integer
        pos_schnell_zoom_start = pos_mittel_zoom_start + step_x * 10
        Dim pos_schnell_zoom_ende As Integer
        pos_schnell_zoom_ende = pos_mittel_zoom_start + step_x * 30
        Dim pos_y_start As Integer
        pos_y_start = 15
        Dim pos_y_ende As Integer
        pos_y_ende = Histogramm_PictureBox.Height - 50
        Dim step_y As Single
        ' Pixels per percentage point between the top margin of 15 and the bottom margin of 50
        ' kept free for the rotated labels.
        step_y = (pos_y_ende - pos_y_start) / 100
        Dim font_arial_10 As New Font("Arial", 10)
        Dim font_arial_8 As New Font("Arial", 8)
        Dim font_arial_7 As New Font("Arial", 7)
        Dim black_brush As New SolidBrush(Color.Black)
        Dim sf_right As New StringFormat()
        sf_right.Alignment = StringAlignment.Far
        Dim vertical_text_bottom As New StringFormat()
        vertical_text_bottom.FormatFlags = StringFormatFlags.DirectionVertical
        Dim vertical_text_center As New StringFormat()
        vertical_text_center.FormatFlags = StringFormatFlags.DirectionVertical
        vertical_text_center.Alignment = StringAlignment.Center
        Dim center_text As New StringFormat()
        center_text.Alignment = StringAlignment.Center
        Dim Pen_g As New Pen(Color.Gray, 1)
        Dim blue_brush As New SolidBrush(Color.Blue)
        Dim white_brush As New SolidBrush(Color.White)

        ' The pen width equals step_x, so each DrawLine in the bar loops paints a filled bar one
        ' unit wide.
        Dim blue_pen As New Pen(Color.Blue, step_x)

        'weisse Balken
        e.Graphics.FillRectangle(white_brush, pos_mittel_zoom_start, pos_y_start, pos_mittel_zoom_ende - pos_mittel_zoom_start, pos_y_ende - pos_y_start)
        e.Graphics.FillRectangle(white_brush, pos_schnell_zoom_start, pos_y_start, pos_schnell_zoom_ende - pos_schnell_zoom_start, pos_y_ende - pos_y_start)


        'Zoomrahmen senkrecht
        e.Graphics.DrawLine(Pen_g, pos_mittel_zoom_start, pos_y_start, pos_mittel_zoom_start, pos_y_ende + 5)
        e.Graphics.DrawLine(Pen_g, pos_mittel_zoom_ende, pos_y_start, pos_mittel_zoom_ende, pos_y_ende + 5)
        e.Graphics.DrawLine(Pen_g, pos_schnell_zoom_start, pos_y_start, pos_schnell_zoom_start, pos_y_ende + 5)
        e.Graphics.DrawLine(Pen_g, pos_schnell_zoom_ende, pos_y_start, pos_schnell_zoom_ende, pos_y_ende + 5)

        e.Graphics.DrawString(Counter_Array_Name(9), font_arial_10, black_brush, pos_mittel_zoom_start + step_x * 3, 0, center_text)
        e.Graphics.DrawString(Counter_Array_Name(10), font_arial_10, black_brush, pos_schnell_zoom_start + step_x * 9.6, 0, center_text)
        e.Graphics.DrawString(Counter_Array_Name(1), font_arial_8, black_brush, pos_mittel_zoom_ende, pos_y_start + (pos_y_ende - pos_y_start) / 2, vertical_text_center)
        e.Graphics.DrawString(Counter_Array_Name(5), font_arial_8, black_brush, pos_schnell_zoom_ende, pos_y_start + (pos_y_ende - pos_y_start) / 2, vertical_text_center)
        e.Graphics.DrawString(Counter_Array_Name(11), font_arial_7, black_brush, pos_mittel_zoom_start + step_x - 5, pos_y_ende + 5, vertical_text_bottom)
        e.Graphics.DrawString(Counter_Array_Name(12), font_arial_7, black_brush, pos_mittel_zoom_start + step_x * 3 - 5, pos_y_ende + 5, vertical_text_bottom)
        e.Graphics.DrawString(Counter_Array_Name(13), font_arial_7, black_brush, pos_mittel_zoom_start + step_x * 5 - 5, pos_y_ende + 5, vertical_text_bottom)
        ' Bin labels for the ten-bar group, from "0-10%" to "90-100%", one per two-unit slot.
        For Cnt = 0 To 9
            e.Graphics.DrawString((Cnt * 10).ToString & "-" & ((Cnt + 1) * 10).ToString & "%", font_arial_8, black_brush, pos_schnell_zoom_start + step_x + step_x * Cnt * 2 - 5, pos_y_ende + 5, vertical_text_bottom)
        Next

        Dim y As Single
        Dim y_step As Single
        Dim y_wert As Single
        Dim prozent_text As String
        Dim y_wert_step As Single
        y = pos_y_start
        y_step = (pos_y_ende - pos_y_start) / 5
        y_wert = 100
        y_wert_step = 20

        ' Six grid lines for 100, 80, ..., 0 percent at five equal intervals; labels are
        ' right-aligned 10 pixels left of each area and raised 7 pixels to sit on their line.
        For ii = 1 To 6
            e.Graphics.DrawLine(Pen_g, pos_mittel_zoom_start - 10, y, pos_mittel_zoom_ende, y)
            e.Graphics.DrawLine(Pen_g, pos_schnell_zoom_start - 10, y, pos_schnell_zoom_ende, y)
            If y_wert > 0 Then
                prozent_text = Int(y_wert).ToString & "%"
            Else
                prozent_text = "0%"
            End If
            e.Graphics.DrawString(prozent_text.PadLeft(4), font_arial_8, black_brush, pos_mittel_zoom_start - 10, y - 7, sf_right)
            e.Graphics.DrawString(prozent_text.PadLeft(4), font_arial_8, black_brush, pos_schnell_zoom_start - 10, y - 7, sf_right)
            y = y + y_step
            y_wert = y_wert - y_wert_step
        Next

        Dim x_pos As Integer
        Dim y_pos As Integer
        For Cnt = 0 To 2
            ' Clamping keeps the pixel math inside 0..100, for instance when the remainder for bar
            ' 0 turns negative.
            If Ausgabe_x_mittel(Cnt) > 100 Then Ausgabe_x_mittel(Cnt) = 100
            If Ausgabe_x_mittel(Cnt) < 0 Then Ausgabe_x_mittel(Cnt) = 0
            y_pos = pos_y_ende - Ausgabe_x_mittel(Cnt) * step_y
            x_pos = pos_mittel_zoom_start + step_x + step_x * Cnt * 2
            e.Graphics.DrawLine(blue_pen, x_pos, y_pos, x_pos, pos_y_ende)
            ' A bar taller than 5 percent carries its value inside in white, a shorter one shows
            ' it in blue 12 pixels above its top, and a zero bar gets no label.
            If Ausgabe_x_mittel(Cnt) > 0 Then
                If Ausgabe_x_mittel(Cnt) > 5 Then
                    e.Graphics.DrawString(Ausgabe_x_mittel(Cnt), font_arial_8, white_brush, x_pos, y_pos, center_text)
                Else
                    e.Graphics.DrawString(Ausgabe_x_mittel(Cnt), font_arial_8, blue_brush, x_pos, y_pos - 12, center_text)
                End If
            End If
        Next

        For Cnt = 0 To 9
            If Ausgabe_x_schnell(Cnt) > 100 Then Ausgabe_x_schnell(Cnt) = 100
            If Ausgabe_x_schnell(Cnt) < 0 Then Ausgabe_x_schnell(Cnt) = 0
            y_pos = pos_y_ende - Ausgabe_x_schnell(Cnt) * step_y
            x_pos = pos_schnell_zoom_start + step_x + step_x * Cnt * 2
            e.Graphics.DrawLine(blue_pen, x_pos, y_pos, x_pos, pos_y_ende)
            If Ausgabe_x_schnell(Cnt) > 0 Then
                If Ausgabe_x_schnell(Cnt) > 5 Then
                    e.Graphics.DrawString(Ausgabe_x_schnell(Cnt), font_arial_8, white_brush, x_pos, y_pos, center_text)
                Else
                    e.Graphics.DrawString(Ausgabe_x_schnell(Cnt), font_arial_8, blue_brush, x_pos, y_pos - 12, center_text)
                End If
            End If

        Next

    End Sub
    ''' <summary>
    ''' Formats a duration in seconds as days, hours, minutes and seconds, dropping zero parts and
    ''' putting space blanks after each d, h and min part. Example: 90061 with space 1 gives "1d 1h
    ''' 1min 1s". A separator stays at the end when later units are zero, so 3600 gives "1h ". Zero
    ''' or negative input gives "0s".
    ''' </summary>
    Private Function Convert_time(time As Long, space As Byte, limit As Byte) As String
        Dim Return_String As String
        Dim Days As Integer
        Dim Hours As Integer
        Dim Min As Integer
        Dim Sec As Integer
        Dim space_text As String
        Dim cnt As Long
        space_text = ""

        If space > 0 Then
            For cnt = 1 To space
                space_text = space_text & " "
            Next
        End If


        If time > 0 Then
            Days = Int(time / 86400)
            Hours = Int((time Mod 86400) / 3600)
            Min = Int((time Mod 3600) / 60)
            Sec = Int(time Mod 60)

            Return_String = ""
            If Days > 0 Then Return_String = Return_String & Days.ToString & "d" & space_text
            If Hours > 0 Then Return_String = Return_String & Hours.ToString & "h" & space_text
            If Min > 0 Then Return_String = Return_String & Min.ToString & "min" & space_text
            If Sec > 0 Then Return_String = Return_String & Sec.ToString & "s"
        Else
            Return_String = "0s"
        End If

        ' Longer text is cut to limit - 1 characters plus "...", so the result can be two
        ' characters longer than limit. Example: "1d 1h 1min 1s" with limit 8 becomes "1d 1h
        ' 1...".
        If Return_String.Length > limit Then
            Return_String = Mid(Return_String, 1, limit - 1) & "..."
        End If

        Convert_time = Return_String
    End Function
    ''' <summary>
    ''' Resizes a two-dimensional Integer array to upper bounds dim_x and dim_y while keeping the
    ''' overlapping cells, which ReDim Preserve cannot do because it changes only the last
    ''' dimension. Cells beyond the old bounds start at 0, cells beyond the new bounds are dropped.
    ''' </summary>
    Sub ReDimInt(ByRef array(,) As Integer, ByVal dim_x As ULong, ByVal dim_y As ULong)

        Dim localArr(,) As Integer
        ' ByRef leistet, daß wir daraus lesen und hineinschreiben können
        localArr = array

        Try
            ' ReDim without Preserve binds a new zeroed array to the ByRef argument; localArr
            ' still refers to the old data, which the loops copy across.
            ReDim array(dim_x, dim_y)
            Dim i As Integer, j As Integer

            For i = LBound(localArr, 1) To UBound(localArr, 1)
                For j = LBound(localArr, 2) To UBound(localArr, 2)
                    If i <= dim_x And j <= dim_y Then
                        array(i, j) = localArr(i, j)
                    End If
                Next
            Next
        Catch Exep As Exception
            ' On a failure after the ReDim, for example a Nothing input reaching LBound, array
            ' keeps the new size with only the cells copied so far, and Msg_Text(2) is shown.
            MsgBox(Msg_Text(2), vbCritical)
        End Try
    End Sub
    ''' <summary>
    ''' Long counterpart of ReDimInt with the same bounds and copying rules.
    ''' </summary>
    Sub ReDimLong(ByRef array(,) As Long, ByVal dim_x As ULong, ByVal dim_y As ULong)

        Dim localArr(,) As Long
        ' ByRef leistet, daß wir daraus lesen und hineinschreiben können
        localArr = array

        Try
            ReDim array(dim_x, dim_y)
            Dim i As Integer, j As Integer

            For i = LBound(localArr, 1) To UBound(localArr, 1)
                For j = LBound(localArr, 2) To UBound(localArr, 2)
                    If i <= dim_x And j <= dim_y Then
                        array(i, j) = localArr(i, j)
                    End If
                Next
            Next
        Catch Exep As Exception
            MsgBox(Msg_Text(2), vbCritical)
        End Try
    End Sub
    ''' <summary>
    ''' Formats a length in millimetres: below 1000 as whole millimetres, below one million as
    ''' metres with two decimals, otherwise as kilometres with two decimals. Example: 1500 gives
    ''' "1.50m" and 1234567 gives "1.23km", with the current culture's decimal separator. Zero or
    ''' negative input gives "0mm".
    ''' </summary>
    Private Function Convert_distance(mm As Long) As String
        Dim m As Double
        Dim km As Double
        Dim Return_String As String
        Dim space_text As String
        space_text = ""

        Return_String = ""

        If mm > 0 Then
            m = mm / 1000
            km = m / 1000

            If mm < 1000 Then
                Return_String = CStr(mm) & "mm"
            End If

            If mm >= 1000 And m < 1000 Then
                Return_String = Format(m, "#0.00m")
            End If
            If m >= 1000 Then
                Return_String = Format(km, "#0.00km")
            End If



        Else
            Return_String = "0mm"
        End If

        Convert_distance = Return_String
    End Function
    ''' <summary>
    ''' Waits for time ticks of Timer_Delay: it starts the timer, stores the count in the shared
    ''' Delay_Time and pumps messages until the Tick handler has counted it down to zero. Other
    ''' event handlers can run during the wait because of DoEvents. With time = 0 the loop ends
    ''' after one pass and the next tick turns the timer off.
    ''' </summary>
    Private Sub Delay(ByVal time As Integer)
        Timer_Delay.Enabled = True
        Delay_Time = time
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop Until Delay_Time = 0
    End Sub
    ''' <summary>
    ''' Counts Delay_Time down once per tick; once it is zero, the following tick switches the timer
    ''' off.
    ''' </summary>
    Private Sub Timer_Delay_Tick(sender As Object, e As EventArgs) Handles Timer_Delay.Tick
        If Delay_Time = 0 Then
            Timer_Delay.Enabled = False
        Else
            Delay_Time = Delay_Time - 1
        End If
    End Sub
    ''' <summary>
    ''' Converts wert with rk = 4700 / (1024 / wert - 1) and result = 1 / (ln(rk / 10000) / 3730 + 1
    ''' / 298) - 273, rounded to Integer. Example: wert 512 gives rk 4700, ln(0.47) / 3730 =
    ''' -0.000202, plus 0.003356 gives 0.003153, whose inverse 317.1 minus 273 rounds to 44. wert
    ''' 1024 makes rk infinite and yields -273; results above 200 come back as 0.
    ''' </summary>
    Public Function tempkonvert1011(wert As Long) As Integer
        Dim rk As Double
        Dim re As Double
        Dim se As Double
        If wert = 0 Then wert = 1             ' Division durch Null vermeiden
        rk = 4700 / ((1024 / wert) - 1)
        If rk <> 0 Then
            re = Math.Log(rk / 10000) / 3730
        Else
            re = 0
        End If
        se = re + (1 / 298)
        If se <> 0 Then se = 1 / se Else se = 0
        se = se - 273
        If se > 200 Then se = 0
        tempkonvert1011 = se
    End Function

    ''' <summary>
    ''' Requests a 16-bit value with command &amp;H21 and Adresse as the third frame byte; the reply
    ''' must carry command &amp;H22, and the value is Data1 * 256 + Data2 with Data0 ignored, so
    ''' &amp;H01 and &amp;H2C give 300. Returns 1 on success, otherwise 0 with CommError set;
    ''' ParameterWert changes only on success.
    ''' </summary>
    Public Function LiesRAMparameter(ByRef ParameterWert As Long, Adresse As Long)
        SendFrame(&HAA, &H21, Adresse, 0, 0)
        Dim E As Long
        Dim command As Byte
        Dim Data0 As Byte, Data1 As Byte, Data2 As Byte
        E = ReadMessageFromDRADEREX(command, Data0, Data1, Data2)
        If E <> 1 Then
            LiesRAMparameter = E
            CommError = True
        Else
            If command = &H22 Then
                ParameterWert = CLng(Data1) * 256 + CLng(Data2)
                LiesRAMparameter = 1
            Else
                CommError = True
                LiesRAMparameter = 0
            End If
        End If
    End Function
    ''' <summary>
    ''' Sends id, the address split into high and low byte, and Index, so Adresse &amp;H1234 becomes
    ''' &amp;H12, &amp;H34. On success the four reply data bytes go to value0..value3 and the result
    ''' is 1; otherwise the outputs stay untouched, the result is 0 and CommError is set.
    ''' </summary>
    Public Function Lies_Diagnose(ByRef id As Byte, ByRef value0 As Byte, ByRef value1 As Byte, ByRef value2 As Byte, ByRef value3 As Byte, ByVal Adresse As Integer, ByVal Index As Byte)
        SendFrame(&HAA, id, (Adresse >> 8) And &HFF, Adresse And &HFF, Index)
        Dim E As Long
        Dim Data_0 As Byte, Data_1 As Byte, Data_2 As Byte, Data_3 As Byte
        E = ReadDiagFromDRADEREX(Data_0, Data_1, Data_2, Data_3)
        If E <> 1 Then
            Lies_Diagnose = E
            CommError = True
        Else
            value0 = Data_0
            value1 = Data_1
            value2 = Data_2
            value3 = Data_3
            Lies_Diagnose = 1
        End If
    End Function
    ''' <summary>
    ''' Flushing the receive buffer first stops leftover bytes of an earlier reply from being read
    ''' as the answer to this request.
    ''' </summary>
    Sub SendFrame(byte0 As Byte, byte1 As Byte, byte2 As Byte, byte3 As Byte, byte4 As Byte)
        Dim Checksum As Integer
        ClearRS232ReceiveBuffer()
        SendeByte(byte0)
        SendeByte(byte1)
        SendeByte(byte2)
        SendeByte(byte3)
        SendeByte(byte4)
        ' Adds the bytes with end-around carry: a sum of 256 or more drops 256 and adds 1, keeping
        ' it in 0..255. The checksum is 255 minus that sum, so crc on the receiving side finds the
        ' folded bytes plus checksum total exactly 255. Example: &HAA, &H21, 5, 0, 0 sum to 208,
        ' giving checksum 47.
        Checksum = byte0
        Checksum = Checksum + byte1
        If Checksum >= 256 Then Checksum = Checksum - 255
        Checksum = Checksum + byte2
        If Checksum >= 256 Then Checksum = Checksum - 255
        Checksum = Checksum + byte3
        If Checksum >= 256 Then Checksum = Checksum - 255
        Checksum = Checksum + byte4
        If Checksum >= 256 Then Checksum = Checksum - 255
        Checksum = 255 - Checksum
        If Checksum = -1 Then Checksum = 255
        SendeByte(Checksum)
    End Sub
    ''' <summary>
    ''' Same exchange as LiesRAMparameter, but with request command &amp;H1E and reply command
    ''' &amp;H1F.
    ''' </summary>
    Public Function Liesparameter(ByRef ParameterWert As Long, Adresse As Long)
        SendFrame(&HAA, &H1E, Adresse, 0, 0)
        Dim E As Long
        Dim command As Byte
        Dim Data0 As Byte, Data1 As Byte, Data2 As Byte
        E = ReadMessageFromDRADEREX(command, Data0, Data1, Data2)
        If E <> 1 Then
            Liesparameter = E
            CommError = True
        Else
            If command = &H1F Then
                ParameterWert = CLng(Data1) * 256 + CLng(Data2)
                Liesparameter = 1
            Else
                CommError = True
                Liesparameter = 0
            End If
        End If
    End Function
    ''' <summary>
    ''' Polls MSComm1 for up to 250000 passes for a six-byte reply: header 85, command, three data
    ''' bytes and checksum. Returns 1 when header and checksum match, otherwise 0, also for a closed
    ''' port, timeout or exception. The timeout counts loop passes in the shared TimeCnt, so its
    ''' length depends on loop speed, not on a fixed time.
    ''' </summary>
    Function ReadMessageFromDRADEREX(ByRef command As Byte, ByRef Data0 As Byte, ByRef data1 As Byte, ByRef data2 As Byte) As Integer

        Dim s As String
        Dim crcint As Integer
        If MSComm1.IsOpen Then

            Try
                s = ""
                TimeCnt = 0
                While (TimeCnt < 250000)

                    System.Windows.Forms.Application.DoEvents()
                    If MSComm1.BytesToRead >= 6 Then
                        ' Exactly six bytes are taken; any surplus stays buffered until the next
                        ' SendFrame discards it. ChrW keeps each byte value 0..255, so AscW
                        ' recovers it unchanged.
                        s = ChrW(MSComm1.ReadByte) & ChrW(MSComm1.ReadByte) & ChrW(MSComm1.ReadByte) & ChrW(MSComm1.ReadByte) & ChrW(MSComm1.ReadByte) & ChrW(MSComm1.ReadByte)
                        If AscW(Mid(s, 1)) <> 85 Then
                            ReadMessageFromDRADEREX = 0
                            Exit Function
                        End If
                        ' The outputs are written before the checksum test, so after a checksum
                        ' failure they hold the unverified bytes although 0 is returned.
                        command = AscW(Mid(s, 2))
                        Data0 = AscW(Mid(s, 3))
                        data1 = AscW(Mid(s, 4))
                        data2 = AscW(Mid(s, 5))
                        crcint = crc(s)
                        If crcint <> 1 Then
                            ReadMessageFromDRADEREX = 0
                            Exit Function
                        End If
                        ReadMessageFromDRADEREX = 1
                        Exit Function

                    End If
                    TimeCnt += 1
                End While
            Catch
            End Try
        End If

        ReadMessageFromDRADEREX = 0
        Exit Function

    End Function
    ''' <summary>
    ''' Diagnostic counterpart of ReadMessageFromDRADEREX with the same polling and timeout; all
    ''' four bytes between header and checksum are data, with no command byte.
    ''' </summary>
    Function ReadDiagFromDRADEREX(ByRef Data0 As Byte, ByRef Data1 As Byte, ByRef data2 As Byte, ByRef data3 As Byte) As Integer

        Dim s As String
        Dim crcint As Integer
        If MSComm1.IsOpen Then
            Try
                s = ""
                TimeCnt = 0
                While (TimeCnt < 250000)

                    System.Windows.Forms.Application.DoEvents()
                    If MSComm1.BytesToRead >= 6 Then
                        s = ChrW(MSComm1.ReadByte) & ChrW(MSComm1.ReadByte) & ChrW(MSComm1.ReadByte) & ChrW(MSComm1.ReadByte) & ChrW(MSComm1.ReadByte) & ChrW(MSComm1.ReadByte)
                        ' Diagnostic replies must start with 86. On a bad header or checksum the
                        ' function returns 0 without setting Read_Log_Cancel_Flag. Only a
                        ' timeout, a closed port or an exception sets it.
                        If AscW(Mid(s, 1)) <> 86 Then
                            ReadDiagFromDRADEREX = 0
                            Exit Function
                        End If
                        Data0 = AscW(Mid(s, 2))
                        Data1 = AscW(Mid(s, 3))
                        data2 = AscW(Mid(s, 4))
                        data3 = AscW(Mid(s, 5))
                        crcint = crc(s)
                        If crcint <> 1 Then
                            ReadDiagFromDRADEREX = 0
                            Exit Function
                        End If
                        ReadDiagFromDRADEREX = 1
                        Exit Function
                    End If
                    TimeCnt += 1
                End While
            Catch
                Read_Log_Cancel_Flag = 1
            End Try
        End If

        ReadDiagFromDRADEREX = 0
        Read_Log_Cancel_Flag = 1
        Exit Function

    End Function
    ''' <summary>
    ''' Writes one byte only while the port is open; otherwise it is dropped, so a closed port sends
    ''' no request and the following read returns 0.
    ''' </summary>
    Sub SendeByte(c As Byte)
        If MSComm1.IsOpen Then
            MSComm1.Write({c}, 0, 1)
        End If
    End Sub
    ''' <summary>
    ''' Discards whatever is pending in the receive buffer.
    ''' </summary>
    Sub ClearRS232ReceiveBuffer()
        If MSComm1.IsOpen AndAlso MSComm1.BytesToRead > 0 Then
            MSComm1.ReadExisting()
        End If
    End Sub
    ''' <summary>
    ''' Checks a six-character reply: the first five byte values are folded with end-around carry as
    ''' in SendFrame, then the sixth is added unfolded and the total must be exactly 255. Returns 1
    ''' for a match, otherwise 0. Example: 85, 31, 0, 1, 44 fold to 161, so the checksum byte must
    ''' be 94.
    ''' </summary>
    Function crc(local_string As String) As Byte
        Dim cnt As Integer
        Dim crc_int As Integer
        crc_int = 0
        For cnt = 1 To 5
            crc_int = crc_int + AscW(Mid(local_string, cnt))
            If crc_int >= 256 Then crc_int = crc_int - 255
        Next
        crc_int = crc_int + AscW(Mid(local_string, 6))
        If crc_int = 255 Then
            crc = 1
        Else
            crc = 0
        End If

    End Function

    ''' <summary>
    ''' Table-free CRC-32 over 32-bit words: each word is XORed in whole and then shifted 32 times,
    ''' which matches the byte-wise CRC-32 of the same words in little-endian byte order. An empty
    ''' array returns 0.
    ''' </summary>
    Function get_CRC32(ByVal data() As UInteger) As UInteger
        ' General variables.
        Dim crc32 As UInteger = &HFFFFFFFFUI
        Dim bit_num As Integer

        ' Loop over the data to be checksummed.
        For Each value As UInteger In data
            ' Use XOR to "add" the next data value.
            crc32 = crc32 Xor value

            ' Loop over the bits in value.
            For bit_num = 0 To 31
                ' See if bit bit_num of crc32 is 1.
                If (crc32 And 1UI) = 1 Then
                    ' Shift and XOR with the polynomial "0xedb88320".
                    crc32 = (crc32 >> 1) Xor &HEDB88320UI
                Else
                    ' Shift only.
                    crc32 = (crc32 >> 1)
                End If
            Next bit_num
        Next value

        ' Invert the final result.
        Return Not (crc32)
    End Function

    ''' <summary>
    ''' Loads the COM port and language from the application's key under the current user hive. A
    ''' Language stored as a DWORD is narrowed to Byte; any other value is parsed as text, and a
    ''' missing or unparseable value sets Language to 0 because TryParse writes 0 on failure.
    ''' </summary>
    Private Sub read_PSCS_Registry()
        ' OpenSubKey returns Nothing when the key is missing; port and language then keep their
        ' values.
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CyvaTor GmbH\PSCS\3.x\")
            If key Is Nothing Then Exit Sub
            Dim obj As Object = key.GetValue("Language")

            Com_Port = key.GetValue("COMPORT")
            If TypeOf obj Is Integer Then
                Language = CByte(CInt(obj))
            Else
                Int32.TryParse(CStr(obj), NumberStyles.Integer, CultureInfo.InvariantCulture, Language)
            End If


        End Using

    End Sub

    ''' <summary>
    ''' Shows the Debug form through its default My.Forms instance.
    ''' </summary>
    Private Sub Button_Debug_Click(sender As Object, e As EventArgs) Handles Button_Debug.Click
        My.Forms.Debug.Visible = True
    End Sub


    ''' <summary>
    ''' Refreshes the time-log and event-log memory usage displays on each tick of
    ''' Timer_Progressbar.
    ''' </summary>
    Private Sub Timer_Progressbar_Tick(sender As Object, e As EventArgs) Handles Timer_Progressbar.Tick
        Set_Time_Log_Memory_usage()
        Set_Event_Log_Memory_usage()
    End Sub

    ''' <summary>
    ''' Disposes the designer's component container on an explicit Dispose, then lets the base form
    ''' release its own resources; Finally makes the base call run even if that throws.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
