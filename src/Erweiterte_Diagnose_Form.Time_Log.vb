' Reads a compressed time log from the device over the serial port (MSComm1), decompresses it into
' Time_Log_Array for the Time_Log_PictureBox, and prints a one-page report of device info,
' counters, histogram, time log and event log. read_Time_Log drives the transfer: it reads header
' values, fetches each compressed word into Time_Log_compressed_Array while summing the
' decompressed row count, then calls Time_Log_decompress. The button handlers open the port with
' open_Com, run one operation and close it. RalreRix_Com_Flag and Read_Time_Log_Flag are raised
' while a transfer runs and lowered on both exit paths. The view popup and zoom handlers share
' View_visible and Time_Log_Zoom.
Partial Public Class Erweiterte_Diagnose_Form
    Inherits Form

    ''' <summary>
    ''' Builds the page from screen state: each control is captured into a bitmap with DrawToBitmap
    ''' and placed at fixed coordinates, which are in hundredths of an inch under the printer's
    ''' default page unit. Labels sit at x 80 or 400 and their values at 240 or 560, with a colon
    ''' column between.
    ''' </summary>
    Private Sub Print_Document_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles Print_Document.PrintPage
            Dim i As Long
            Dim Font_A4_Heading1 As New Font("Arial", 14, FontStyle.Regular)
            Dim Font_A4_Heading2 As New Font("Arial", 12, FontStyle.Regular)
            Dim Font_A4_Text As New Font("Arial", 10, FontStyle.Regular)
            ' The bitmap has the control's on-screen size and is drawn unscaled, so the logo's
            ' printed size follows its screen size.
            Dim Bitmap1 As New Bitmap(Logo_PictureBox.Width, Logo_PictureBox.Height)
            Dim Rectang2 As New Rectangle(0, 0, Logo_PictureBox.Width, Logo_PictureBox.Height)
            Logo_PictureBox.DrawToBitmap(Bitmap1, Rectang2)
            e.Graphics.DrawImage(Bitmap1, 60, 50)
            e.Graphics.DrawString(Form_Name, Font_A4_Heading1, Brushes.Black, 330, 50)
            e.Graphics.DrawString("QuavoLio" + "   " + Log_SnFw_Str, Font_A4_Text, Brushes.Black, 330, 75)
            ' Log_Time_Str has the form "dd.MM.yyyy HH:mm:ss" (set in read_DRADEREX_Info), so the
            ' left 10 characters give the date and the right 8 give the time, printed on two
            ' lines.
            e.Graphics.DrawString(Strings.Left(Log_Time_Str, 10), Font_A4_Text, Brushes.Black, 670, 50)
            e.Graphics.DrawString(Strings.Right(Log_Time_Str, 8), Font_A4_Text, Brushes.Black, 675, 65)
            e.Graphics.DrawString(Counter_Array_Name(0), Font_A4_Heading2, Brushes.Black, 60, 100)
            e.Graphics.DrawString(Counter_Array_Name(1), Font_A4_Text, Brushes.Black, 80, 130)
            e.Graphics.DrawString(Counter_Array_Name(2), Font_A4_Text, Brushes.Black, 80, 150)
            e.Graphics.DrawString(Counter_Array_Name(3), Font_A4_Text, Brushes.Black, 80, 170)
            e.Graphics.DrawString(Counter_Array_Name(4), Font_A4_Text, Brushes.Black, 80, 190)
            e.Graphics.DrawString(Counter_Array_Name(5), Font_A4_Text, Brushes.Black, 80, 210)
            For i = 0 To 4
                e.Graphics.DrawString(":", Font_A4_Text, Brushes.Black, 230, 130 + i * 20)
            Next
            ' The three time counters are halved before Convert_time formats them; counters 24 and
            ' 25 are printed as plain counts with an "x" suffix.
            e.Graphics.DrawString(Convert_time(Counter_Array(21) / 2, 1, 13), Font_A4_Text, Brushes.Black, 240, 130)
            e.Graphics.DrawString(Convert_time(Counter_Array(22) / 2, 1, 13), Font_A4_Text, Brushes.Black, 240, 150)
            e.Graphics.DrawString(Convert_time(Counter_Array(23) / 2, 1, 13), Font_A4_Text, Brushes.Black, 240, 170)
            e.Graphics.DrawString(Counter_Array(24) & "x", Font_A4_Text, Brushes.Black, 240, 190)
            e.Graphics.DrawString(Counter_Array(25) & "x", Font_A4_Text, Brushes.Black, 240, 210)
            ' Actuator_Type picks both the label (name 6 or 7) and, below, the value format:
            ' Convert_distance for 0, degrees for anything else.
            If Actuator_Type = 0 Then
                e.Graphics.DrawString(Counter_Array_Name(6), Font_A4_Text, Brushes.Black, 400, 130)
            Else
                e.Graphics.DrawString(Counter_Array_Name(7), Font_A4_Text, Brushes.Black, 400, 130)
            End If
            e.Graphics.DrawString(Counter_Array_Name(8), Font_A4_Text, Brushes.Black, 400, 150)
            For i = 0 To 1
                e.Graphics.DrawString(":", Font_A4_Text, Brushes.Black, 550, 130 + i * 20)
            Next
            If Actuator_Type = 0 Then
                e.Graphics.DrawString(Convert_distance(Counter_Array(26)), Font_A4_Text, Brushes.Black, 560, 130)
            Else
                e.Graphics.DrawString(Counter_Array(26) & "°", Font_A4_Text, Brushes.Black, 560, 130)
            End If


            ' The percentage is counter 27 divided by counter 28, truncated, with zero shown when
            ' the divisor is not positive and values capped at 100. Example: 1500 / 20 gives 75,
            ' shown as "75%"; 4500 / 30 gives 150, printed as "100%".
            Dim percent_full As Integer
            If Counter_Array(28) > 0 Then
                percent_full = Int(Counter_Array(27) / Counter_Array(28))
            Else
                percent_full = 0
            End If
            If (percent_full > 100) Then percent_full = 100
            e.Graphics.DrawString(CStr(percent_full) & "%", Font_A4_Text, Brushes.Black, 560, 150)

            e.Graphics.DrawString("Histogramm", Font_A4_Heading2, Brushes.Black, 60, 240)
            Dim Bitmap3 As New Bitmap(Histogramm_PictureBox.Width, Histogramm_PictureBox.Height)
            Dim Rectang4 As New Rectangle(0, 0, Histogramm_PictureBox.Width, Histogramm_PictureBox.Height)
            ' The background is set to white only for the capture so the printed image has no
            ' transparent area, then set back to Transparent for the screen.
            Histogramm_PictureBox.BackColor = Color.White
            Histogramm_PictureBox.DrawToBitmap(Bitmap3, Rectang4)
            Histogramm_PictureBox.BackColor = Color.Transparent
            ' The histogram, time log and event log captures are each stretched to 700 by 250
            ' whatever their on-screen size.
            e.Graphics.DrawImage(Bitmap3, 60, 270, 700, 250)
            e.Graphics.DrawString("Time Log", Font_A4_Heading2, Brushes.Black, 60, 520)
            Dim Bitmap5 As New Bitmap(Time_Log_PictureBox.Width, Time_Log_PictureBox.Height)
            Dim Rectang6 As New Rectangle(0, 0, Time_Log_PictureBox.Width, Time_Log_PictureBox.Height)
            Time_Log_PictureBox.BackColor = Color.White
            Time_Log_PictureBox.DrawToBitmap(Bitmap5, Rectang6)
            Time_Log_PictureBox.BackColor = Color.Transparent

            e.Graphics.DrawImage(Bitmap5, 60, 550, 700, 250)
            e.Graphics.DrawString("Event Log", Font_A4_Heading2, Brushes.Black, 60, 820)
            Dim Bitmap7 As New Bitmap(DataGrid_Event_Log.Width, DataGrid_Event_Log.Height)
            Dim Rectang8 As New Rectangle(0, 0, DataGrid_Event_Log.Width, DataGrid_Event_Log.Height)
            DataGrid_Event_Log.DrawToBitmap(Bitmap7, Rectang8)
            e.Graphics.DrawImage(Bitmap7, 60, 850, 700, 250)
    End Sub

    ''' <summary>
    ''' Fills Log_Time_Str with the current time, and, only if the port is open, Log_SnFw_Str, the
    ''' window title and Actuator_Type from device parameters 0, 99, 100 and 2.
    ''' </summary>
    Private Sub read_DRADEREX_Info()
            Dim SN_High As Long
            Dim Parameter_Value As Long
            ' The invariant culture and quoted separators keep the dots and colons fixed
            ' regardless of regional settings, which the Left and Right slicing in the print
            ' handler depends on.
            Log_Time_Str = Date.Now.ToString("dd'.'MM'.'yyyy HH':'mm':'ss", System.Globalization.CultureInfo.InvariantCulture)
            If (MSComm1.IsOpen) Then
                Liesparameter(Parameter_Value, 0)
                ' Parameter 0 holds the firmware version as high byte and low byte. Example: 515
                ' gives Int(515 / 256) = 2 and 515 Mod 256 = 3, so "V2.3".
                Dim fw As String = "V" & Int(Parameter_Value / 256) & "." & Parameter_Value Mod 256
                Liesparameter(SN_High, 99)
                Liesparameter(Parameter_Value, 100)
                ' The serial number combines parameter 99 as the high 16 bits and parameter 100 as
                ' the low 16 bits. Example: 1 and 5 give 65541.
                Dim sn As String = CStr(SN_High * 65536 + Parameter_Value)
                Log_SnFw_Str = "SN " + sn + ", FW " + fw
                Me.Text = "QuavoLio " + Form_Name + "   (" + Log_SnFw_Str + ") " + Log_Time_Str
                Liesparameter(Actuator_Type, 2)
                ' Only bit 8 of parameter 2 is kept, so Actuator_Type ends as 0 or 1. Example:
                ' 0x0100 shifts to 1, and 1 And 1 = 1.
                Actuator_Type = (Actuator_Type >> 8) And 1
            End If
    End Sub

    ''' <summary>
    ''' The port is opened only for this read and closed right after it; if open_Com returns 0 the
    ''' user is told the port could not be used and nothing is read.
    ''' </summary>
    Private Sub Button_read_Time_Log_Click(sender As Object, e As EventArgs) Handles Button_read_Time_Log.Click
            If (open_Com() = 0) Then
                MsgBox(Com_Port + " " + Msg_Text(0), MsgBoxStyle.Exclamation)
            Else
                read_Time_Log()
                MSComm1.Close()
            End If
    End Sub

    Private Sub Button_clear_Time_Log_Click(sender As Object, e As EventArgs) Handles Button_clear_Time_Log.Click
            If (open_Com() = 0) Then
                MsgBox(Com_Port + " " + Msg_Text(0), MsgBoxStyle.Exclamation)
            Else
                Clear_Time_Log()
                MSComm1.Close()
            End If
    End Sub

    ''' <summary>
    ''' Leaving the checkbox closes the popup at once unless the pointer is over the list
    ''' (View_visible = 1).
    ''' </summary>
    Private Sub CheckBox_View_LostFocus(sender As Object, e As EventArgs) Handles CheckBox_View.LostFocus
            If (CheckBox_View.Checked And View_visible = 0) Then
                CheckBox_View.Checked = False
                CheckedListBox_View.Visible = False
                Timer_View.Enabled = False
            End If
    End Sub

    ''' <summary>
    ''' View_visible tracks whether the pointer rests on the list; the leave, lost focus and tick
    ''' handlers close the popup only while it is 0.
    ''' </summary>
    Private Sub CheckedListBox_View_MouseLeave(sender As Object, e As EventArgs) Handles CheckedListBox_View.MouseLeave
            View_visible = 0
    End Sub

    Private Sub CheckedListBox_View_MouseHover(sender As Object, e As EventArgs) Handles CheckedListBox_View.MouseHover
            View_visible = 1
    End Sub

    Private Sub CheckBox_View_MouseLeave(sender As Object, e As EventArgs) Handles CheckBox_View.MouseLeave
            'nur wenn Checkbox gechecked ist
            If (CheckBox_View.Checked And View_visible = 0) Then
                Timer_View.Enabled = True
            End If
    End Sub

    Private Sub CheckBox_View_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_View.CheckedChanged
            If (CheckBox_View.Checked) Then
                CheckedListBox_View.Visible = True
            Else
                CheckedListBox_View.Visible = False
            End If
    End Sub

    ''' <summary>
    ''' Disabling and re-enabling the timer restarts its interval, so each click on the list
    ''' postpones the automatic close.
    ''' </summary>
    Private Sub CheckedListBox_View_Click(sender As Object, e As EventArgs) Handles CheckedListBox_View.Click
            'restart timer
            Timer_View.Enabled = False
            Timer_View.Enabled = True
    End Sub

    ''' <summary>
    ''' Closes the popup once the interval runs out, provided the box is still checked and the
    ''' pointer is not over the list; the timer then stops until the next mouse leave on the
    ''' checkbox.
    ''' </summary>
    Private Sub Timer_View_Tick(sender As Object, e As EventArgs) Handles Timer_View.Tick
            'nur wenn Checkbox gechecked ist
            'nur wenn maus weder auf Counterstand noch auf Listboxen ist
            If (CheckBox_View.Checked And View_visible = 0) Then
                CheckBox_View.Checked = False
                CheckedListBox_View.Visible = False
                Timer_View.Enabled = False
            End If
    End Sub

    Private Sub Button_change_Settings_Click(sender As Object, e As EventArgs) Handles Button_change_Settings.Click
            If (open_Com() = 0) Then
                MsgBox(Com_Port + " " + Msg_Text(0), MsgBoxStyle.Exclamation)
            Else
                Change_Settings()
                MSComm1.Close()
            End If
    End Sub
    Private Sub Button_cancel_Log_Click(sender As Object, e As EventArgs) Handles Button_cancel_Log.Click
            Read_Log_Cancel_Flag = 1
    End Sub
    ''' <summary>
    ''' Both values are sent only after the user confirms with OK. Clear_Time_Log then asks its own
    ''' confirmation, so the settings can change while the log stays uncleared if the second prompt
    ''' is cancelled.
    ''' </summary>
    Private Sub Change_Settings()
        If (MSComm1.IsOpen) Then
                RalreRix_Com_Flag = True
                If MessageBox.Show(Msg_Text(4), "QuavoLio " + Form_Name, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.OK Then
                    ' A combo box with no selection has SelectedIndex -1, which gives 0 and is
                    ' raised to 1, so the device always receives a value of at least 1.
                    Diagnose_Time_Base = ComboBox_Sample_Rate.SelectedIndex + 1
                    If Diagnose_Time_Base <= 0 Then Diagnose_Time_Base = 1
                    Diagnose_Threshold = ComboBox_Threshold.SelectedIndex + 1
                    If Diagnose_Threshold <= 0 Then Diagnose_Threshold = 1
                    Lies_Diagnose(&H62, 0, 0, 0, 0, Diagnose_Time_Base, 4)
                    Lies_Diagnose(&H62, 0, 0, 0, 0, Diagnose_Threshold, 5)
                    Clear_Time_Log()
                End If
                RalreRix_Com_Flag = False
            End If
    End Sub

    ''' <summary>
    ''' Only after confirmation and the device request does the local state reset: arrays shrink and
    ''' Time_Log_Memory_Size becomes 0, so Set_Time_Log_Memory_usage shows 0% and an empty bar.
    ''' </summary>
    Private Sub Clear_Time_Log()

            If (MSComm1.IsOpen) Then
                RalreRix_Com_Flag = True
                If MessageBox.Show(Msg_Text(6), "QuavoLio " + Form_Name, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                    Lies_Diagnose(&H62, 0, 0, 0, 0, 0, 3)
                    ' Time_Log_Array_Size returns to 2, the same minimum read_Time_Log starts
                    ' from.
                    ReDimInt(Time_Log_Array, 0, 10)
                    ReDim Time_Log_compressed_Array(0)
                    Time_Log_compressed_Size = 0
                    Time_Log_Array_Size = 2
                    Time_Log_Memory_Size = 0
                    Set_Time_Log_Memory_usage()
                End If
                RalreRix_Com_Flag = False
            End If
    End Sub

    ''' <summary>
    ''' Paints the memory bar by hand as compressed size over memory size. Example: 512 of 2048
    ''' gives 25%, and a 200-pixel-wide bar gets a 50-pixel fill.
    ''' </summary>
    Private Sub Set_Time_Log_Memory_usage()
            Dim width As Integer
            Dim RectangleBrush As New SolidBrush(Color.FromArgb(6, 176, 37))
            ' Refresh repaints the control first, which erases the previous fill; pixels drawn
            ' through CreateGraphics are not kept and vanish on the next repaint.
            ProgressBar_Time_Log_Memory.Refresh()
            If Time_Log_Memory_Size > 0 Then
                Time_Log_Memory_usage = Int((Time_Log_compressed_Size / Time_Log_Memory_Size) * 100)
                Label_Time_Log_Memory.Text = Memory_Str + " " + CStr(Time_Log_Memory_usage) + "%"
                width = (ProgressBar_Time_Log_Memory.Width / 100 * Time_Log_Memory_usage)
            Else
                Label_Time_Log_Memory.Text = Memory_Str + " 0%"
                width = 0
            End If
            Using Bar_Graphics As Graphics = ProgressBar_Time_Log_Memory.CreateGraphics()
                Bar_Graphics.FillRectangle(
        RectangleBrush, 1, 1, width, ProgressBar_Time_Log_Memory.Height - 2)
            End Using
            RectangleBrush.Dispose()
    End Sub

        ''' <summary>
        ''' Runs only while neither the event log nor the counter log read is active. Any header
        ''' failure, out-of-range size, cancel, oversize count or out-of-memory jumps to Error2,
        ''' which performs the same cleanup as success and then shows an error message.
        ''' </summary>
        Private Sub read_Time_Log()
            Dim Daten1 As UInt32
            Dim Daten0 As UInt32
            Dim Daten2 As UInt32
            Dim Daten3 As UInt32
            Dim k As Long
            Dim Address As Integer
            Dim Daten As UInt32
            Dim Same_Frames As Long
            Dim Decompressed_Array_Size As Long

            If (MSComm1.IsOpen And Read_Event_Log_Flag = 0 And Read_Counter_Log_Flag = 0) Then
                RalreRix_Com_Flag = True
                Read_Time_Log_Flag = 1
                Time_Log_Tick.Enabled = False
                Read_Log_Cancel_Flag = 0
                Time_Log_Array_Size = 2
                read_DRADEREX_Info()
                Liesparameter(Time_Log_Limit_up, 9)
                Liesparameter(Time_Log_Limit_down, 10)
                Try
                    ' Each header value arrives as four bytes, Daten0 the most significant.
                    ' Example: 0, 0, 1, 2 assemble to 258. Values 10 and 15 are stored as combo
                    ' indexes minus one, matching the plus one in Change_Settings.
                    Lies_Diagnose(&H61, Daten0, Daten1, Daten2, Daten3, 10, 0) '10
                    Diagnose_Time_Base = Daten0 << 24 Or Daten1 << 16 Or Daten2 << 8 Or Daten3
                    ComboBox_Sample_Rate.SelectedIndex = Diagnose_Time_Base - 1
                    Lies_Diagnose(&H61, Daten0, Daten1, Daten2, Daten3, 11, 0)  '11
                    Diagnose_Time_Index = Daten0 << 24 Or Daten1 << 16 Or Daten2 << 8 Or Daten3
                    Lies_Diagnose(&H61, Daten0, Daten1, Daten2, Daten3, 12, 0)  '12
                    Time_Log_compressed_Size = Daten0 << 24 Or Daten1 << 16 Or Daten2 << 8 Or Daten3
                    Lies_Diagnose(&H61, Daten0, Daten1, Daten2, Daten3, 13, 0)  '13
                    Time_Log_Memory_Size = Daten0 << 24 Or Daten1 << 16 Or Daten2 << 8 Or Daten3
                    Lies_Diagnose(&H61, Daten0, Daten1, Daten2, Daten3, 14, 0)  '14
                    Diagnose_current_Time = Daten0 << 24 Or Daten1 << 16 Or Daten2 << 8 Or Daten3
                    Lies_Diagnose(&H61, Daten0, Daten1, Daten2, Daten3, 15, 0)  '15
                    Diagnose_Threshold = Daten0 << 24 Or Daten1 << 16 Or Daten2 << 8 Or Daten3
                    ComboBox_Threshold.SelectedIndex = Diagnose_Threshold - 1
                    If Debug.Visible Then
                        Debug.TextBox_Debug.Text = Debug.TextBox_Debug.Text & "--- Time Log ---" & vbCrLf
                        Debug.TextBox_Debug.Text = Debug.TextBox_Debug.Text & "P10=" & Diagnose_Time_Base & ", "
                        Debug.TextBox_Debug.Text = Debug.TextBox_Debug.Text & "P11=" & Diagnose_Time_Index & ", "
                        Debug.TextBox_Debug.Text = Debug.TextBox_Debug.Text & "P12=" & Time_Log_compressed_Size & ", "
                        Debug.TextBox_Debug.Text = Debug.TextBox_Debug.Text & "P13=" & Time_Log_Memory_Size & ", "
                        Debug.TextBox_Debug.Text = Debug.TextBox_Debug.Text & "P14=" & Diagnose_current_Time & ", "
                        Debug.TextBox_Debug.Text = Debug.TextBox_Debug.Text & "P15=" & Diagnose_Threshold & vbCrLf
                    End If
                    ' The compressed size must lie between 0 and the memory size; otherwise no
                    ' words are read.
                    If Time_Log_compressed_Size < 0 Or Time_Log_compressed_Size > Time_Log_Memory_Size Then
                        GoTo Error2
                    End If
                Catch
                    GoTo Error2
                End Try
                Set_Time_Log_Memory_usage()
                If Time_Log_Array_Size < 2 Then Time_Log_Array_Size = 2
                Lies_Diagnose(&H62, 0, 0, 0, 0, 0, 2)    'Time_Log
                'read log
                If Time_Log_compressed_Size > 0 Then
                    ' The bar maximum is size minus one because k runs from 0 to size minus one
                    ' below; an empty log gets a maximum of 1 so the bar stays valid.
                    ProgressBar_read_Log.Maximum = Time_Log_compressed_Size - 1
                Else
                    ProgressBar_read_Log.Maximum = 1
                End If

                ProgressBar_read_Log.Value = 0
                GroupBox_read_Log.Left = GroupBox_Time_Log.Left + (GroupBox_Time_Log.Width / 4)
                GroupBox_read_Log.Top = GroupBox_Time_Log.Top + (GroupBox_Time_Log.Height / 3)
                GroupBox_read_Log.Text = Read_Box_Name(1) & " (" & Com_Port & ")"
                GroupBox_read_Log.Visible = True

                ' The array gets one element more than the number of words read; that last element
                ' stays 0 and is the source word mentioned in Time_Log_decompress's closing
                ' comment.
                ReDim Time_Log_compressed_Array(0 To Time_Log_compressed_Size)
                Decompressed_Array_Size = 0
                Same_Frames = 0
                For k = 0 To Time_Log_compressed_Size - 1
                    Daten1 = 0
                    Daten0 = 0
                    Daten2 = 0
                    Daten3 = 0
                    ' Addresses walk backwards from Diagnose_Time_Index and wrap by adding the
                    ' size. Example: index 3, size 10, k = 5 gives -2, then 8.
                    Address = Diagnose_Time_Index - k
                    If (Address < 0) Then Address = Address + Time_Log_compressed_Size
                    If (Address > Time_Log_compressed_Size) Then Address = Address - Time_Log_compressed_Size

                    Lies_Diagnose(&H63, Daten0, Daten1, Daten2, Daten3, Address, 0)
                    If Read_Log_Cancel_Flag = 1 Then
                        GoTo Error2
                    End If

                    Daten = Daten0 << 24 Or Daten1 << 16 Or Daten2 << 8 Or Daten3
                    Time_Log_compressed_Array(k) = Daten
                    ' The row count follows Time_Log_decompress's rule: a word with bit 0 set adds
                    ' Daten >> 2 rows, any other word adds 1. Both branches count one frame, so
                    ' Same_Frames ends equal to the number of words read.
                    If Time_Log_compressed_Array(k) And 1 Then
                        Decompressed_Array_Size = Decompressed_Array_Size + (Daten >> 2)
                        Same_Frames = Same_Frames + 1
                    Else
                        Decompressed_Array_Size = Decompressed_Array_Size + 1
                        Same_Frames = Same_Frames + 1
                    End If
                    ProgressBar_read_Log.Value = k
                    Label_read_Log.Text = "Frame " & Str(k) & " / " & Time_Log_compressed_Size & " (" & Str(Decompressed_Array_Size) & ")"
                Next

                Time_Log_Array_Size = Decompressed_Array_Size
                ' A total at or above Int32.MaxValue is treated as a failed read instead of being
                ' passed to the array allocation.
                If Decompressed_Array_Size >= 2147483647 Then
                    GoTo Error2
                End If

                'decompress
                Try
                    ' Only OutOfMemoryException is caught here; it sends control to Error2 so the
                    ' flags and timer are restored.
                    Time_Log_decompress(Same_Frames)
                Catch ex As OutOfMemoryException
                    GoTo Error2
                End Try
                GroupBox_read_Log.Visible = False
                Time_Log_Tick.Enabled = True
                ' The closing device request is skipped while Read_Entire_Log_Flag is set; this
                ' check appears on both the success path and Error2.
                If Read_Entire_Log_Flag = 0 Then
                    Lies_Diagnose(&H62, 0, 0, 0, 0, 0, 1)
                End If
                Time_Log_PictureBox.Refresh()
                Read_Time_Log_Flag = 0
                RalreRix_Com_Flag = False
                Exit Sub

' Reached by GoTo from the header Try, the cancel check, the size check and the decompress catch;
' it repeats the success cleanup so no flag stays set and the read box is hidden.
Error2:
                GroupBox_read_Log.Visible = False
                Time_Log_Tick.Enabled = True
                If Read_Entire_Log_Flag = 0 Then
                    Lies_Diagnose(&H62, 0, 0, 0, 0, 0, 1)
                End If
                Time_Log_PictureBox.Refresh()
                Read_Time_Log_Flag = 0
                RalreRix_Com_Flag = False
                MsgBox(Msg_Text(2), MsgBoxStyle.Critical)
            End If

        End Sub

    ''' <summary>
    ''' Expands read_size compressed words into rows of Time_Log_Array with channels 0 to 4. Rows
    ''' are written from index 1 upward, so row 0 is left as ReDimInt sized it.
    ''' </summary>
    Private Sub Time_Log_decompress(ByVal read_size As Long)
        Dim i As Long
        Dim decompress_last_value As Long
        Dim decompress_array_index As Long
        Dim k As UInt32

        ReDimInt(Time_Log_Array, Time_Log_Array_Size, 10)

        decompress_array_index = 1
        For i = 0 To read_size - 1
            ' Bit 0 marks a run: the word shifted right by 2 gives the repeat count, and each
            ' repeated row is decoded from the following word. Example: 13 has bit 0 set and gives
            ' 13 >> 2 = 3 rows.
            If (Time_Log_compressed_Array(i) And &H1) Then
                For k = 1 To Time_Log_compressed_Array(i) >> 2
                    Time_Log_Array(decompress_array_index, 0) = ((Time_Log_compressed_Array(i + 1) >> 26) And &H3F) * 16 '6 Bits ch 0
                    Time_Log_Array(decompress_array_index, 1) = ((Time_Log_compressed_Array(i + 1) >> 20) And &H3F) * 16 '6 Bits ch 1
                    Time_Log_Array(decompress_array_index, 2) = ((Time_Log_compressed_Array(i + 1) >> 14) And &H3F) * 16 '6 Bits ch 2
                    Time_Log_Array(decompress_array_index, 3) = tempkonvert1011(((Time_Log_compressed_Array(i + 1) >> 8) And &H3F) * 16) '6 Bits ch 3
                    Time_Log_Array(decompress_array_index, 4) = ((Time_Log_compressed_Array(i + 1) >> 2) And &H3F) * 16 '6 Bits ch 4
                    decompress_array_index = decompress_array_index + 1
                    decompress_last_value = k
                Next
                If Debug.Visible Then Debug.TextBox_Debug.Text = Debug.TextBox_Debug.Text & Time_Log_compressed_Array(i) & "-> no change " & k & vbCrLf
            Else
                ' A plain word holds five 6-bit fields at bits 26, 20, 14, 8 and 2, each
                ' multiplied by 16, so every channel lies between 0 and 1008 before channel 3 goes
                ' through tempkonvert1011. The word after a run is also decoded here, giving one
                ' more row, which matches the count in read_Time_Log.
                Time_Log_Array(decompress_array_index, 0) = ((Time_Log_compressed_Array(i) >> 26) And &H3F) * 16 '6 Bits ch 0
                Time_Log_Array(decompress_array_index, 1) = ((Time_Log_compressed_Array(i) >> 20) And &H3F) * 16 '6 Bits ch 1
                Time_Log_Array(decompress_array_index, 2) = ((Time_Log_compressed_Array(i) >> 14) And &H3F) * 16 '6 Bits ch 2
                Time_Log_Array(decompress_array_index, 3) = tempkonvert1011(((Time_Log_compressed_Array(i) >> 8) And &H3F) * 16) '6 Bits ch 3
                Time_Log_Array(decompress_array_index, 4) = ((Time_Log_compressed_Array(i) >> 2) And &H3F) * 16 '6 Bits ch 4
                decompress_array_index = decompress_array_index + 1
                decompress_last_value = 0
                If Debug.Visible Then Debug.TextBox_Debug.Text = Debug.TextBox_Debug.Text & Time_Log_compressed_Array(i) & "-> add value " & vbCrLf
            End If
        Next

        ' If the last word read is a run, its source word is the extra zero element of
        ' Time_Log_compressed_Array. Those rows are dropped by shrinking the upper bound to the
        ' last row before the run.
        If decompress_last_value > 0 Then ReDimInt(Time_Log_Array, decompress_array_index - decompress_last_value - 1, 10)
    End Sub

    ''' <summary>
    ''' The zoom changes only when the pointer is strictly inside the time log picture box and this
    ''' form is the active window. Only a delta of exactly 120 or -120 doubles or halves the zoom.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        Dim Mausposition_X As Integer
        Dim Mausposition_Y As Integer
        Dim i As Long

        Mausposition_X = Time_Log_PictureBox.PointToClient(MousePosition).X
        Mausposition_Y = Time_Log_PictureBox.PointToClient(MousePosition).Y
        If ((Mausposition_X > 0) And (Mausposition_X < Time_Log_PictureBox.Width) And (Mausposition_Y > 0) And (Mausposition_Y < Time_Log_PictureBox.Height)) And (GetActiveWindow = Me.Handle) Then 'Maus steht über Pic
            If e.Delta = 120 Then
                Time_Log_Zoom = Time_Log_Zoom * 2
            End If
            If e.Delta = -120 Then
                Time_Log_Zoom = Time_Log_Zoom / 2
            End If
            ' The zoom is clamped to 1/64 through 64; by powers of two that gives 13 possible
            ' values, matched below against table entries 0 to 13.
            If Time_Log_Zoom < 0.015625 Then Time_Log_Zoom = 0.015625
            If Time_Log_Zoom > 64 Then Time_Log_Zoom = 64
            For i = 0 To 13
                If Time_Log_Zoom = Time_Log_Zoom_Lut(i) Then
                    Exit For
                End If
            Next

            ' Setting the index raises ComboBox_Zoom_SelectedIndexChanged, which reloads
            ' Time_Log_Zoom from Time_Log_Zoom_Lut, so the combo box and the zoom stay in step.
            ComboBox_Zoom.SelectedIndex = i
        End If

    End Sub

    ''' <summary>
    ''' Time_Log_Zoom always comes from the table entry at the selected index, whether that index
    ''' was chosen by the user or set by the mouse wheel handler.
    ''' </summary>
    Private Sub ComboBox_Zoom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Zoom.SelectedIndexChanged
        Time_Log_Zoom = Time_Log_Zoom_Lut(ComboBox_Zoom.SelectedIndex)
    End Sub

End Class
