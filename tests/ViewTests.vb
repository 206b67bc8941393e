Imports System.Drawing
Imports RalreRix

Public Class ViewTests
    ''' <summary>
    ''' Draws the box through its own paint code into a bitmap of the same size, so its pixels can
    ''' be checked.
    ''' </summary>
    Private Shared Function Render(box As PictureBox) As Bitmap
        Dim image As New Bitmap(box.Width, box.Height)
        box.DrawToBitmap(image, New Rectangle(0, 0, box.Width, box.Height))
        Return image
    End Function

    ''' <summary>
    ''' Visits every pixel with GetPixel and counts those the predicate accepts, so the cost grows
    ''' with width times height.
    ''' </summary>
    Private Shared Function Count(image As Bitmap, test As Func(Of Color, Boolean)) As Integer
        Dim n As Integer = 0
        For x As Integer = 0 To image.Width - 1
            For y As Integer = 0 To image.Height - 1
                If test(image.GetPixel(x, y)) Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub Time_log_view_zooms_shows_values_under_the_mouse_switches_channels_and_jumps_to_events()
        With_Device("",
                    Sub(form, device)
                        Read_All(form)
                        Dim box As PictureBox = form.Time_Log_PictureBox
                        ' Zoom choice 7 must give a zoom factor of 2.
                        form.ComboBox_Zoom.SelectedIndex = 7
                        Assert.Equal(2.0F, Get_(form, "Time_Log_Zoom"))
                        ' Twenty message pumps, 10 ms apart, let activation and painting settle
                        ' before the cursor is placed.
                        form.Activate()
                        For i As Integer = 1 To 20
                            Application.DoEvents()
                            Threading.Thread.Sleep(10)
                        Next
                        ' The newest sample stands in the middle of the plot; the mouse goes 40 px left of it.
                        Dim x As Integer = 50 + box.Width - 65 - CInt((box.Width - 65) / 2) - 40
                        Cursor.Position = box.PointToScreen(New Point(x, 100))
                        ' One wheel notch (delta 120) at the cursor raises the zoom choice from 7
                        ' to 8.
                        Call_(form, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, x, 100, 120))
                        Assert.Equal(8, form.ComboBox_Zoom.SelectedIndex)
                        ' The point 125 px right of and 20 px below the cursor must be light grey,
                        ' with every channel from 229 to 249. That is where the value box under
                        ' the mouse is drawn.
                        Dim info As Color = Render(box).GetPixel(x + 125, 120)
                        Assert.True({info.R, info.G, info.B}.All(Function(c) c > 228 AndAlso c < 250), info.ToString())
                        ' Moving the cursor off the box keeps that value box out of the magenta
                        ' counts.
                        Cursor.Position = New Point(0, 0)
                        Dim magenta As Func(Of Color, Boolean) = Function(c) c.R > 200 AndAlso c.G < 100 AndAlso c.B > 200
                        Dim before As Integer = Count(Render(box), magenta)
                        ' Unchecking view item 4 must remove most magenta pixels, leaving fewer
                        ' than a quarter of the earlier count.
                        form.CheckedListBox_View.SetItemChecked(4, False)
                        Assert.True(Count(Render(box), magenta) < before / 4, "magenta " & before)
                        ' The time log scrolls so that the event jumped to, 25 samples of 2 s back, stands in the middle.
                        form.Width = 900
                        form.DataGrid_Event_Log.CurrentCell = form.DataGrid_Event_Log.Rows(0).Cells(0)
                        ' OnCellClick is protected, so Call_ invokes it directly on the first
                        ' row's cell, which has just been made current.
                        Call_(form.DataGrid_Event_Log, "OnCellClick", New DataGridViewCellEventArgs(0, 0))
                        Dim image As Bitmap = Render(box)
                        Assert.Equal(89950L, Get_(form, "Time_Log_Jump_Time"))
                        ' Marker pixels are the blue ones (red below 60, green 91 to 149, blue
                        ' above 170) on the row 38 px above the box's bottom edge.
                        Dim marker() As Integer = Enumerable.Range(0, image.Width).Where(
                            Function(px)
                                Dim c As Color = image.GetPixel(px, box.Height - 38)
                                Return c.R < 60 AndAlso c.G > 90 AndAlso c.G < 150 AndAlso c.B > 170
                            End Function).ToArray()
                        ' Their mean x must lie within 2 px of the plot centre, 50 + (width - 65)
                        ' / 2, which is the same centre used for the mouse position.
                        Assert.InRange(marker.Average(), 50 + (box.Width - 65) / 2 - 2, 50 + (box.Width - 65) / 2 + 2)
                        ' The jump raises the zoom by one more step to 9 and clears the jump flag.
                        Assert.Equal(9, form.ComboBox_Zoom.SelectedIndex)
                        Assert.Equal(0, Get_(form, "Time_Log_Jump_Flag"))
                    End Sub)
    End Sub

    ''' <summary>
    ''' Under Mono the printer dialog hands the document to the chosen printer, the PDF queue, and the
    ''' preview prints it there when it opens.
    ''' </summary>
    <Fact>
    Public Sub Print_shows_the_printer_dialog_and_prints_the_page_with_text_and_pictures()
        ' Files already in the PDF folder are listed first, so only the file this print adds is
        ' read.
        Dim folder As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        IO.Directory.CreateDirectory(folder)
        Dim before() As String = IO.Directory.GetFiles(folder)
        With_Device("",
                    Sub(form, device)
                        Read_All(form)
                        Answering({"OK"}, AddressOf form.Button_Print.PerformClick)
                    End Sub)
        ' Polls every 200 ms, for at most 30 s, until a new file appears.
        Dim until As Date = Date.Now.AddSeconds(30)
        Do While IO.Directory.GetFiles(folder).Except(before).Count() = 0 AndAlso Date.Now < until
            Threading.Thread.Sleep(200)
        Loop
        Threading.Thread.Sleep(500)
        ' Single fails unless exactly one new file exists. ASCII decoding is enough to search for
        ' the /Font and /Image keys that show text and pictures were printed.
        Dim page As String = System.Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(IO.Directory.GetFiles(folder).Except(before).Single()))
        Assert.Contains("/Font", page)
        Assert.Contains("/Image", page)
    End Sub

    <Fact>
    Public Sub Resize_lets_histogram_counters_and_logs_follow_the_window()
        OnUI(Sub()
                 Dim form As Erweiterte_Diagnose_Form = New_Form("COM1")
                 ' At 1200 by 1000 the histogram group is 40 px narrower than the window, and the
                 ' counter box, time log and event grid move and grow to the listed values.
                 form.Size = New Size(1200, 1000)
                 Assert.Equal(1160, form.GroupBox_Histogramm.Width)
                 Assert.Equal(909, form.Counter_PictureBox.Left)
                 Assert.Equal(1151, form.Time_Log_PictureBox.Width)
                 Assert.Equal(1125, form.DataGrid_Event_Log.Width)
                 Assert.Equal(249, form.DataGrid_Event_Log.Height)
             End Sub)
    End Sub
End Class
