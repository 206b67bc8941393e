''' <summary>
''' Each button sends one debug command to a device over the serial port and logs it in
''' TextBox_Debug. Every handler calls Erweiterte_Diagnose_Form.open_Com, then Lies_Diagnose with
''' first argument &amp;H62 and a last argument from &amp;H1F to &amp;H25 that selects the action,
''' then closes MSComm1. When open_Com returns 0, a message names Com_Port and nothing is sent.
''' Handlers that take a count read it from their text box, clamp it, write the clamped value back
''' into the box and pass it as the sixth argument.
''' </summary>
Public Class Debug

    Private Sub Button_Event_Overflow_Click(sender As Object, e As EventArgs) Handles Button_Event_Overflow.Click
        ' Returning here skips Lies_Diagnose and Close, so the port is only closed after a
        ' successful open.
        If Erweiterte_Diagnose_Form.open_Com() = 0 Then
            MsgBox(Erweiterte_Diagnose_Form.Com_Port + " not available", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Erweiterte_Diagnose_Form.Lies_Diagnose(&H62, 0, 0, 0, 0, 0, &H1F)
        ' The port is closed after every command, and each handler opens it again before sending.
        Erweiterte_Diagnose_Form.MSComm1.Close()
        TextBox_Debug.Text += "<- Set Event Time to 67108862" + vbNewLine
    End Sub

    Private Sub Button_Clear_Text_Click(sender As Object, e As EventArgs) Handles Button_Clear_Text.Click
        ' This clears only the local log, and nothing is sent to the device.
        TextBox_Debug.Text = ""
    End Sub

    Private Sub Button_Create_Event_Click(sender As Object, e As EventArgs) Handles Button_create_Event.Click
        If Erweiterte_Diagnose_Form.open_Com() = 0 Then
            MsgBox(Erweiterte_Diagnose_Form.Com_Port + " not available", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' Val reads leading digits, so "25x" gives 25 and "abc" gives 0. A fractional value is
        ' rounded on conversion to Integer, so "12.7" gives 13. A value beyond the Integer range is
        ' held at its end, so the checks below clamp it.
        Dim anzahl As Integer = Math.Max(Math.Min(Val(TextBox_create_Events.Text), Integer.MaxValue), Integer.MinValue)

        ' The count is kept between 1 and 1000: "0" or "-5" becomes 1 and "2500" becomes 1000.
        ' Writing it back shows the user the value that was actually sent.
        If anzahl <= 0 Then
            TextBox_create_Events.Text = 1
            anzahl = 1
        End If
        If anzahl > 1000 Then
            TextBox_create_Events.Text = 1000
            anzahl = 1000
        End If
        ' The count travels in the sixth argument, and the other data arguments stay zero.
        Erweiterte_Diagnose_Form.Lies_Diagnose(&H62, 0, 0, 0, 0, anzahl, &H20)
        Erweiterte_Diagnose_Form.MSComm1.Close()
        TextBox_Debug.Text += "<- Create " & anzahl & " Events" + vbNewLine
    End Sub

    Private Sub Button_create_Changed_Click(sender As Object, e As EventArgs) Handles Button_create_Changed.Click
        If Erweiterte_Diagnose_Form.open_Com() = 0 Then
            MsgBox(Erweiterte_Diagnose_Form.Com_Port + " not available", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' This is parsed the same way as in Button_Create_Event_Click, and the same 1 to 1000
        ' limits follow.
        Dim anzahl As Integer = Math.Max(Math.Min(Val(TextBox_create_Time_Changed.Text), Integer.MaxValue), Integer.MinValue)

        If anzahl <= 0 Then
            TextBox_create_Time_Changed.Text = 1
            anzahl = 1
        End If
        If anzahl > 1000 Then
            TextBox_create_Time_Changed.Text = 1000
            anzahl = 1000
        End If

        Erweiterte_Diagnose_Form.Lies_Diagnose(&H62, 0, 0, 0, 0, anzahl, &H21)
        Erweiterte_Diagnose_Form.MSComm1.Close()
        TextBox_Debug.Text += "<- Create " & anzahl & " changing Time Log entries" + vbNewLine
    End Sub

    Private Sub Button_create_Unchanged_Click(sender As Object, e As EventArgs) Handles Button_create_Unchanged.Click
        If Erweiterte_Diagnose_Form.open_Com() = 0 Then
            MsgBox(Erweiterte_Diagnose_Form.Com_Port + " not available", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim anzahl As Integer = Math.Max(Math.Min(Val(TextBox_create_Time_Unchanged.Text), Integer.MaxValue), Integer.MinValue)

        If anzahl <= 0 Then
            TextBox_create_Time_Unchanged.Text = 1
            anzahl = 1
        End If
        ' The upper limit here is 65535, the largest unsigned 16-bit value, so "70000" is sent as
        ' 65535.
        If anzahl > 65535 Then
            TextBox_create_Time_Unchanged.Text = 65535
            anzahl = 65535
        End If
        Erweiterte_Diagnose_Form.Lies_Diagnose(&H62, 0, 0, 0, 0, anzahl, &H22)
        Erweiterte_Diagnose_Form.MSComm1.Close()
        TextBox_Debug.Text += "<- Create " & anzahl & " unchanged Time Log entries" + vbNewLine
    End Sub

    Private Sub Button_fill_Counter_Click(sender As Object, e As EventArgs) Handles Button_fill_Counter.Click
        If Erweiterte_Diagnose_Form.open_Com() = 0 Then
            MsgBox(Erweiterte_Diagnose_Form.Com_Port + " not available", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' This command takes no count, so every data argument is zero and only &H23 selects it.
        Erweiterte_Diagnose_Form.Lies_Diagnose(&H62, 0, 0, 0, 0, 0, &H23)
        Erweiterte_Diagnose_Form.MSComm1.Close()
        TextBox_Debug.Text += "<- set Counter Values / Histogramm to FFFF FFF0" + vbNewLine
    End Sub

    Private Sub Button_change_Save_Time_Click(sender As Object, e As EventArgs) Handles Button_change_Save_Time.Click
        If Erweiterte_Diagnose_Form.open_Com() = 0 Then
            MsgBox(Erweiterte_Diagnose_Form.Com_Port + " not available", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim anzahl As Integer = Math.Max(Math.Min(Val(TextBox_save_Time.Text), Integer.MaxValue), Integer.MinValue)

        If anzahl <= 0 Then
            TextBox_save_Time.Text = 1
            anzahl = 1
        End If
        ' This has the same 1 to 65535 range as the unchanged Time Log count, so "0" is sent as 1.
        If anzahl > 65535 Then
            TextBox_save_Time.Text = 65535
            anzahl = 65535
        End If
        Erweiterte_Diagnose_Form.Lies_Diagnose(&H62, 0, 0, 0, 0, anzahl, &H24)
        Erweiterte_Diagnose_Form.MSComm1.Close()
        TextBox_Debug.Text += "<- set auto save time to " & anzahl & vbNewLine
    End Sub

    Private Sub Button_save_Now_Click(sender As Object, e As EventArgs) Handles Button_save_Now.Click
        If Erweiterte_Diagnose_Form.open_Com() = 0 Then
            MsgBox(Erweiterte_Diagnose_Form.Com_Port + " not available", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' Only the last argument, &H25, tells this command apart from the event overflow command.
        Erweiterte_Diagnose_Form.Lies_Diagnose(&H62, 0, 0, 0, 0, 0, &H25)
        Erweiterte_Diagnose_Form.MSComm1.Close()
        TextBox_Debug.Text += "<- write data to flash" + vbNewLine
    End Sub
End Class
