Imports System.Configuration
Imports System.IO
Imports System.Reflection
Imports RalreRix

''' <summary>
''' Close writes the user settings, and Reload then acts as the next program start reading them
''' back.
''' </summary>
Public Class CloseTests
    <Fact>
    Public Sub Closing_saves_separator_and_view_flags_that_the_next_start_loads()
        ' As on a new machine: no settings file yet. Mono's settings provider keeps its folder in userLocalPath.
        OnUI(Sub()
                 ' The provider type is internal, so reflection finds it and its static
                 ' userLocalPath field to locate the user.config file to delete.
                 Dim provider As Type = GetType(SettingsProvider).Assembly.GetType("System.Configuration.CustomizableFileSettingsProvider")
                 File.Delete(Path.Combine(provider.GetField("userLocalPath", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), "user.config"))
                 RalreRix.My.MySettings.Default.Reload()
             End Sub)
        With_Device("",
                    Sub(form, device)
                        ' Both "|" and an unchecked entry 2 differ from the defaults, so finding
                        ' them after the reload proves that they were saved.
                        CType(Get_(form, "CSV_Separator"), ToolStripTextBox).Text = "|"
                        form.CheckedListBox_View.SetItemChecked(2, False)
                        form.Close()
                        Assert.True(form.IsDisposed, "disposed")
                        ' The next start reads the settings from their file.
                        RalreRix.My.MySettings.Default.Reload()
                        form = New_Form("COM1")
                        Assert.Equal("|", CType(Get_(form, "CSV_Separator"), ToolStripTextBox).Text)
                        Assert.False(form.CheckedListBox_View.GetItemChecked(2))
                        ' Entry 3 was left alone and must still be checked, which shows that each
                        ' flag is saved on its own rather than all being cleared.
                        Assert.True(form.CheckedListBox_View.GetItemChecked(3), "item 3")
                        ' Reset puts the settings back to their defaults for the tests that
                        ' follow.
                        RalreRix.My.MySettings.Default.Reset()
                    End Sub)
    End Sub
End Class
