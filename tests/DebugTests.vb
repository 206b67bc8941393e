Imports System.IO
Imports RalreRix

Public Class DebugTests
    <Fact>
    Public Sub Debug_buttons_send_their_commands_with_clamped_values_and_the_terminal_shows_them()
        ' The debug window is reached only at developer level.
        With_Device("DEVELOPER_PASSWORD",
                    Sub(form, device)
                        form.Button_Debug.PerformClick()
                        Dim debug As RalreRix.Debug = RalreRix.My.MyProject.Forms.Debug
                        Assert.True(debug.Visible)
                        ' Each value box is clamped when its button is clicked: 0 becomes 1, 1500
                        ' becomes 1000, 70000 becomes 65535 and -3 becomes 1, and the clamped
                        ' value is the one that is sent.
                        debug.TextBox_create_Events.Text = "0"
                        debug.Button_create_Event.PerformClick()
                        Assert.Equal("1", debug.TextBox_create_Events.Text)
                        debug.TextBox_create_Time_Changed.Text = "1500"
                        debug.Button_create_Changed.PerformClick()
                        Assert.Equal("1000", debug.TextBox_create_Time_Changed.Text)
                        debug.TextBox_create_Time_Unchanged.Text = "70000"
                        debug.Button_create_Unchanged.PerformClick()
                        Assert.Equal("65535", debug.TextBox_create_Time_Unchanged.Text)
                        debug.TextBox_save_Time.Text = "-3"
                        debug.Button_change_Save_Time.PerformClick()
                        Assert.Equal("1", debug.TextBox_save_Time.Text)
                        debug.Button_fill_Counter.PerformClick()
                        debug.Button_Event_Overflow.PerformClick()
                        debug.Button_save_Now.PerformClick()
                        ' Each command is echoed to the terminal as one "<- " line that carries
                        ' the clamped value; FFFF FFF0 here equals the 4294967280 found in the
                        ' data file below.
                        Assert.Equal({"<- Create 1 Events", "<- Create 1000 changing Time Log entries", "<- Create 65535 unchanged Time Log entries",
                                      "<- set auto save time to 1", "<- set Counter Values / Histogramm to FFFF FFF0",
                                      "<- Set Event Time to 67108862", "<- write data to flash", ""}, debug.TextBox_Debug.Lines)
                        ' The device process writes the commands into its own data file, so that
                        ' file shows what actually reached the device.
                        Dim data() As String = File.ReadAllLines(device.Data)
                        Assert.Contains("C 1 4294967280", data)
                        Assert.Contains("H 14 67108862", data)
                        Assert.Contains("S 0 1", data)
                        ' After these commands the data file holds 256 lines that begin with "T ".
                        Assert.Equal(256, data.Count(Function(line) line.StartsWith("T ")))
                        form.Button_read_Event_Log.PerformClick()
                        ' The eight events of the stock data file plus the one created give 9
                        ' rows, and the read also prints "--- Event Log ---" to the terminal.
                        Assert.Equal(9, form.DataGrid_Event_Log.Rows.Count)
                        Assert.Contains("--- Event Log ---", debug.TextBox_Debug.Text)
                        ' Messages are pumped for 1.2 seconds so that the debug window's frame
                        ' counter has run long enough to show a non-zero FPS.
                        Dim fps As Date = Date.Now.AddSeconds(1.2)
                        Do While Date.Now < fps
                            Application.DoEvents()
                        Loop
                        Assert.Matches("FPS: [1-9]", debug.Label_Load_Time.Text)
                        debug.Close()
                    End Sub)
    End Sub
End Class
