Imports RalreRix

''' <summary>
''' Each test clicks the Time Log buttons on the form that With_Device provides, then checks the
''' window and the form's private fields, which Get_ reads by name.
''' </summary>
Public Class TimeLogTests
    <Fact>
    Public Sub Read_time_log_fills_limits_header_and_samples()
        With_Device("SERVICE_PASSWORD",
                    Sub(form, device)
                        form.Button_read_Time_Log.PerformClick()
                        ' A full read must set both limits, the sample rate choice, 79 array
                        ' entries and the memory label together.
                        Assert.Equal(800, Get_(form, "Time_Log_Limit_up"))
                        Assert.Equal(200, Get_(form, "Time_Log_Limit_down"))
                        Assert.Equal(1, form.ComboBox_Sample_Rate.SelectedIndex)
                        Assert.Equal(79, Get_(form, "Time_Log_Array").GetLength(0))
                        Assert.Equal("Memory usage 21%", form.Label_Time_Log_Memory.Text)
                    End Sub)
    End Sub

    <Fact>
    Public Sub Read_time_log_with_more_words_used_than_memory_says_invalid_log()
        ' With the extra "H 13 10" device line the read fails. Exactly one message appears and is
        ' answered OK, and the array is left with a single element.
        With_Device("SERVICE_PASSWORD",
                    Sub(form, device)
                        Assert.Equal({"Invalide Log file"}, Answering({"OK"}, AddressOf form.Button_read_Time_Log.PerformClick))
                        Assert.Equal(1, Get_(form, "Time_Log_Array").GetLength(0))
                    End Sub, "H 13 10")
    End Sub

    <Fact>
    Public Sub Cancelling_the_time_log_read_says_invalid_log()
        ' The extra lines run from "T 54" to "T 253", and the closing "H 11 253" ends with the
        ' same 253.
        With_Device("SERVICE_PASSWORD",
                    Sub(form, device)
                        ' A Windows Forms timer ticks on the UI thread, so its cancel click can
                        ' only land while the read is pumping messages. It clicks only once the
                        ' read group box is visible.
                        Dim cancel As New Timer With {.Interval = 10}
                        AddHandler cancel.Tick, Sub() If form.GroupBox_read_Log.Visible Then form.Button_cancel_Log.PerformClick()
                        cancel.Start()
                        Assert.Equal({"Invalide Log file"}, Answering({"OK"}, AddressOf form.Button_read_Time_Log.PerformClick))
                        ' Disposing the timer stops it, so it cannot click again after the test.
                        cancel.Dispose()
                    End Sub, Enumerable.Range(54, 200).Select(Function(i) "T " & i & " 0x40000000").Concat({"H 11 253"}).ToArray())
    End Sub

    <Fact>
    Public Sub Clear_time_log_empties_device_and_window()
        With_Device("DEVELOPER_PASSWORD",
                    Sub(form, device)
                        form.Button_read_Time_Log.PerformClick()
                        ' Cancelling the confirmation must leave all 79 entries in place.
                        Answering({"Cancel"}, AddressOf form.Button_clear_Time_Log.PerformClick)
                        Assert.Equal(79, Get_(form, "Time_Log_Array").GetLength(0))
                        Assert.Equal({"Clear Time Log?"}, Answering({"OK"}, AddressOf form.Button_clear_Time_Log.PerformClick))
                        Assert.Equal(1, Get_(form, "Time_Log_Array").GetLength(0))
                        ' A fresh read still gives one element, so the clear emptied the device
                        ' and not only the window.
                        form.Button_read_Time_Log.PerformClick()
                        Assert.Equal(1, Get_(form, "Time_Log_Array").GetLength(0))
                    End Sub)
    End Sub

    <Fact>
    Public Sub Change_settings_stores_time_base_and_threshold_then_clears_the_time_log()
        With_Device("SERVICE_PASSWORD",
                    Sub(form, device)
                        form.ComboBox_Sample_Rate.SelectedIndex = 4
                        form.ComboBox_Threshold.SelectedIndex = 6
                        Assert.Equal({"Changing the setting will clear the Time Log", "Clear Time Log?"},
                                     Answering({"OK", "OK"}, AddressOf form.Button_change_Settings.PerformClick))
                        ' The choices are changed only in the window. The read must bring back 4
                        ' and 6, which shows they were stored on the device, and the cleared log
                        ' leaves one element.
                        form.ComboBox_Sample_Rate.SelectedIndex = 0
                        form.Button_read_Time_Log.PerformClick()
                        Assert.Equal(4, form.ComboBox_Sample_Rate.SelectedIndex)
                        Assert.Equal(6, form.ComboBox_Threshold.SelectedIndex)
                        Assert.Equal(1, Get_(form, "Time_Log_Array").GetLength(0))
                    End Sub)
    End Sub
End Class
