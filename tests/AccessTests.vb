Imports RalreRix

''' <summary>
''' Each test builds a fresh main window through New_Form on the shared UI thread, so a log-in or
''' language choice made in one test does not carry into the next.
''' </summary>
Public Class AccessTests
    <Fact>
    Public Sub Passwords_open_the_service_and_developer_levels_and_anything_else_the_user_view()
        OnUI(Sub()
                 Dim form As Erweiterte_Diagnose_Form = New_Form("COM1")
                 ' The service password shows the histogram and settings buttons but keeps init
                 ' memory and debug hidden.
                 Log_In(form, "SERVICE_PASSWORD")
                 Assert.True(form.Button_read_Histogramm.Visible)
                 Assert.True(form.Button_change_Settings.Visible)
                 Assert.False(form.Button_init_Memory.Visible)
                 Assert.False(form.Button_Debug.Visible)
                 ' The developer password also shows init memory, clear event log and debug.
                 Log_In(form, "DEVELOPER_PASSWORD")
                 Assert.True(form.Button_init_Memory.Visible)
                 Assert.True(form.Button_clear_Event_log.Visible)
                 Assert.True(form.Button_Debug.Visible)
                 ' The password check is case sensitive: the lower-case form is refused, and the
                 ' refusal hides the buttons that both levels had opened.
                 Log_In(form, "developer_password")
                 Assert.False(form.Button_read_Histogramm.Visible)
                 Assert.False(form.Button_Debug.Visible)
                 Log_In(form, "SERVICE_PASSWORD")
                 ' Clicking the second lock icon and cancelling the password box logs out, which
                 ' hides the service buttons and that icon.
                 Call_(form.PictureBox_Schloss_1, "OnClick", EventArgs.Empty)
                 form.Button_cancel_Pas.PerformClick()
                 Assert.False(form.Button_read_Histogramm.Visible)
                 Assert.False(form.PictureBox_Schloss_1.Visible)
             End Sub)
    End Sub

    <Fact>
    Public Sub Settings_menu_chooses_port_and_language_and_F5_reloads_the_registry()
        OnUI(Sub()
                 Dim form As Erweiterte_Diagnose_Form = New_Form("COM1")
                 ' A right mouse-down on "Read entire Log" opens the settings menu instead of
                 ' reading.
                 Call_(form.Button_read_entire, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
                 Dim menu As ContextMenuStrip = Get_(form, "Settings_Menu")
                 Assert.True(menu.Visible)
                 Dim port As ToolStripMenuItem = Get_(form, "Settings_Item2")
                 ' The port items run in order from COM1, so index 4 picks COM5.
                 port.DropDownItems(4).PerformClick()
                 Assert.Equal("COM5", form.Com_Port)
                 Dim language As ToolStripMenuItem = Get_(form, "Settings_Item3")
                 ' The language switch keeps each View entry's check state.
                 Dim view As CheckedListBox = form.CheckedListBox_View
                 Dim checks As Func(Of Boolean()) = Function() Enumerable.Range(0, 6).Select(AddressOf view.GetItemChecked).ToArray()
                 For i As Integer = 0 To 5
                     ' Every entry is checked except entry 1, which gives a pattern that a
                     ' language switch would visibly disturb.
                     view.SetItemChecked(i, i <> 1)
                 Next
                 ' Item 0 switches the texts to German and item 1 switches them to English.
                 language.DropDownItems(0).PerformClick()
                 Assert.Equal("QuavoLio Erweiterte Diagnose 4.02", form.Text)
                 Assert.Equal("Zeit seit dem Einschalten", form.DataGrid_Event_Log.Columns(1).HeaderText)
                 Assert.Equal({True, False, True, True, True, True}, checks())
                 language.DropDownItems(1).PerformClick()
                 Assert.Equal("Time since power on", form.DataGrid_Event_Log.Columns(1).HeaderText)
                 Assert.Equal({True, False, True, True, True, True}, checks())
                 ' F5 rereads the registry key, so the new port COM7 and language 1 take effect,
                 ' and language 1 gives the German button text.
                 Set_Key("COM7", 1)
                 Call_(form, "OnKeyDown", New KeyEventArgs(Keys.F5))
                 Assert.Equal("COM7", form.Com_Port)
                 Assert.Equal("Histogramm löschen", form.Button_clear_Histogramm.Text)
                 ' The menu is closed so that it does not stay open on the shared UI thread.
                 menu.Close()
             End Sub)
    End Sub
End Class
