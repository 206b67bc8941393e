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
             End Sub)
    End Sub
End Class
