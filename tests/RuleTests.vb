Imports RalreRix

''' <summary>The rules the jobs rest on: frames, checksums, decoding and conversions.</summary>
Public Class RuleTests
    ''' <summary>
    ''' Builds a received frame as a string with one character per byte value, the form that crc
    ''' takes.
    ''' </summary>
    Private Shared Function Frame(ParamArray bytes() As Integer) As String
        Return String.Concat(bytes.Select(Function(b) ChrW(b)))
    End Function

    <Fact>
    Public Sub SendFrame_folds_the_checksum_and_crc_accepts_only_frames_that_fold_to_255()
        ' The other end runs cat, which echoes every byte written, so reading the port returns the
        ' frames that were sent.
        Using echo As New Pty("cat")
            OnUI(Sub()
                     Dim form As Erweiterte_Diagnose_Form = New_Form(echo.Port)
                     form.open_Com()
                     ' The checksum byte brings the frame's end-around-carry sum to 255: AA+1E+05
                     ' = 205, and 205 + 50 = 255.
                     form.SendFrame(&HAA, &H1E, 5, 0, 0)
                     ' Here the carries fold back in: 170 + 255 = 425 = 1A9h, which folds to A9h +
                     ' 1 = 170 again, so after four FF bytes the sum is still 170, and 170 + 85 =
                     ' 255.
                     form.SendFrame(&HAA, &HFF, &HFF, &HFF, &HFF)
                     Dim sent(11) As Byte
                     Dim count As Integer = 0
                     form.MSComm1.ReadTimeout = 5000
                     ' Read may return fewer bytes than asked, so the loop runs until all 12 bytes
                     ' of the two 6-byte frames have arrived, and the 5 s timeout keeps it from
                     ' hanging.
                     Do While count < 12
                         count += form.MSComm1.Read(sent, count, 12 - count)
                     Loop
                     form.MSComm1.Close()
                     Assert.Equal({&HAA, &H1E, 5, 0, 0, 50, &HAA, &HFF, &HFF, &HFF, &HFF, 85}, sent.Select(Function(b) CInt(b)))
                     ' 55h+1Fh+0+2+3 = 121 and 121 + 86h (134) = 255, so crc returns 1; with 87h
                     ' the sum is 256, which folds to 1, and changing 55h to 56h does the same, so
                     ' both return 0.
                     Assert.Equal(1, form.crc(Frame(&H55, &H1F, 0, 2, 3, &H86)))
                     Assert.Equal(0, form.crc(Frame(&H55, &H1F, 0, 2, 3, &H87)))
                     Assert.Equal(0, form.crc(Frame(&H56, &H1F, 0, 2, 3, &H86)))
                 End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub A_port_that_opens_but_never_answers_gives_up_and_returns_0()
        ' sleep keeps the other end open but never writes, so every read times out.
        Using silent As New Pty("sleep 600")
            OnUI(Sub()
                     Dim form As Erweiterte_Diagnose_Form = New_Form(silent.Port)
                     form.open_Com()
                     Dim value As Long = 7
                     ' A read that gets no answer returns 0, leaves value at 7 and sets CommError.
                     Assert.Equal(0, form.Liesparameter(value, 0))
                     Assert.Equal(0, form.Lies_Diagnose(&H60, 0, 0, 0, 0, 1, 0))
                     Assert.Equal(7L, value)
                     Assert.True(form.CommError)
                     form.MSComm1.Close()
                 End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Read_entire_log_on_a_port_that_cannot_open_says_not_available()
        OnUI(Sub()
                 ' This path cannot be opened, so the read shows a single message box naming the
                 ' port.
                 Dim form As Erweiterte_Diagnose_Form = New_Form("/nonexistent/COM9")
                 Assert.Equal({"/nonexistent/COM9 not available"},
                              Answering({"OK"}, Sub() Read_All(form)))
             End Sub)
    End Sub

    <Fact>
    Public Sub CRC32_depends_on_every_word_and_its_order()
        OnUI(Sub()
                 Dim form As Erweiterte_Diagnose_Form = New_Form("COM1")
                 ' The CRC-32 of the words' bytes, low byte first.
                 Assert.Equal(0UI, form.get_CRC32({}))
                 Assert.Equal(&H381177CUI, form.get_CRC32({1UI, 2UI}))
                 Assert.Equal(&H9FBBBF71UI, form.get_CRC32({2UI, 1UI}))
             End Sub)
    End Sub

    <Fact>
    Public Sub Time_log_runs_repeat_the_older_word_and_a_run_in_the_last_place_is_dropped()
        OnUI(Sub()
                 Dim form As Erweiterte_Diagnose_Form = New_Form("COM1")
                 ' plain packs five 6-bit fields, 10, 20, 30, 32 and 40, at bits 26, 20, 14, 8 and
                 ' 2.
                 Dim plain As UInteger = (10UI << 26) Or (20UI << 20) Or (30UI << 14) Or (32UI << 8) Or (40UI << 2)
                 ' The first word has low bit 1 and count 3 above the two low bits, so it is a run
                 ' that repeats the next, older word three times; with size 4 that gives row 0
                 ' plus plain and its three repeats, 5 rows in all.
                 Set_(form, "Time_Log_compressed_Array", New UInteger() {(3UI << 2) Or 1UI, plain, 0UI})
                 Set_(form, "Time_Log_Array_Size", 4UL)
                 Call_(form, "Time_Log_decompress", 2L)
                 Dim rows(,) As Integer = Get_(form, "Time_Log_Array")
                 Assert.Equal(5, rows.GetLength(0))
                 For row As Integer = 1 To 4
                     ' Each field times 16 gives the row values 160, 320, 480 and 640, while 32 ×
                     ' 16 = 512 becomes 44, just as tempkonvert1011(512) does below.
                     Assert.Equal({160, 320, 480, 44, 640}, {rows(row, 0), rows(row, 1), rows(row, 2), rows(row, 3), rows(row, 4)})
                 Next
                 ' Here the run is in the last place, with no older word to repeat, so it is
                 ' dropped and only row 0 and the plain row remain.
                 Set_(form, "Time_Log_compressed_Array", New UInteger() {plain, (2UI << 2) Or 1UI, 0UI})
                 Set_(form, "Time_Log_Array_Size", 3UL)
                 Call_(form, "Time_Log_decompress", 2L)
                 rows = Get_(form, "Time_Log_Array")
                 Assert.Equal(2, rows.GetLength(0))
                 Assert.Equal(640, rows(1, 4))
             End Sub)
    End Sub

    <Fact>
    Public Sub Event_log_reads_value_words_and_skips_unknown_codes()
        OnUI(Sub()
                 Dim form As Erweiterte_Diagnose_Form = New_Form("COM1")
                 ' The value word packs an event's extra fields, which row 1 shows as 40%, 20%,
                 ' 100%, 44°C and 80.
                 Dim value As UInteger = (20UI << 26) Or (10UI << 20) Or (24UI << 14) Or (2UI << 12) Or (32UI << 6) Or 5UI
                 ' The time sits above bit 6 and the code above bit 1; the first entry (time 100,
                 ' code 8) has low bit 1, so the next word is its value word, code 15 at time 150
                 ' is skipped as unknown, and code 20 at time 200 has no value word.
                 Set_(form, "Event_Log_compressed_Array", New UInteger() {(100UI << 6) Or (8UI << 1) Or 1UI, value, (150UI << 6) Or (15UI << 1), (200UI << 6) Or (20UI << 1), 0UI})
                 Set_(form, "Event_Log_Array_Size", 4UL)
                 ' Ages are measured against 300: 200 - 300 = -100 s gives "-1min 40s", and 100 -
                 ' 300 = -200 s gives "-3min 20s".
                 Set_(form, "Event_Time_Stamp", 300UI)
                 Call_(form, "Event_Log_decompress", 4L)
                 Dim grid As DataGridView = form.DataGrid_Event_Log
                 Assert.Equal(2, grid.Rows.Count)
                 Assert.Equal({"-1min 40s", "0s", "Error code 20", "Power on", "-", "-", "-", "-", "-"},
                              Enumerable.Range(0, 9).Select(Function(c) grid.Rows(0).Cells(c).Value.ToString()))
                 Assert.Equal({"-3min 20s", "1min 40s", "Error code 8", "Critical / maximum temperature reached", "40%", "20%", "100%", "44°C", "80"},
                              Enumerable.Range(0, 9).Select(Function(c) grid.Rows(1).Cells(c).Value.ToString()))
                 Assert.Equal(101, Get_(form, "Event_Log_Extension_Array")(0, 2))
             End Sub)
    End Sub

    <Fact>
    Public Sub Time_distance_and_temperature_conversions_keep_their_limits()
        OnUI(Sub()
                 Dim form As Erweiterte_Diagnose_Form = New_Form("COM1")
                 ' 90061 s = 86400 + 3600 + 60 + 1, which gives one of each unit; 3600 gives only
                 ' "1h " with its trailing space, and a negative time gives "0s".
                 Assert.Equal("1d 1h 1min 1s", Call_(form, "Convert_time", 90061L, CByte(1), CByte(20)))
                 Assert.Equal("1h ", Call_(form, "Convert_time", 3600L, CByte(1), CByte(20)))
                 Assert.Equal("0s", Call_(form, "Convert_time", -5L, CByte(1), CByte(20)))
                 ' With 5 as the last argument, the text is cut to five characters and followed by
                 ' "...".
                 Assert.Equal("1d 1...", Call_(form, "Convert_time", 90061L, CByte(1), CByte(5)))
                 ' Below 1000 a distance stays in mm; 1500 becomes 1.50 m and 1234567 becomes 1.23
                 ' km, formatted with the current culture's separator.
                 Assert.Equal("0mm", Call_(form, "Convert_distance", 0L))
                 Assert.Equal("999mm", Call_(form, "Convert_distance", 999L))
                 Assert.Equal(Format(1.5, "#0.00m"), Call_(form, "Convert_distance", 1500L))
                 Assert.Equal(Format(1.23, "#0.00km"), Call_(form, "Convert_distance", 1234567L))
                 ' 512 converts to 44, and both 0 and 1 convert to 0.
                 Assert.Equal(44, form.tempkonvert1011(512))
                 Assert.Equal(0, form.tempkonvert1011(0))
                 Assert.Equal(0, form.tempkonvert1011(1))
             End Sub)
    End Sub
End Class
