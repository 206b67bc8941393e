Imports RalreRix

Public Class StartTests
    <Fact>
    Public Sub Start_shows_the_title_and_the_user_view_of_the_registry_language()
        OnUI(Sub()
                 Dim form As Erweiterte_Diagnose_Form = New_Form("COM1", 2)
                 Assert.Equal("QuavoLio Extended diagnostics 4.02", form.Text)
                 Assert.False(form.Button_read_Histogramm.Visible)
                 Assert.False(form.Button_Debug.Visible)
                 Assert.Equal("Read entire Log", form.Button_read_entire.Text)
                 form = New_Form("COM1", 1)
                 Assert.Equal("QuavoLio Erweiterte Diagnose 4.02", form.Text)
                 Assert.Equal("Log auslesen", form.Button_read_entire.Text)
                 ' Without the key the port and the language keep their defaults.
                 Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\CyvaTor GmbH\PSCS\3.x")
                 RalreRix.My.MyProject.Forms.Erweiterte_Diagnose_Form = Nothing
                 form = RalreRix.My.MyProject.Forms.Erweiterte_Diagnose_Form
                 form.Show()
                 Assert.Equal("COM1", form.Com_Port)
                 Assert.Equal("Log auslesen", form.Button_read_entire.Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub A_second_copy_asks_first_and_cancel_closes_it()
        ' The first copy needs the key as well.
        Set_Key("COM1", 2)
        Dim other As Process = Process.Start("mono", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RalreRix.exe"))
        Try
            ' The check counts processes with this program's file name, which under Mono is Mono's own.
            Dim mine As String = Process.GetCurrentProcess().MainModule.FileName
            Do Until Process.GetProcesses().Count(Function(p)
                                                      Try
                                                          Return p.MainModule.FileName = mine
                                                      Catch
                                                          Return False
                                                      End Try
                                                  End Function) > 1
                Threading.Thread.Sleep(100)
            Loop
            OnUI(Sub()
                     Dim form As Erweiterte_Diagnose_Form = Nothing
                     Assert.Equal({"The program is already running. Would you like to open a second instance?"},
                                  Answering({"Cancel"}, Sub() form = New_Form("COM1")))
                     Assert.False(form.Visible)
                     Answering({"OK"}, Sub() form = New_Form("COM1"))
                     Assert.True(form.Visible)
                 End Sub)
        Finally
            ' Closing while the window loads saves the settings it has not loaded yet.
            RalreRix.My.MySettings.Default.Reset()
            ' Gone before the next test's window counts the copies.
            other.Kill()
            other.WaitForExit()
        End Try
    End Sub
End Class
