' Handles the file side of the extended diagnosis form: exporting the loaded counters, time log
' and event log as CSV files or as one binary log file, importing that log file again, resetting
' to empty defaults, clearing the device memory over the serial port, and printing. Export and
' import share the form's arrays and header fields. The binary layout Export_File writes is the
' one Import_File reads: a text header, a combined CRC32, thirteen header words, three data blocks
' and a two-byte end mark. Import checks the header, the sizes, the end mark and the checksum, and
' any failure resets everything through clear_Logs.
Partial Public Class Erweiterte_Diagnose_Form
    Inherits Form

    '-----------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------

    Private Sub Button_init_Memory_Click(sender As Object, e As EventArgs) Handles Button_init_Memory.Click
        ' open_Com returning 0 means the port could not be opened, so control jumps to the message
        ' at DB_Err_0 and nothing is sent.
        If open_Com() = 0 Then GoTo DB_Err_0
        ' --------------------------------------------------
        Init_Memory()
        ' The port is closed only here on the success path, because Init_Memory itself leaves it
        ' open.
        MSComm1.Close()

        ' Exit Sub keeps the success path from falling through into the error message below.
        Exit Sub
DB_Err_0:

        ' The message names the port held in Com_Port, followed by the first entry of Msg_Text.
        MsgBox(Com_Port & " " & Msg_Text(0), MsgBoxStyle.Exclamation)

    End Sub


    Private Function Create_CSV_Label(ByVal text As String) As ToolStripLabel
        Return New ToolStripLabel(text)
    End Function

    ''' <summary>
    ''' Adds CSV_Label and CSV_Separator to the context menu. Export_CSV reads CSV_Separator's Text
    ''' at each export, so changing it there changes every field break in the next export.
    ''' </summary>
    Public Sub Create_CSV_Menu()

        CSV_Menu.Items.Add(CSV_Label)
        CSV_Menu.Items.Add(CSV_Separator)

    End Sub

    Private Sub Button_export_csv_MouseDown(sender As Object, e As MouseEventArgs) Handles Button_export_csv.MouseDown

        ' A left press exports at once and a right press opens the separator menu. Both tests run,
        ' but a press reports one button, so at most one branch acts.
        If e.Button = MouseButtons.Left Then
            Export_CSV()
        End If

        If e.Button = MouseButtons.Right Then
            ' e.Location is relative to the button. Adding the button's Location moves it into the
            ' coordinate space of the button's parent, which is the form's space when the button
            ' sits directly on the form.
            CSV_Menu.Show(Me, e.Location + Button_export_csv.Location)
        End If

    End Sub

    ''' <summary>
    ''' Acts only on a port that is already open. Button_init_Memory_Click opens it first and closes
    ''' it afterwards.
    ''' </summary>
    Private Sub Init_Memory()

        If MSComm1.IsOpen = False Then
            Exit Sub
        End If

        ' RalreRix_Com_Flag stays True for the whole exchange and is reset at the end, whether the
        ' user confirms or cancels.
        RalreRix_Com_Flag = True

        ' Nothing is sent unless the user answers the warning from Msg_Text(3) with OK.
        If DialogResult.OK = MessageBox.Show(Msg_Text(3), "QuavoLio " & Form_Name, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) Then

            ' Two requests with code &H62 are sent in this order, the first with 2 as its last
            ' argument and the second with &HFF.
            Lies_Diagnose(&H62, 0, 0, 0, 0, 0, 2)
            Lies_Diagnose(&H62, 0, 0, 0, 0, 0, &HFF)

            ' After the Delay the whole log is read again, so the form shows the device data as
            ' they stand after the command.
            Delay(5)
            read_entire_Log()

        End If

        RalreRix_Com_Flag = False


    End Sub

    ''' <summary>
    ''' Writes the loaded data as CSV files into one folder: DH holds counters and histogram, DT
    ''' holds the time log (split into numbered parts when long), and DE holds the event log. Each
    ''' field is followed by Sep_Str, so each row also ends with a separator.
    ''' </summary>
    Private Sub Export_CSV()

        Dim ts As Long
        Dim te As Long
        Dim Log_Time_index As Long
        Dim CSV_File As System.IO.StreamWriter
        Dim CSV_Folder As String = ""
        Dim SaveFileDialog_CSV As New SaveFileDialog()
        Dim CSV_Filename As String
        Dim Log_Time_Part As String
        Dim SnFW_Part() As String
        Dim Log_SN_Part As String
        Dim Log_Time_Suffix As String = ""
        Dim Sep_Str As String = CSV_Separator.Text
        Dim Line_Number As Long
        Dim Time_Step As Long
        Dim Time_Step_End As Long
        Dim Time_Step_Index_File As Long
        Dim time_value As Integer
        Dim Counter_Array_Perc As Integer
        Dim Counter_Histo_Sum As ULong
        Dim counter_perc(3) As Integer

        ' Dots and colons are removed and spaces become underscores so the time fits in a file
        ' name, for example "12.34 56:78" becomes "1234_5678".
        Log_Time_Part = Replace(Replace(Replace(Log_Time_Str, ".", ""), " ", "_"), ":", "")
        ' Only the first comma-separated part of Log_SnFw_Str, with spaces removed, goes into file
        ' names. For example, "SN 123, FW 4" gives "SN123".
        SnFW_Part = Log_SnFw_Str.Split(",")
        Log_SN_Part = Replace(SnFW_Part(0), " ", "")

        CSV_Filename = "QuavoLio_csv_" & Log_SN_Part & "_" & Log_Time_Part

        With SaveFileDialog_CSV
            .FilterIndex = 2
            .RestoreDirectory = True
            .FileName = CSV_Filename
        End With

        If SaveFileDialog_CSV.ShowDialog() = DialogResult.OK Then

            ' The path picked in the dialog is created as a folder. Every CSV file below is
            ' written inside it under a fixed name and replaces any file of the same name.
            System.IO.Directory.CreateDirectory(SaveFileDialog_CSV.FileName)

            CSV_Folder = SaveFileDialog_CSV.FileName
            CSV_Filename = "\QuavoLio_" & Log_SN_Part & "_" & Log_Time_Part & "DH.csv"
            CSV_File = New System.IO.StreamWriter(CSV_Folder & CSV_Filename)
            Try
                ' The "sep=" line tells spreadsheet programs which separator to use when they open
                ' the file.
                CSV_File.WriteLine("sep=" & Sep_Str)
                CSV_File.WriteLine("QuavoLio Histogramm, " & Log_SnFw_Str & ", " & Log_Time_Str & Sep_Str)

                ' Counters 1 to 3 are summed into a ULong. With a zero sum all three shares stay
                ' at their initial 0.
                Counter_Histo_Sum = Counter_Array(1)
                Counter_Histo_Sum += Counter_Array(2)
                Counter_Histo_Sum += Counter_Array(3)

                If Counter_Histo_Sum > 0 Then

                    If Counter_Array(1) > 0 Then
                        ' CInt rounds each share to a whole percent. Counts 1, 1 and 2 give 25, 25
                        ' and 50, and counts 1, 1 and 1 give 33 each, so the shares need not add
                        ' up to 100.
                        counter_perc(0) = CInt(CDbl(Counter_Array(1)) / CDbl(Counter_Histo_Sum) * 100)
                    Else
                        counter_perc(0) = 0
                    End If
                    If Counter_Array(2) > 0 Then
                        counter_perc(1) = CInt(CDbl(Counter_Array(2)) / CDbl(Counter_Histo_Sum) * 100)
                    Else
                        counter_perc(1) = 0
                    End If
                    If Counter_Array(3) > 0 Then
                        counter_perc(2) = CInt(CDbl(Counter_Array(3)) / CDbl(Counter_Histo_Sum) * 100)
                    Else
                        counter_perc(2) = 0
                    End If
                End If
                ' Names 9 and 11 to 13 label the three shares. Name 10 with fixed ranges labels
                ' the ten histogram bins taken from counters 10 to 19.
                CSV_File.WriteLine(Counter_Array_Name(9) & " " & Counter_Array_Name(11) & Sep_Str & CStr(counter_perc(0)) & "%" & Sep_Str)
                CSV_File.WriteLine(Counter_Array_Name(9) & " " & Counter_Array_Name(12) & Sep_Str & CStr(counter_perc(1)) & "%" & Sep_Str)
                CSV_File.WriteLine(Counter_Array_Name(9) & " " & Counter_Array_Name(13) & Sep_Str & CStr(counter_perc(2)) & "%" & Sep_Str)

                CSV_File.WriteLine(Counter_Array_Name(10) & " 0-10%" & Sep_Str & CStr(Counter_Array(10)) & "x" & Sep_Str)
                CSV_File.WriteLine(Counter_Array_Name(10) & " 10-20%" & Sep_Str & CStr(Counter_Array(11)) & "x" & Sep_Str)
                CSV_File.WriteLine(Counter_Array_Name(10) & " 20-30%" & Sep_Str & CStr(Counter_Array(12)) & "x" & Sep_Str)
                CSV_File.WriteLine(Counter_Array_Name(10) & " 30-40%" & Sep_Str & CStr(Counter_Array(13)) & "x" & Sep_Str)
                CSV_File.WriteLine(Counter_Array_Name(10) & " 40-50%" & Sep_Str & CStr(Counter_Array(14)) & "x" & Sep_Str)
                CSV_File.WriteLine(Counter_Array_Name(10) & " 50-60%" & Sep_Str & CStr(Counter_Array(15)) & "x" & Sep_Str)
                CSV_File.WriteLine(Counter_Array_Name(10) & " 60-70%" & Sep_Str & CStr(Counter_Array(16)) & "x" & Sep_Str)
                CSV_File.WriteLine(Counter_Array_Name(10) & " 70-80%" & Sep_Str & CStr(Counter_Array(17)) & "x" & Sep_Str)
                CSV_File.WriteLine(Counter_Array_Name(10) & " 80-90%" & Sep_Str & CStr(Counter_Array(18)) & "x" & Sep_Str)
                CSV_File.WriteLine(Counter_Array_Name(10) & " 90-100%" & Sep_Str & CStr(Counter_Array(19)) & "x" & Sep_Str)

                ' Counters 21 to 23 are halved and written with unit "s", so a count of 7 becomes
                ' 3.5, shown with the current culture's decimal mark. Counters 24 and 25 are plain
                ' counts.
                CSV_File.WriteLine(Counter_Array_Name(1) & Sep_Str & CStr(Counter_Array(21) / 2) & "s" & Sep_Str)
                CSV_File.WriteLine(Counter_Array_Name(2) & Sep_Str & CStr(Counter_Array(22) / 2) & "s" & Sep_Str)
                CSV_File.WriteLine(Counter_Array_Name(3) & Sep_Str & CStr(Counter_Array(23) / 2) & "s" & Sep_Str)
                CSV_File.WriteLine(Counter_Array_Name(4) & Sep_Str & CStr(Counter_Array(24)) & "x" & Sep_Str)
                CSV_File.WriteLine(Counter_Array_Name(5) & Sep_Str & CStr(Counter_Array(25)) & "x" & Sep_Str)

                ' Actuator_Type 0 reports counter 26 in millimetres under name 6. Any other type
                ' reports it in degrees under name 7.
                If Actuator_Type = 0 Then
                    CSV_File.WriteLine(Counter_Array_Name(6) & Sep_Str & CStr(Counter_Array(26)) & "mm" & Sep_Str)
                Else
                    CSV_File.WriteLine(Counter_Array_Name(7) & Sep_Str & CStr(Counter_Array(26)) & "°" & Sep_Str)
                End If

                ' Counter 27 is divided by counter 28 and floored by Int, so 250 and 3 give 83. A
                ' zero counter 28 gives 0 instead of a division by zero.
                If Counter_Array(28) > 0 Then
                    Counter_Array_Perc = CInt(Int(Counter_Array(27) / Counter_Array(28)))
                Else
                    Counter_Array_Perc = 0
                End If
                CSV_File.WriteLine(Counter_Array_Name(8) & Sep_Str & CStr(Counter_Array_Perc) & "%" & Sep_Str)
            Finally
                ' Disposing flushes and closes the DH file even when a write throws, and the
                ' exception still leaves Export_CSV.
                If CSV_File IsNot Nothing Then
                    CSV_File.Dispose()
                End If
            End Try

            '
            ' Time log part
            '

            Line_Number = 0
            ' Time_Step_End is the last row index of Time_Log_Array. Rows are written from that
            ' row back down to row 0.
            Time_Step_End = Time_Log_Array.GetLength(0) - 1
            Time_Step_Index_File = Time_Step_End

            ' A suffix is used only when there are more rows than one part holds. A shorter log
            ' gets one DT file without a suffix.
            If Time_Step_End > 1000000 Then
                Log_Time_Suffix = "(0)"
            End If

            ' Each pass writes one DT part, at most 100 parts. With 1,500,001 rows, part "(0)"
            ' takes row numbers 0 to 1,000,000 and Line_Number becomes 1,000,001. Part "(1)" then
            ' takes the other 500,000 rows, after which Time_Step_Index_File is below 0 and the
            ' loop ends.
            For Time_Step = 0 To 99

                CSV_Filename = "\QuavoLio_" & Log_SN_Part & "_" & Log_Time_Part & "DT" & Log_Time_Suffix & ".csv"

                CSV_File = New System.IO.StreamWriter(CSV_Folder & CSV_Filename)
                Try
                    CSV_File.WriteLine("QuavoLio Time-Log, " & Log_SnFw_Str & ", " & Log_Time_Str & Sep_Str)
                    CSV_File.WriteLine(Time_Base_Str & " " & CStr(Diagnose_Time_Base) & "s " & Sep_Str &
                                       Time_Log_Name(0) & Sep_Str &
                                       Time_Log_Name(1) & Sep_Str &
                                       Time_Log_Name(2) & Sep_Str &
                                       Time_Log_Name(3) & Sep_Str &
                                       Time_Log_Name(4) & Sep_Str &
                                       Time_Log_Name(5) & Sep_Str &
                                       Time_Log_Name(6) & Sep_Str &
                                       Time_Log_Name(7) & Sep_Str &
                                       Time_Log_Name(8) & Sep_Str &
                                       Time_Log_Name(9) & Sep_Str)

                    For Log_Time_index = 0 To Time_Step_End

                        ' The first column is a running row number that continues across parts
                        ' through Line_Number. It counts rows in file order, not by array index.
                        CSV_File.Write(CStr(Line_Number + Log_Time_index) & Sep_Str)

                        ' Only values 0 to 4 of each array row are written.
                        For time_value = 0 To 4
                            CSV_File.Write(CStr(Time_Log_Array(Time_Step_Index_File, time_value)) & Sep_Str)
                        Next
                        CSV_File.WriteLine()

                        ' Because the index runs backwards, the last array row appears first in
                        ' the file.
                        Time_Step_Index_File -= 1

                        If Time_Step_Index_File < 0 Then
                            Exit For 'Log_Time_index 
                        End If

                        ' This caps one part at 1,000,001 rows (indexes 0 to 1,000,000) before the
                        ' next part begins.
                        If Log_Time_index >= 1000000 Then
                            Exit For 'Log_Time_index 
                        End If

                    Next
                Finally
                    If CSV_File IsNot Nothing Then
                        CSV_File.Dispose()
                    End If
                End Try

                ' Log_Time_index is the last row's index, so the next file goes on one after it.
                Line_Number += Log_Time_index + 1

                ' The next part's suffix is prepared here and is used only if another pass
                ' follows.
                Log_Time_Suffix = "(" & CStr(Time_Step + 1) & ")"

                If Time_Step_Index_File < 0 Then
                    Exit For 'Time_Step     
                End If

            Next

            '
            ' Event log part
            '

            CSV_Filename = "\QuavoLio_" & Log_SN_Part & "_" & Log_Time_Part & "DE.csv"

            ' The Using block closes the DE file even when a write throws.
            Using Event_CSV_File As New System.IO.StreamWriter(CSV_Folder & CSV_Filename)

                Event_CSV_File.WriteLine("DRADEREX12x Event-Log, , " & Log_SnFw_Str & ", " & Log_Time_Str & Sep_Str)
                Event_CSV_File.WriteLine(Event_Log_Name(4) & Sep_Str &
                                   DataGrid_Event_Log.Columns(2).HeaderText & Sep_Str &
                                   DataGrid_Event_Log.Columns(3).HeaderText & Sep_Str &
                                   DataGrid_Event_Log.Columns(4).HeaderText & Sep_Str &
                                   DataGrid_Event_Log.Columns(5).HeaderText & Sep_Str &
                                   DataGrid_Event_Log.Columns(6).HeaderText & Sep_Str &
                                   DataGrid_Event_Log.Columns(7).HeaderText & Sep_Str &
                                   DataGrid_Event_Log.Columns(8).HeaderText & Sep_Str)

                ' Every row of Event_Log_Array is visited, but a row whose first column is 0
                ' counts as empty and is skipped.
                te = Event_Log_Array.GetLength(0) - 1

                For ts = 0 To te

                    ' Column 1 also indexes Error_Codes to add its text, so it must lie inside
                    ' that array. After it come extension columns 0, 1, 2, 4 and 5; column 3 is
                    ' not exported.
                    If Event_Log_Array(ts, 0) <> 0 Then
                        Event_CSV_File.WriteLine(
                           CStr(Event_Log_Array(ts, 0)) & Sep_Str &
                           CStr(Event_Log_Array(ts, 1)) & Sep_Str &
                           CStr(Error_Codes(Event_Log_Array(ts, 1))) & Sep_Str &
                           CStr(Event_Log_Extension_Array(ts, 0)) & Sep_Str &
                           CStr(Event_Log_Extension_Array(ts, 1)) & Sep_Str &
                           CStr(Event_Log_Extension_Array(ts, 2)) & Sep_Str &
                           CStr(Event_Log_Extension_Array(ts, 4)) & Sep_Str &
                           CStr(Event_Log_Extension_Array(ts, 5)) & Sep_Str)
                    End If

                Next
            End Using
        End If
    End Sub


    Private Sub Button_export_File_Click(sender As Object, e As EventArgs) Handles Button_export_Log.Click

        Export_File()

    End Sub

    ''' <summary>
    ''' Writes a 32-bit value as four bytes, most significant first, so &amp;H12345678 becomes 12 34
    ''' 56 78.
    ''' </summary>
    Private Sub Write_bin(stream As IO.FileStream, value As UInteger)
        stream.WriteByte((value And &HFF000000) >> 24)
        stream.WriteByte((value And &HFF0000) >> 16)
        stream.WriteByte((value And &HFF00) >> 8)
        stream.WriteByte(value And &HFF)

    End Sub

    ''' <summary>
    ''' Reads four bytes in file order and takes the first as most significant, mirroring Write_bin,
    ''' so 12 34 56 78 gives &amp;H12345678. Import_File checks that enough bytes remain before
    ''' calling it.
    ''' </summary>
    Private Function Read_bin(stream As IO.FileStream) As UInteger
        Return CUInt((stream.ReadByte() << 24 Or stream.ReadByte() << 16 Or stream.ReadByte() << 8 Or stream.ReadByte()) And &HFFFFFFFF&)

    End Function

    ''' <summary>
    ''' Writes the loaded data as a binary .log file in the exact layout Import_File reads back. The
    ''' CRCs are computed before the dialog opens, so they are computed even when the user cancels.
    ''' </summary>
    Private Sub Export_File()
        Dim i As Long
        Dim Log_Time_Part As String
        Dim SnFW_Part() As String
        Dim Log_SN_Part As String
        Dim LogFileFilter As String
        Dim data_CRC32(3) As UInt32
        Dim log_file_CRC32 As UInt32

        Log_Time_Part = Replace(Replace(Replace(Log_Time_Str, ".", ""), " ", "_"), ":", "")
        SnFW_Part = Log_SnFw_Str.Split(",")
        Log_SN_Part = Replace(SnFW_Part(0), " ", "")

        ' Text header, for example "QuavoLio;V1.0;<sn,fw>;<time>;>>". The reader splits on ";" and
        ' stops at the first two consecutive ">" characters. The serial/firmware and time strings
        ' must therefore contain neither ";" nor ">>".
        LogFileFilter = "QuavoLio;" & Log_Version & ";" & Log_SnFw_Str & ";" & Log_Time_Str & ";>>"

        ' get the log file CRC32
        Dim SaveFileDialog_LOG As New SaveFileDialog()

        With SaveFileDialog_LOG
            .Filter = "(*.log)|*.log"
            .FilterIndex = 2
            .RestoreDirectory = True
            .FileName = "QuavoLio_" & Log_SN_Part & "_" & Log_Time_Part & ".log"
        End With

        ' Each array's CRC covers the whole array, and the file CRC is the CRC of those values.
        ' data_CRC32 has four elements and the fourth stays 0, both here and on import.
        data_CRC32(0) = get_CRC32(Counter_Array)
        data_CRC32(1) = get_CRC32(Time_Log_compressed_Array)
        data_CRC32(2) = get_CRC32(Event_Log_compressed_Array)

        log_file_CRC32 = get_CRC32(data_CRC32)

        If SaveFileDialog_LOG.ShowDialog() = DialogResult.OK Then

            ' FileMode.Create replaces an existing file of the same name.
            Dim fs As New IO.FileStream(SaveFileDialog_LOG.FileName, IO.FileMode.Create)

            'write the file Filter
            For i = 1 To LogFileFilter.Length
                ' Each character becomes one byte, so a character code above 255 cannot be
                ' converted and raises an exception here.
                fs.WriteByte(AscW(Mid(LogFileFilter, i, 1)))
            Next i

            Write_bin(fs, log_file_CRC32)
            Write_bin(fs, Actuator_Type)
            ' Each array count is its length minus one, which is also how many elements the loops
            ' below write, so the last element of each array is not stored. Import rejects a
            ' counter count above 41 and compressed sizes above 1024.
            Write_bin(fs, Counter_Array.GetLength(0) - 1)
            Write_bin(fs, Diagnose_Time_Base)
            Write_bin(fs, Diagnose_Time_Index)

            Write_bin(fs, Time_Log_Array_Size)
            Write_bin(fs, Time_Log_compressed_Array.GetLength(0) - 1)
            Write_bin(fs, Time_Log_Memory_Size)
            Write_bin(fs, Diagnose_current_Time)
            Write_bin(fs, Time_Log_Limit_up)
            Write_bin(fs, Time_Log_Limit_down)

            Write_bin(fs, Event_Log_compressed_Array.GetLength(0) - 1)
            Write_bin(fs, Event_Log_Memory_Size)
            Write_bin(fs, Event_Time_Stamp)

            For i = 0 To Counter_Array.GetLength(0) - 2
                Write_bin(fs, Counter_Array(i))
            Next i

            For i = 0 To Time_Log_compressed_Array.GetLength(0) - 2
                Write_bin(fs, Time_Log_compressed_Array(i))
            Next i

            For i = 0 To Event_Log_compressed_Array.GetLength(0) - 2
                Write_bin(fs, Event_Log_compressed_Array(i))
            Next i

            'Write the End Point
            fs.WriteByte(&H3C)
            fs.WriteByte(&H3C)

            ' Closing flushes the buffered bytes. Import_File checks the two &H3C bytes just
            ' written as the end mark.
            fs.Close()

        End If

    End Sub

    Private Sub Button_import_File_Click(sender As Object, e As EventArgs) Handles Button_import_Log.Click

        Import_File()

    End Sub
    ''' <summary>
    ''' Reads a .log file written by Export_File back into the form's arrays. Format errors jump to
    ''' open_Err_Log_File and a checksum mismatch jumps to open_Err_Log_File_CRC32; both paths reset
    ''' the data through clear_Logs.
    ''' </summary>
    Private Sub Import_File()

        Dim filterIndex As Integer = 0
        Dim LogFileFilter() As String
        Dim LogFileFilter1 As String
        Dim data_CRC32(3) As UInt32
        Dim log_file_CRC32_file As UInt32
        Dim Log_File_Extension_Byte1 As Byte
        Dim Log_File_Extension_Byte2 As Byte
        Dim i As Long
        Dim fs As IO.FileStream = Nothing

        Dim OpenFileDialog_Log As New OpenFileDialog()

        With OpenFileDialog_Log
            .Filter = "(*.log)|*.log"
            .FilterIndex = 2
            .RestoreDirectory = True
        End With

        If OpenFileDialog_Log.ShowDialog() = DialogResult.OK Then

            ' Open the file
            fs = New IO.FileStream(OpenFileDialog_Log.FileName, IO.FileMode.Open)

            ' Create the reader
            Dim reader As New System.IO.BinaryReader(fs)

            ' check header of file
            LogFileFilter1 = ""
            ' Bytes are collected until two consecutive &H3E bytes end the text header, with Byte2
            ' holding the previous byte for that test. A header over 255 bytes is rejected, as is
            ' a file that ends before the mark, because a read past the end gives 255.
            Do
                Log_File_Extension_Byte2 = Log_File_Extension_Byte1
                Log_File_Extension_Byte1 = CByte(fs.ReadByte() And &HFF&)
                LogFileFilter1 = LogFileFilter1 & ChrW(Log_File_Extension_Byte1)

                filterIndex = filterIndex + 1
                If filterIndex > 255 Then GoTo open_Err_Log_File
            Loop Until Log_File_Extension_Byte2 = &H3E And Log_File_Extension_Byte1 = &H3E

            LogFileFilter = LogFileFilter1.Split(";")
            ' Field 0 must be the literal name and field 1 must equal Log_Version. Otherwise the
            ' file is closed without a message and the loaded data stay as they were.
            If LogFileFilter(0) = "QuavoLio" AndAlso LogFileFilter(1) = Log_Version Then

                '---------------------------------------
                ' clear all arrays
                '
                'Error codes
                For i = 0 To 31
                    Error_Codes_Count(i) = 0
                Next i
                Error_Count_Total = 0

                'Time-Log data
                ReDimInt(Time_Log_Array, 0, 10)

                'Event-Log data
                DataGrid_Event_Log.Rows.Clear()
                ReDimLong(Event_Log_Array, 0, 2)
                ReDimInt(Event_Log_Extension_Array, 0, 4)
                Event_Log_Array_Size = 0
                '---------------------------------------

                Log_SnFw_Str = LogFileFilter(2)
                ' Fields 2 and 3 become the serial/firmware and time strings, which the window
                ' title and the file names of later exports reuse.
                Log_Time_Str = LogFileFilter(3)

                Me.Text = "QuavoLio " & Form_Name & "   file: " & OpenFileDialog_Log.SafeFileName & " / QuavoLio (" & Log_SnFw_Str & ") " & Log_Time_Str

                ' The checksum and the 13 header words must all be in the file.
                If fs.Length - fs.Position < 14 * 4 Then GoTo open_Err_Log_File
                ' The stored checksum is read first but is compared only after every block and the
                ' end mark have been read.
                log_file_CRC32_file = Read_bin(fs)

                Actuator_Type = CInt(Read_bin(fs))
                ' These reads must follow the exact order of the Write_bin calls in Export_File. A
                ' swapped pair would load values into the wrong fields without any error.
                Counter_Array_Size = CULng(Read_bin(fs))

                Diagnose_Time_Base = CInt(Read_bin(fs))
                Diagnose_Time_Index = CInt(Read_bin(fs))

                Time_Log_Array_Size = CULng(Read_bin(fs))
                Time_Log_compressed_Size = CInt(Read_bin(fs))
                Time_Log_Memory_Size = CInt(Read_bin(fs))
                Diagnose_current_Time = CLng(Read_bin(fs))
                Time_Log_Limit_up = CInt(Read_bin(fs))
                Time_Log_Limit_down = CInt(Read_bin(fs))

                Event_Log_compressed_Size = CInt(Read_bin(fs))
                Event_Log_Memory_Size = CInt(Read_bin(fs))
                Event_Time_Stamp = CUInt(Read_bin(fs))
                Event_Log_Array_Size = CULng(Event_Log_compressed_Size)

                ' Limits taken from the header are checked before any ReDim, so a damaged file
                ' cannot request very large arrays, and a file cut short cannot be read past its end.
                If Counter_Array_Size > 41 Or Time_Log_compressed_Size > 1024 Or Event_Log_compressed_Size > 1024 Or
                   fs.Position + 4 * (Counter_Array_Size + Time_Log_compressed_Size + Event_Log_compressed_Size) + 2 > fs.Length Then
                    GoTo open_Err_Log_File
                End If

                ' Using the count as the upper bound gives one element more than is read. That
                ' element stays 0, so GetLength(0) - 1 equals the count again on the next export.
                ReDim Counter_Array(CLng(Counter_Array_Size))
                For i = 0 To CLng(Counter_Array_Size - 1)
                    Counter_Array(i) = CUInt(Read_bin(fs))
                Next i

                ReDim Time_Log_compressed_Array(Time_Log_compressed_Size)
                For i = 0 To Time_Log_compressed_Size - 1
                    Time_Log_compressed_Array(i) = CUInt(Read_bin(fs))
                Next i
                ' Time_Log_decompress receives the number of words just read and works on
                ' Time_Log_compressed_Array; Event_Log_decompress does the same for the event
                ' block.
                Time_Log_decompress(Time_Log_compressed_Size)

                ReDim Event_Log_compressed_Array(Event_Log_compressed_Size)
                For i = 0 To Event_Log_compressed_Size - 1
                    Event_Log_compressed_Array(i) = CUInt(Read_bin(fs))
                Next i
                Event_Log_decompress(Event_Log_compressed_Size)

                ' read end bytes (-1 at the end of a truncated file gives 255, not the end mark)
                Log_File_Extension_Byte1 = CByte(fs.ReadByte() And &HFF&)
                Log_File_Extension_Byte2 = CByte(fs.ReadByte() And &HFF&)
                ' Anything other than two &H3C bytes directly after the data blocks rejects the
                ' file.
                If Log_File_Extension_Byte1 = &H3C And Log_File_Extension_Byte2 = &H3C Then
                Else
                    GoTo open_Err_Log_File
                End If

                ' calculate and check CRC32 of the file
                data_CRC32(0) = get_CRC32(Counter_Array)
                data_CRC32(1) = get_CRC32(Time_Log_compressed_Array)
                data_CRC32(2) = get_CRC32(Event_Log_compressed_Array)

                If log_file_CRC32_file = get_CRC32(data_CRC32) Then
                Else
                    GoTo open_Err_Log_File_CRC32
                End If

                ' The displays are redrawn and the memory usage updated only after the checksum
                ' has matched.
                Counter_PictureBox.Refresh()
                Histogramm_PictureBox.Refresh()
                Time_Log_PictureBox.Refresh()
                DataGrid_Event_Log.Refresh()

                Set_Event_Log_Memory_usage()
                Set_Time_Log_Memory_usage()

            End If

            ' Closing the reader also closes fs, so the following Close has no further effect.
            reader.Close()
            fs.Close()

        End If

        Exit Sub

' Reached only from the checksum test, while fs is still open.
open_Err_Log_File_CRC32:

        fs.Close()
        clear_Logs()

        MsgBox(Msg_Text(1), MsgBoxStyle.Critical)

        Exit Sub

' Reached from the header, size and end-mark checks. clear_Logs discards the data read so far
' before the message appears.
open_Err_Log_File:

        fs.Close()
        clear_Logs()

        MsgBox(Msg_Text(2), MsgBoxStyle.Critical)

        Exit Sub
    End Sub

    ''' <summary>
    ''' Resets every log field and array to its empty default and redraws, so the form shows no
    ''' data. Counter_Array_Size 40 gives 41 counters, indexes 0 to 40.
    ''' </summary>
    Private Sub clear_Logs()

        Dim i As Long

        Actuator_Type = 0
        Counter_Array_Size = 40
        Diagnose_Time_Base = 1
        Diagnose_Time_Index = 0

        Time_Log_Array_Size = 2
        Time_Log_compressed_Size = 0
        Time_Log_Memory_Size = 0
        Diagnose_current_Time = 0
        Time_Log_Limit_up = 0
        Time_Log_Limit_down = 0

        Event_Log_compressed_Size = 0
        Event_Log_Memory_Size = 0
        Event_Time_Stamp = 0
        Event_Log_Array_Size = 0

        ' set all arrays to defaults
        ' clean Counters; an imported file may have left fewer than the default size
        ReDim Counter_Array(Counter_Array_Size)
        For i = 0 To Counter_Array_Size
            Counter_Array(i) = 0
        Next i

        ' ReDimInt and ReDimLong give the time and event arrays the same empty shapes Import_File
        ' uses.
        ReDimInt(Time_Log_Array, 0, 10)
        ReDim Time_Log_compressed_Array(0)
        DataGrid_Event_Log.Rows.Clear()
        ReDimLong(Event_Log_Array, 0, 2)
        ReDim Event_Log_compressed_Array(0)
        Counter_PictureBox.Refresh()
        Histogramm_PictureBox.Refresh()
        Time_Log_PictureBox.Refresh()
        DataGrid_Event_Log.Refresh()
        Set_Event_Log_Memory_usage()
        Set_Time_Log_Memory_usage()

    End Sub


    Private Sub Button_Print_Click(sender As Object, e As EventArgs) Handles Button_Print.Click

        Print_Dialog()

    End Sub

    ''' <summary>
    ''' The print dialog only selects printer settings. On OK, a preview of Print_Document opens,
    ''' and the user prints from there.
    ''' </summary>
    Private Sub Print_Dialog()

        ' Assigning the Document lets the dialog apply the chosen settings to Print_Document,
        ' which the preview then uses.
        PrintDialog.Document = Print_Document

        If PrintDialog.ShowDialog() = DialogResult.OK Then

            PrintPreviewDialog.Document = Print_Document
            PrintPreviewDialog.ShowDialog()

        End If

    End Sub


End Class
