' Reads, decodes, displays and clears two diagnostic data sets from a device over the serial port
' MSComm1: an event log shown in DataGrid_Event_Log and a counter histogram drawn in
' Counter_PictureBox. Each button handler opens the port with open_Com, runs one read or clear
' routine and closes the port again. Reading the event log fetches its size, memory size and time
' stamp, downloads the packed words into Event_Log_compressed_Array, and then Event_Log_decompress
' unpacks them into Event_Log_Array, Event_Log_Extension_Array and grid rows. Read_Event_Log_Flag,
' Read_Counter_Log_Flag and Read_Time_Log_Flag keep the reads from overlapping, RalreRix_Com_Flag
' is raised while a routine uses the port, and Read_Log_Cancel_Flag stops a running download.
Partial Public Class Erweiterte_Diagnose_Form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One-shot redraw: the timer switches itself off before refreshing Time_Log_PictureBox, so it
    ''' must be re-enabled for the next frame (read_Event_Log does so at its end); each redraw is
    ''' counted in Time_Log_FPS.
    ''' </summary>
    Private Sub Time_Log_Tick_Tick(sender As Object, e As EventArgs) Handles Time_Log_Tick.Tick
        Time_Log_Tick.Enabled = False
        Time_Log_PictureBox.Refresh()
        Time_Log_FPS += 1
    End Sub

    ''' <summary>
    ''' Shows how many redraws happened since the previous tick of this timer and restarts the
    ''' count, so the figure is a rate per Timer_FPS interval.
    ''' </summary>
    Private Sub Timer_FPS_Tick(sender As Object, e As EventArgs) Handles Timer_FPS.Tick
        Debug.Label_Load_Time.Text = "FPS: " & Time_Log_FPS
        Time_Log_FPS = 0
    End Sub

    ''' <summary>
    ''' Asks for confirmation and, on OK, sends command &amp;H62 with sub-code 13 and discards the
    ''' local event log data; on Cancel nothing is sent or cleared. The port must already be open.
    ''' </summary>
    Private Sub Clear_Event_Log() 'für Löschen anzufragen
        Dim answer As Integer

        If MSComm1.IsOpen = True Then
            RalreRix_Com_Flag = True

            answer = MessageBox.Show(Msg_Text(7), "QuavoLio " & Form_Name, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

            Select Case answer
                Case Windows.Forms.DialogResult.OK 'ja
                    Lies_Diagnose(&H62, &H0, &H0, &H0, &H0, 0, 13) ' b

                    ' The grid, Event_Log_Array and the compressed buffer are emptied together so
                    ' no stale rows or words survive the clear.
                    DataGrid_Event_Log.Rows.Clear()
                    ReDimLong(Event_Log_Array, 0, 2)
                    Event_Log_Array_Size = 0

                    ReDim Event_Log_compressed_Array(0) : Event_Log_compressed_Size = 0
            End Select
            RalreRix_Com_Flag = False
        End If
    End Sub

    ''' <summary>
    ''' The used percentage is compressed words over memory size, truncated by Int; e.g. 512 of 2048
    ''' gives 25%, which on a 200 px bar is a 50 px green block. A memory size of 0 shows 0% and
    ''' avoids the division.
    ''' </summary>
    Private Sub Set_Event_Log_Memory_usage()
        Dim ProgressBarWidth As Integer
        Dim Figure_Color As New SolidBrush(Color.FromArgb(6, 176, 37))

        ' Refresh repaints the control first so the previous fill is erased before the new
        ' rectangle is drawn on top.
        ProgressBar_Event_Log_Memory.Refresh()

        If Event_Log_Memory_Size > 0 Then
            Event_Log_Memory_usage = Int(Event_Log_compressed_Size / Event_Log_Memory_Size * 100)
            Label_Event_Log_Memory.Text = Memory_Str & " " & CStr(Event_Log_Memory_usage) & "%"
            ProgressBarWidth = ProgressBar_Event_Log_Memory.Width / 100 * Event_Log_Memory_usage
        Else
            Label_Event_Log_Memory.Text = Memory_Str & " 0%"
            ProgressBarWidth = 0
        End If

        ' The fill is inset by one pixel at the top and left and is two pixels shorter, which
        ' keeps it inside the control's border.
        Using Bar_Graphics As Graphics = ProgressBar_Event_Log_Memory.CreateGraphics
            Bar_Graphics.FillRectangle(Figure_Color, 1, 1, ProgressBarWidth, ProgressBar_Event_Log_Memory.Height - 2)
        End Using
        Figure_Color.Dispose()
    End Sub

    ''' <summary>
    ''' open_Com returning 0 means the port could not be opened; otherwise the port is closed after
    ''' the read, so each click holds the port only for its own operation.
    ''' </summary>
    Private Sub Button_read_Event_Log_Click(sender As Object, e As EventArgs) Handles Button_read_Event_Log.Click
        If open_Com() = 0 Then
            MsgBox(Com_Port & " " & Msg_Text(0), MsgBoxStyle.Exclamation)
        Else
            read_Event_Log()
            MSComm1.Close()
        End If
    End Sub

    ''' <summary>
    ''' Same open, run, close pattern as the read button.
    ''' </summary>
    Private Sub Button_clear_Event_log_Click(sender As Object, e As EventArgs) Handles Button_clear_Event_log.Click
        If open_Com() = 0 Then
            MsgBox(Com_Port & " " & Msg_Text(0), MsgBoxStyle.Exclamation)
        Else
            Clear_Event_Log()
            MSComm1.Close()
        End If
    End Sub

    Private Sub read_Event_Log()
        Dim i As Long
        Dim Byte1, Byte2, Byte3, Byte4 As UInteger

        ' Does nothing when the port is closed or a time log or histogram read is running;
        ' Read_Event_Log_Flag in turn blocks those reads until this one finishes.
        If MSComm1.IsOpen = True And Read_Time_Log_Flag = 0 And Read_Counter_Log_Flag = 0 Then
            RalreRix_Com_Flag = True

            Read_Event_Log_Flag = 1
            Read_Log_Cancel_Flag = 0

            Time_Log_Tick.Enabled = False
            DataGrid_Event_Log.Rows.Clear()

            ReDimLong(Event_Log_Array, 0, 2)
            Event_Log_Array_Size = 0

            read_DRADEREX_Info() ' nur um die Motorposition zu lesen
            ' Parameter 0 of command &H61 returns the number of packed words in its low 16 bits;
            ' e.g. Byte3 = &H01 and Byte4 = &H20 give 288. The same count is the download length.
            Lies_Diagnose(&H61, Byte1, Byte2, Byte3, Byte4, 0, 0) 'liest Event Log Size s0
            Event_Log_Array_Size = Byte3 << 8 Or Byte4
            Event_Log_compressed_Size = Event_Log_Array_Size

            ' Parameters 1 and 2 are assembled big-endian from four bytes: the log memory size for
            ' the usage bar and the device time stamp that event ages are measured from.
            Lies_Diagnose(&H61, Byte1, Byte2, Byte3, Byte4, 1, 0) 'liest P1
            Event_Log_Memory_Size = Byte1 << 24 Or Byte2 << 16 Or Byte3 << 8 Or Byte4

            Lies_Diagnose(&H61, Byte1, Byte2, Byte3, Byte4, 2, 0) 'liest time stamp
            Event_Time_Stamp = Byte1 << 24 Or Byte2 << 16 Or Byte3 << 8 Or Byte4
            If Debug.Visible = True Then
                Debug.TextBox_Debug.Text &= "--- Event Log ---" & vbNewLine
                Debug.TextBox_Debug.Text &= "P0=" & Event_Log_Array_Size & ", "
                Debug.TextBox_Debug.Text &= "P1=" & Event_Log_Memory_Size & ", "
                Debug.TextBox_Debug.Text &= "P2=" & Event_Time_Stamp & vbNewLine
            End If
            Set_Event_Log_Memory_usage()

            ' Sub-codes 2 and 14 of command &H62 are sent before the download, and sub-code 1
            ' after it.
            Lies_Diagnose(&H62, &H0, &H0, &H0, &H0, 0, 2)

            Lies_Diagnose(&H62, &H0, &H0, &H0, &H0, 0, 14)

            ProgressBar_read_Log.Maximum = Event_Log_Array_Size
            ProgressBar_read_Log.Value = 0
            GroupBox_read_Log.Left = GroupBox_Event_Log.Left + GroupBox_Event_Log.Width / 4
            GroupBox_read_Log.Top = GroupBox_Event_Log.Top + GroupBox_Event_Log.Height / 3
            GroupBox_read_Log.Text = Read_Box_Name(2) & " (" & Com_Port & ")"
            GroupBox_read_Log.Visible = True

            ' The 32 per-code counters match the 5-bit event code range; Event_Log_decompress
            ' refills them and the grid tooltips read them.
            For i = 0 To 31
                Error_Codes_Count(i) = 0
            Next
            Error_Count_Total = 0

            ' ReDim takes the upper bound, so the buffer has one element more than the word count.
            ' Word i is read with command &H64 and index i; after a cancel the remaining elements
            ' stay zero.
            ReDim Event_Log_compressed_Array(CInt(Event_Log_compressed_Size))
            For i = 0 To Event_Log_compressed_Size - 1
                Lies_Diagnose(&H64, Byte1, Byte2, Byte3, Byte4, i, 0)
                If Read_Log_Cancel_Flag = 1 Then
                    Exit For
                Else
                    Event_Log_compressed_Array(i) = Byte1 << 24 Or Byte2 << 16 Or Byte3 << 8 Or Byte4
                    ProgressBar_read_Log.Value = i
                    Label_read_Log.Text = "Frame " & Str(i) & " / " & Event_Log_Array_Size
                End If
            Next
            Event_Log_decompress(Event_Log_compressed_Size)

            GroupBox_read_Log.Visible = False

            Lies_Diagnose(&H62, &H0, &H0, &H0, &H0, 0, 1)

            Time_Log_Tick.Enabled = True
            Read_Event_Log_Flag = 0

            RalreRix_Com_Flag = False
        End If
    End Sub

    ''' <summary>
    ''' Each packed word holds a 26-bit time in bits 6 to 31, a 5-bit event code in bits 1 to 5, and
    ''' in bit 0 a flag that the next word carries measured values. Example: &amp;H143 gives time 5,
    ''' event code 1 and an extra word. Codes without text in Error_Codes are only logged to the
    ''' debug box and get no row. j counts the stored events, so it lags i by the skipped and extra
    ''' words.
    ''' </summary>
    Private Sub Event_Log_decompress(ByVal read_size As Long)
        Dim i As Long
        Dim j As Integer
        Dim Time As Long
        Dim Read_Time As Long = 0
        Dim Reboot As Integer = 0
        Dim code As Long
        Dim Event_Code As Byte
        Dim Add_Values As Byte

        Dim signed_temp_sensor As Integer
        Dim signed_power_module As Integer
        Dim temp_power_module As Integer
        Dim Preheated As Integer
        Dim signed_voltage As Integer
        Dim signed_rev_voltage As Integer


        Dim Error_Code_Value As String = ""
        Dim Error_Code_Long As String = ""
        Dim Error_Code_Short As String = ""
        Dim Error_Count As String = ""
        Dim Read_Time_str As String = ""

        ' Both arrays are sized by the word count, which is at least the number of events stored.
        ReDimLong(Event_Log_Array, Event_Log_Array_Size, 2)
        ReDimInt(Event_Log_Extension_Array, Event_Log_Array_Size, 10)

        j = 0
        For i = 0 To read_size - 1
            code = Event_Log_compressed_Array(i)
            Time = (code And &HFFFFFFC0) >> 6 'obere 26
            Event_Code = (code And &H3E) >> 1
            Add_Values = code And &H1
            If Error_Codes(Event_Code) = "" Then
                If Debug.Visible = True Then
                    Debug.TextBox_Debug.Text &= CStr(code) & "-> invalid event " & CStr(Event_Code) & " (time " & CStr(Time) & ")" & vbNewLine
                End If
            Else
                If Debug.Visible = True Then
                    Debug.TextBox_Debug.Text &= CStr(code) & "-> add event (time " & CStr(Time) & ")" & vbNewLine
                End If
                ' Advancing i consumes the extra word, so the loop does not decode it as an event.
                If Add_Values = 1 Then
                    i += 1
                    code = Event_Log_compressed_Array(i)

                    ' Extra word layout: bits 26-31 sensor temperature ×2, 20-25 power module ×2,
                    ' 14-19 voltage ×4.2, 12-13 reverse voltage, 6-11 preheat ×16, 0-5 power
                    ' module temperature ×16. The voltage product becomes an Integer, e.g. raw 24
                    ' gives 100.8 and is stored as 101.
                    signed_temp_sensor = ((code And &HFC000000) >> 26) * 2 ' +-
                    signed_power_module = ((code And &H3F00000) >> 20) * 2 ' +-
                    signed_voltage = ((code And &HFC000) >> 14) * 4.2
                    signed_rev_voltage = (code And &H3000) >> 12
                    Preheated = ((code And &HFC0) >> 6) * 16
                    temp_power_module = (code And &H3F) * 16

                    ' If tempkonvert1011 throws, the scaled raw preheat value is kept.
                    Try
                        Preheated = tempkonvert1011(Preheated)
                    Catch
                    End Try

                    Error_Code_Long = ""
                    If Debug.Visible = True Then
                        Debug.TextBox_Debug.Text &= CStr(code) & "-> add value" & vbNewLine
                    End If
                Else
                    ' Events without an extra word store zeros in the extension array and show
                    ' dashes in the grid.
                    signed_temp_sensor = 0
                    signed_power_module = 0
                    signed_voltage = 0
                    signed_rev_voltage = 0
                    Preheated = 0
                    temp_power_module = 0
                    Error_Code_Long = ""
                End If

                ' Event_Log_Array keeps the raw 26-bit time, taken before an unavailable time is
                ' replaced by -1 further down.
                Event_Log_Array(j, 0) = Time
                Event_Log_Array(j, 1) = Event_Code

                Event_Log_Extension_Array(j, 0) = signed_temp_sensor
                Event_Log_Extension_Array(j, 1) = signed_power_module
                Event_Log_Extension_Array(j, 2) = signed_voltage
                Event_Log_Extension_Array(j, 3) = signed_rev_voltage
                Event_Log_Extension_Array(j, 4) = Preheated
                Event_Log_Extension_Array(j, 5) = temp_power_module

                Error_Code_Value = Error_Code & CStr(Event_Code)
                Error_Code_Short = Error_Codes(Event_Code)
                ' The 5-bit mask keeps Event_Code at 31 or below, so it always indexes the 32
                ' counters.
                Error_Codes_Count(Event_Code) += 1
                Error_Count_Total += 1

                ' Second column: time since the latest Reboot_Error event, or since time 0 before
                ' the first one. Read_Time moves only on reboot events, and a reboot row shows 0s.
                ' A time of &H3FFFFFF (all 26 bits set) counts as unavailable and leaves a dash.
                Error_Count = "-"
                If Event_Code = Reboot_Error Then
                    If Reboot > 0 And Time < &H3FFFFFF Then Error_Count = Convert_time(Time - Read_Time, 1, 20)
                    Read_Time = Time
                    Reboot += 1
                End If
                If Time - Read_Time > 0 And Time < &H3FFFFFF Then Error_Count = Convert_time(Time - Read_Time, 1, 20)
                If Event_Code = Reboot_Error And Time < &H3FFFFFF Then Error_Count = "0s"

                ' The age is the device time stamp minus the event time, shown with a leading
                ' minus; e.g. stamp 1000 and time 400 format 600 via Convert_time. Unavailable
                ' times become -1, so they sort last in the descending order.
                Read_Time_str = "-"
                If Time < &H3FFFFFF Then
                    Read_Time_str = Convert_time(Event_Time_Stamp - Time, 1, 20)
                Else
                    Time = -1
                End If

                If Add_Values = 1 Then
                    ' Only the displayed voltage is snapped: 95 to 105 shows as 100, and 140 or
                    ' more shows as 150. The extension array keeps the unsnapped value.
                    If signed_voltage >= 95 And signed_voltage <= 105 Then signed_voltage = 100
                    If signed_voltage >= 140 Then signed_voltage = 150
                    ' Column 9 holds the numeric time and is the grid's sort key.
                    DataGrid_Event_Log.Rows.Insert(0, "-" & Read_Time_str, Error_Count, Error_Code_Value, Error_Code_Short,
                                                       signed_temp_sensor & Event_Log_Unit(0), signed_power_module & Event_Log_Unit(1), signed_voltage & Event_Log_Unit(2), Preheated & Event_Log_Unit(3), temp_power_module & Event_Log_Unit(4), Time)
                Else
                    DataGrid_Event_Log.Rows.Insert(0, "-" & Read_Time_str, Error_Count, Error_Code_Value, Error_Code_Short, "-", "-", "-", "-", "-", Time)
                End If

                ' Cancel is honored during decoding too; rows already decoded remain.
                If Read_Log_Cancel_Flag = 1 Then
                    Exit For
                End If
                j += 1 'index of event log array
            End If
        Next
        ' Rows are inserted at the top in word order, then sorted by time, newest first.
        DataGrid_Event_Log.Sort(DataGrid_Event_Log.Columns.Item(9), System.ComponentModel.ListSortDirection.Descending)
    End Sub

    ''' <summary>
    ''' Clicking a row stores that row's numeric time from column 9 in Time_Log_Jump_Time and raises
    ''' Time_Log_Jump_Flag as a jump request.
    ''' </summary>
    Private Sub DataGrid_Event_Log_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid_Event_Log.CellClick
        If DataGrid_Event_Log.Rows.Count > 0 Then
            Time_Log_Jump_Time = DataGrid_Event_Log.Rows.Item(DataGrid_Event_Log.CurrentRow.Index).Cells.Item(9).Value
            Time_Log_Jump_Flag = 1
        End If
    End Sub

    ''' <summary>
    ''' For column 2 cells, the text is matched against Error_Code followed by each code 0 to 31.
    ''' The matching code's count becomes the tooltip, e.g. 3 occurrences among 40 events give
    ''' "error count = 3/40".
    ''' </summary>
    Public Sub DataGrid_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles DataGrid_Event_Log.CellFormatting
        Dim i As Long
        Dim Cell As DataGridViewCell

        If e.ColumnIndex = DataGrid_Event_Log.Columns(2).Index AndAlso Not e.Value Is Nothing Then
            Cell = DataGrid_Event_Log.Rows(e.RowIndex).Cells(e.ColumnIndex)
            For i = 0 To 31
                If e.Value.Equals(Error_Code & CStr(i)) Then
                    Cell.ToolTipText = "error count = " & Error_Codes_Count(i) & "/" & CStr(Error_Count_Total)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Column 0 holds formatted age text, which would not sort by time. A click on its header
    ''' therefore sorts by numeric column 9, alternating direction through the Static Sort_State,
    ''' which persists between clicks. Clicks on other headers only clear column 0's glyph.
    ''' </summary>
    Private Sub DataGrid_Event_Log_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid_Event_Log.ColumnHeaderMouseClick
        Static Sort_State As Byte = 0

        If e.ColumnIndex = 0 Then
            If Sort_State = 0 Then
                DataGrid_Event_Log.Sort(DataGrid_Event_Log.Columns.Item(9), System.ComponentModel.ListSortDirection.Ascending)
                DataGrid_Event_Log.Columns(0).HeaderCell.SortGlyphDirection = SortOrder.Ascending
                Sort_State = 1
            Else
                DataGrid_Event_Log.Sort(DataGrid_Event_Log.Columns.Item(9), System.ComponentModel.ListSortDirection.Descending)
                DataGrid_Event_Log.Columns(0).HeaderCell.SortGlyphDirection = SortOrder.Descending
                Sort_State = 0
            End If
        Else
            DataGrid_Event_Log.Columns(0).HeaderCell.SortGlyphDirection = SortOrder.None
        End If
    End Sub

    Private Sub Button_read_Histogramm_Click(sender As Object, e As EventArgs) Handles Button_read_Histogramm.Click
        If open_Com() = 0 Then
            MsgBox(Com_Port & " " & Msg_Text(0), MsgBoxStyle.Exclamation)
        Else
            read_Histogramm()
            MSComm1.Close()
        End If
    End Sub

    Private Sub Button_clear_Histogramm_Click(sender As Object, e As EventArgs) Handles Button_clear_Histogramm.Click
        If open_Com() = 0 Then
            MsgBox(Com_Port & " " & Msg_Text(0), MsgBoxStyle.Exclamation)
        Else
            Clear_Histogramm()
            MSComm1.Close()
        End If
    End Sub
    ''' <summary>
    ''' Parameter 0 of command &amp;H60 gives the counter count; entries 1 to size-1 are then read
    ''' into Counter_Array, and entry 0 stays 0 from the reset.
    ''' </summary>
    Private Sub read_Histogramm()
        Dim i As Long
        Dim Byte1, Byte2, Byte3, Byte4 As UInteger

        If MSComm1.IsOpen = True And Read_Time_Log_Flag = 0 And Read_Event_Log_Flag = 0 Then
            RalreRix_Com_Flag = True

            Read_Log_Cancel_Flag = 0
            Read_Counter_Log_Flag = 1

            ' The reset uses the size from the previous read, because the new size is known only
            ' after the next command.
            For i = 0 To Counter_Array_Size - 1
                Counter_Array(i) = 0
            Next

            read_DRADEREX_Info() ' nur um die Motorposition zu lesen
            Lies_Diagnose(&H60, Byte1, Byte2, Byte3, Byte4, 0, 0) 'liest Counter Size s1
            Counter_Array_Size = Byte1 << 24 Or Byte2 << 16 Or Byte3 << 8 Or Byte4
            ProgressBar_read_Log.Value = 0

            ' A size of 0 skips the download and the progress box, but both pictures are still
            ' repainted.
            If Counter_Array_Size > 0 Then
                ProgressBar_read_Log.Maximum = Counter_Array_Size - 1
                GroupBox_read_Log.Left = GroupBox_Histogramm.Left + GroupBox_Histogramm.Width / 4
                GroupBox_read_Log.Top = GroupBox_Histogramm.Top + GroupBox_Histogramm.Height / 3
                GroupBox_read_Log.Text = Read_Box_Name(0) & " (" & Com_Port & ")"
                GroupBox_read_Log.Visible = True

                If Debug.Visible = True Then
                    Debug.TextBox_Debug.Text &= "--- Histogramm ---" & vbNewLine
                End If
                For i = 1 To Counter_Array_Size - 1
                    Lies_Diagnose(&H60, Byte1, Byte2, Byte3, Byte4, i, 0)
                    If Read_Log_Cancel_Flag = 1 Then
                        Exit For
                    Else
                        Counter_Array(i) = Byte1 << 24 Or Byte2 << 16 Or Byte3 << 8 Or Byte4
                        ProgressBar_read_Log.Value = i
                        Label_read_Log.Text = "Frame " & Str(i) & " / " & Counter_Array_Size
                        If Debug.Visible = True Then
                            Debug.TextBox_Debug.Text &= "P" & i & "=" & Counter_Array(i) & ", "
                        End If
                    End If
                Next
                If Debug.Visible = True Then
                    Debug.TextBox_Debug.Text &= vbNewLine
                End If
            End If
            GroupBox_read_Log.Visible = False

            ' Repainting runs Counter_draw, which formats the freshly read counters.
            Counter_PictureBox.Refresh()
            Histogramm_PictureBox.Refresh()

            ' Counter 31 is shown on the debug form as the flash cycle count.
            Debug.Label_Flash.Text = "Flash cycles: " & Counter_Array(31)
            Read_Counter_Log_Flag = 0
            RalreRix_Com_Flag = False
        End If
    End Sub

    ''' <summary>
    ''' Same confirm-then-clear pattern as Clear_Event_Log, using sub-code 21. On OK the local
    ''' counters are zeroed and both pictures repainted.
    ''' </summary>
    Private Sub Clear_Histogramm()
        Dim answer As Integer

        If MSComm1.IsOpen = True Then
            RalreRix_Com_Flag = True

            answer = MessageBox.Show(Msg_Text(5), "QuavoLio " & Form_Name, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

            Select Case answer
                Case Windows.Forms.DialogResult.OK 'ja
                    Lies_Diagnose(&H62, &H0, &H0, &H0, &H0, 0, 21) 'b

                    Dim k As Long
                    For k = 0 To Counter_Array_Size - 1
                        Counter_Array(k) = 0
                    Next k

                    Counter_PictureBox.Refresh()
                    Histogramm_PictureBox.Refresh()
            End Select
            RalreRix_Com_Flag = False
        End If
    End Sub

    ''' <summary>
    ''' Paints a white framed panel with the title from Counter_Array_Name(0) and seven label rows
    ''' at y = 5 + 20 × row (e.g. row 3 at 65). A colon column sits at x 140, with bold values 10 px
    ''' to its right.
    ''' </summary>
    Private Sub Counter_draw(sender As Object, e As PaintEventArgs) Handles Counter_PictureBox.Paint
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Dim i As Long
        Dim text_pos As Integer = 140
        Dim step_x As Integer = 20
        Dim set_x As Integer = Counter_PictureBox.Width - 1
        Dim set_y As Integer = Counter_PictureBox.Height - 16
        Dim font_norm As New Font("Arial", 10)
        Dim font_norm_bold As New Font("Arial", 10, FontStyle.Bold)
        Dim text_brush As New SolidBrush(Color.Black)
        Dim gray_pen As New Pen(Color.Gray, 1)
        Dim block_brush As New SolidBrush(Color.White)

        e.Graphics.FillRectangle(block_brush, 0, 15, set_x, set_y)
        e.Graphics.DrawRectangle(gray_pen, 0, 15, set_x, set_y)

        e.Graphics.DrawString(Counter_Array_Name(0), font_norm, text_brush, 0, 0)
        e.Graphics.DrawString(Counter_Array_Name(1), font_norm, text_brush, 5, 5 + step_x * 1)
        e.Graphics.DrawString(Counter_Array_Name(2), font_norm, text_brush, 5, 5 + step_x * 2)
        e.Graphics.DrawString(Counter_Array_Name(3), font_norm, text_brush, 5, 5 + step_x * 3)
        e.Graphics.DrawString(Counter_Array_Name(4), font_norm, text_brush, 5, 5 + step_x * 4)
        e.Graphics.DrawString(Counter_Array_Name(5), font_norm, text_brush, 5, 5 + step_x * 5)
        ' Row 6 depends on Actuator_Type: type 0 uses label 6 and shows counter 26 through
        ' Convert_distance; any other type uses label 7 and shows the counter in degrees.
        If Actuator_Type = 0 Then
            e.Graphics.DrawString(Counter_Array_Name(6), font_norm, text_brush, 5, 5 + step_x * 6)
        Else
            e.Graphics.DrawString(Counter_Array_Name(7), font_norm, text_brush, 5, 5 + step_x * 6)
        End If
        e.Graphics.DrawString(Counter_Array_Name(8), font_norm, text_brush, 5, 5 + step_x * 7)
        For i = 1 To 7
            e.Graphics.DrawString(":", font_norm, text_brush, text_pos, 5 + step_x * i)
        Next

        ' Counters 21 to 23 are halved before being formatted as time; counters 24 and 25 are
        ' shown as repeat counts.
        e.Graphics.DrawString(Convert_time(Counter_Array(21) / 2, 1, Counter_Size), font_norm_bold, text_brush, text_pos + 10, 5 + step_x * 1)
        e.Graphics.DrawString(Convert_time(Counter_Array(22) / 2, 1, Counter_Size), font_norm_bold, text_brush, text_pos + 10, 5 + step_x * 2)
        e.Graphics.DrawString(Convert_time(Counter_Array(23) / 2, 1, Counter_Size), font_norm_bold, text_brush, text_pos + 10, 5 + step_x * 3)
        e.Graphics.DrawString(CStr(Counter_Array(24)) & "x", font_norm_bold, text_brush, text_pos + 10, 5 + step_x * 4)
        e.Graphics.DrawString(CStr(Counter_Array(25)) & "x", font_norm_bold, text_brush, text_pos + 10, 5 + step_x * 5)
        If Actuator_Type = 0 Then
            e.Graphics.DrawString(Convert_distance(Counter_Array(26)), font_norm_bold, text_brush, text_pos + 10, 5 + step_x * 6)
        Else
            e.Graphics.DrawString(CStr(Counter_Array(26)) & "°", font_norm_bold, text_brush, text_pos + 10, 5 + step_x * 6)
        End If
        Dim Percent_Pos As Integer
        ' Last row: counter 27 divided by counter 28, truncated and capped at 100; e.g. 450 / 5
        ' gives 90%. A counter 28 of 0 shows 0% instead of dividing.
        If Counter_Array(28) > 0 Then
            Percent_Pos = Int(Counter_Array(27) / Counter_Array(28))
        Else
            Percent_Pos = 0
        End If
        If Percent_Pos > 100 Then Percent_Pos = 100
        e.Graphics.DrawString(CStr(Percent_Pos) & "%", font_norm_bold, text_brush, text_pos + 10, 5 + step_x * 7)
    End Sub

End Class
