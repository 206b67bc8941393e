Imports RalreRix

Public Class DeviceTests
    <Fact>
    Public Sub Public_protocol_calls_reach_the_device()
        ' The Actuator is disposed only after OnUI returns, so its port is served for the whole UI
        ' action.
        Using device As New Actuator()
            OnUI(Sub()
                     Dim form As Erweiterte_Diagnose_Form = New_Form(device.Port)
                     ' The protocol calls return 1 on success; when the device gives no answer
                     ' they return 0, as RuleTests checks.
                     Assert.Equal(1, form.open_Com())
                     Dim value As Long
                     Assert.Equal(1, form.Liesparameter(value, 0))
                     Assert.Equal(515, value)
                     Assert.Equal(1, form.LiesRAMparameter(value, 0))
                     Assert.Equal(1000, value)
                     Dim b0, b1, b2, b3 As Byte
                     Assert.Equal(1, form.Lies_Diagnose(&H60, b0, b1, b2, b3, 25, 0))
                     ' The four diagnostic bytes arrive most significant first, and 15234 is the
                     ' same value that counter 25 holds after a histogram read.
                     Assert.Equal(15234, b0 * 16777216 + b1 * 65536 + b2 * 256 + b3)
                     form.MSComm1.Close()
                 End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Read_entire_log_fills_counters_time_log_and_event_grid()
        Using device As New Actuator()
            OnUI(Sub()
                     Dim form As Erweiterte_Diagnose_Form = New_Form(device.Port)
                     ' A single left click reads the counters, the time log and the events
                     ' together.
                     Read_All(form)
                     Dim counters As UInteger() = Get_(form, "Counter_Array")
                     Assert.Equal(3000UI, counters(1))
                     Assert.Equal(812UI, counters(31))
                     ' The stock data file yields 79 time-log rows and 8 events.
                     Assert.Equal(79, Get_(form, "Time_Log_Array").GetLength(0))
                     Assert.Equal(8, form.DataGrid_Event_Log.Rows.Count)
                 End Sub)
        End Using
    End Sub
End Class
