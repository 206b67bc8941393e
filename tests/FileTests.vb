Imports System.IO
Imports RalreRix

Public Class FileTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own empty temporary folder.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    ''' <summary>
    ''' The save dialog is answered with the full path, and the written bytes are then read back
    ''' from that path.
    ''' </summary>
    Private Function Export(form As Erweiterte_Diagnose_Form, name As String) As Byte()
        Answering({Path.Combine(Folder, name)}, AddressOf form.Button_export_Log.PerformClick)
        Return File.ReadAllBytes(Path.Combine(Folder, name))
    End Function

    ''' <summary>
    ''' Writes the bytes, answers the open dialog with the path and then any message box with OK,
    ''' and returns the message texts, which are empty when no box is shown.
    ''' </summary>
    Private Function Import(form As Erweiterte_Diagnose_Form, name As String, data() As Byte) As List(Of String)
        File.WriteAllBytes(Path.Combine(Folder, name), data)
        Return Answering({Path.Combine(Folder, name), "OK"}, AddressOf form.Button_import_Log.PerformClick)
    End Function

    <Fact>
    Public Sub Export_log_writes_header_checksum_sizes_words_and_end_mark()
        With_Device("",
                    Sub(form, device)
                        Dim data() As Byte = Export(Read_All(form), "a.log")
                        Dim text As String = System.Text.Encoding.ASCII.GetString(data)
                        Assert.StartsWith("QuavoLio;V1.0;SN 70247, FW V2.3;", text)
                        ' header is the offset of the first binary byte after the text header,
                        ' just past ">>".
                        Dim header As Integer = text.IndexOf(">>") + 2
                        ' The file holds 14 header words, then 40 counter words, 54 time-log words
                        ' and 11 event-log words of four bytes each, then the two bytes "<<".
                        Assert.Equal(header + 14 * 4 + (40 + 54 + 11) * 4 + 2, data.Length)
                        ' The byte at offset 11 of the header words holds the counter count, 40;
                        ' the g.log case below edits the same byte.
                        Assert.Equal(40, data(header + 11))
                        Assert.EndsWith("<<", text)
                    End Sub)
    End Sub

    <Fact>
    Public Sub Import_log_restores_what_export_wrote_and_rejects_other_damaged_and_changed_files()
        Dim data() As Byte = Nothing
        With_Device("", Sub(form, device) data = Export(Read_All(form), "b.log"))
        OnUI(Sub()
                 Dim form As Erweiterte_Diagnose_Form = New_Form("COM1")
                 ' An exported file imports with no message and restores the counters, time log
                 ' and events, and the title then names both the file and the device.
                 Assert.Empty(Import(form, "b.log", data))
                 Assert.Equal(3000UI, Get_(form, "Counter_Array")(1))
                 Assert.Equal(79, Get_(form, "Time_Log_Array").GetLength(0))
                 Assert.Equal(8, form.DataGrid_Event_Log.Rows.Count)
                 Assert.StartsWith("QuavoLio Extended diagnostics 4.02   file: b.log / QuavoLio (SN 70247, FW V2.3) ", form.Text)

                 Dim other() As Byte = data.Clone()
                 ' Byte 13 is the ';' after the version field, so the header loses its layout;
                 ' such a file is passed over without a message, and the data loaded before stay.
                 other(13) = AscW("9"c)
                 Assert.Empty(Import(form, "c.log", other))
                 Assert.Equal(8, form.DataGrid_Event_Log.Rows.Count)

                 Dim damaged() As Byte = data.Clone()
                 ' Zeroing the last byte breaks the "<<" end mark, so the import reports "Invalide
                 ' Log file" and clears the counters and grid loaded earlier.
                 damaged(damaged.Length - 1) = 0
                 Assert.Equal({"Invalide Log file"}, Import(form, "d.log", damaged))
                 Assert.Equal(0UI, Get_(form, "Counter_Array")(1))
                 Assert.Equal(0, form.DataGrid_Event_Log.Rows.Count)
                 ' The rejected file is closed again.
                 Using New FileStream(Path.Combine(Folder, "d.log"), FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                 End Using
                 ' Dropping the two-byte end mark is rejected in the same way.
                 Assert.Equal({"Invalide Log file"}, Import(form, "t.log", data.Take(data.Length - 2).ToArray()))
                 ' A file with ">>" and nothing after it is ignored without a message.
                 Assert.Empty(Import(form, "f.log", System.Text.Encoding.ASCII.GetBytes("notes>>")))
                 ' Files cut inside the header words and inside the time-log words.
                 Dim counters As Integer = Array.IndexOf(data, CByte(62)) + 2 + 14 * 4
                 ' Cutting 30 bytes before the counters ends the file inside the header words, and
                 ' cutting 30 bytes past the 160 counter bytes ends it inside the time-log words.
                 Assert.Equal({"Invalide Log file"}, Import(form, "h.log", data.Take(counters - 30).ToArray()))
                 Assert.Equal({"Invalide Log file"}, Import(form, "i.log", data.Take(counters + 40 * 4 + 30).ToArray()))

                 ' The good file is loaded again first, so the zeroed state that follows comes
                 ' from the failed import.
                 Assert.Empty(Import(form, "b.log", data))
                 Dim changed() As Byte = data.Clone()
                 ' Offset counters + 7 lies inside the second counter word, and every size stays
                 ' correct, so only the checksum catches the change; the import reports "CRC
                 ' Error" and leaves counter 1 at 0 with a single time-log row.
                 changed(Array.IndexOf(data, CByte(62)) + 2 + 14 * 4 + 7) = 1
                 Assert.Equal({"CRC Error"}, Import(form, "e.log", changed))
                 Assert.Equal(0UI, Get_(form, "Counter_Array")(1))
                 Assert.Equal(1, Get_(form, "Time_Log_Array").GetLength(0))

                 ' A file with five counters whose checksum fails.
                 Dim few As List(Of Byte) = data.ToList()
                 ' Removing counter words 5 to 39 and setting the count byte at counters - 45
                 ' (header offset 56 - 45 = 11) to 5 keeps the sizes consistent, so the file
                 ' passes every check except the checksum.
                 few.RemoveRange(counters + 5 * 4, 35 * 4)
                 few(counters - 45) = 5
                 Assert.Equal({"CRC Error"}, Import(form, "g.log", few.ToArray()))
             End Sub)
    End Sub

    <Fact>
    Public Sub Export_csv_writes_histogram_time_log_and_event_files_with_the_separator()
        With_Device("",
                    Sub(form, device)
                        Read_All(form)
                        Dim separator As ToolStripTextBox = Get_(form, "CSV_Separator")
                        ' A right mouse-down opens the CSV menu that holds the separator box,
                        ' while the left mouse-down below exports.
                        Call_(form.Button_export_csv, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
                        Assert.True(CType(Get_(form, "CSV_Menu"), ContextMenuStrip).Visible)
                        CType(Get_(form, "CSV_Menu"), ContextMenuStrip).Close()
                        separator.Text = ","
                        Answering({Path.Combine(Folder, "csv")}, Sub() Call_(form.Button_export_csv, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)))
                        ' Sorted by name, the files are the events (DE), the histogram (DH) and
                        ' the time log (DT), as their contents below show.
                        Dim files() As String = Directory.GetFiles(Path.Combine(Folder, "csv")).OrderBy(Function(f) f).ToArray()
                        Assert.Equal(3, files.Length)
                        Assert.EndsWith("DE.csv", files(0))
                        Assert.EndsWith("DH.csv", files(1))
                        Assert.EndsWith("DT.csv", files(2))
                        ' The histogram file opens with a "sep=," line that names the separator,
                        ' and its rows use that separator too.
                        Assert.Equal("sep=,", File.ReadLines(files(1)).First())
                        Assert.Contains("Motor starts,15234x,", File.ReadAllLines(files(1)))
                        ' Each file holds two lines beyond its data rows: 79 rows for the time log
                        ' and 8 for the events.
                        Assert.Equal(2 + 79, File.ReadAllLines(files(2)).Length)
                        Assert.Equal(2 + 8, File.ReadAllLines(files(0)).Length)
                    End Sub)
    End Sub
End Class
