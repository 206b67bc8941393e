Imports RalreRix

Public Class EventLogTests
    <Fact>
    Public Sub Read_event_log_fills_the_grid_newest_first_with_texts_values_and_counts()
        With_Device("SERVICE_PASSWORD",
                    Sub(form, device)
                        ' The grid lists events newest first, so row 1 holds the second newest
                        ' event.
                        form.Button_read_Event_Log.PerformClick()
                        Dim grid As DataGridView = form.DataGrid_Event_Log
                        Assert.Equal(8, grid.Rows.Count)
                        Dim row As DataGridViewRow = grid.Rows(1)
                        Assert.Equal("Error code 13", row.Cells(2).Value)
                        Assert.Equal("Position not reached", row.Cells(3).Value)
                        Assert.Equal("44%", row.Cells(4).Value)
                        ' Column 0 is the age of the event measured against the log's time stamp,
                        ' here 100 s before it, formatted as "1min 40s".
                        Assert.Equal("-" & "1min 40s", row.Cells(0).Value)
                        Dim shown As Object = grid.Rows(0).Cells(2).FormattedValue
                        ' Row 0's code cell carries the count tooltip "3/8" measured against the
                        ' eight events.
                        Assert.Equal("error count = 3/8", grid.Rows(0).Cells(2).ToolTipText)
                        ' A left click on the header of column 0 sorts the grid, which puts the
                        ' "Power on" event into row 0.
                        Call_(grid, "OnColumnHeaderMouseClick", New DataGridViewCellMouseEventArgs(0, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
                        Assert.Equal("Power on", grid.Rows(0).Cells(3).Value)
                        ' After F5 the grid still holds the same eight rows.
                        Call_(form, "OnKeyDown", New KeyEventArgs(Keys.F5))
                        Assert.Equal(8, grid.Rows.Count)
                    End Sub)
    End Sub

    <Fact>
    Public Sub Clear_event_log_empties_device_and_grid()
        With_Device("DEVELOPER_PASSWORD",
                    Sub(form, device)
                        form.Button_read_Event_Log.PerformClick()
                        ' OK on the confirmation empties the grid, and a second read still returns
                        ' zero rows, so the device's log was cleared and not only the grid.
                        Assert.Equal({"Clear Event Log?"}, Answering({"OK"}, AddressOf form.Button_clear_Event_log.PerformClick))
                        Assert.Equal(0, form.DataGrid_Event_Log.Rows.Count)
                        form.Button_read_Event_Log.PerformClick()
                        Assert.Equal(0, form.DataGrid_Event_Log.Rows.Count)
                    End Sub)
    End Sub

    <Fact>
    Public Sub Init_memory_empties_every_log_and_reads_them_again()
        With_Device("DEVELOPER_PASSWORD",
                    Sub(form, device)
                        Read_All(form)
                        ' After OK, init memory reads every log back: counter 1 drops to 0, the
                        ' time log keeps a single row and the grid is empty.
                        Assert.Equal({"Initialize entire flash?"}, Answering({"OK"}, AddressOf form.Button_init_Memory.PerformClick))
                        Assert.Equal(0UI, Get_(form, "Counter_Array")(1))
                        Assert.Equal(1, Get_(form, "Time_Log_Array").GetLength(0))
                        Assert.Equal(0, form.DataGrid_Event_Log.Rows.Count)
                    End Sub)
    End Sub

    <Fact>
    Public Sub Cancelled_confirmations_leave_device_and_window_unchanged()
        With_Device("DEVELOPER_PASSWORD",
                    Sub(form, device)
                        Read_All(form)
                        form.ComboBox_Sample_Rate.SelectedIndex = 5
                        ' Cancel at the first prompt sends nothing, so rereading the time log puts
                        ' the device's index 1 back into the box.
                        Assert.Equal({"Changing the setting will clear the Time Log"}, Answering({"Cancel"}, AddressOf form.Button_change_Settings.PerformClick))
                        form.Button_read_Time_Log.PerformClick()
                        Assert.Equal(1, form.ComboBox_Sample_Rate.SelectedIndex)
                        form.ComboBox_Sample_Rate.SelectedIndex = 5
                        ' After OK on the first prompt and Cancel on the second, the full read
                        ' below finds index 5 on the device while the time log still has its 79
                        ' rows.
                        Answering({"OK", "Cancel"}, AddressOf form.Button_change_Settings.PerformClick)
                        ' Cancelling the clear prompt and the init prompt leaves all eight events
                        ' in place.
                        Answering({"Cancel"}, AddressOf form.Button_clear_Event_log.PerformClick)
                        Answering({"Cancel"}, AddressOf form.Button_init_Memory.PerformClick)
                        Assert.Equal(8, form.DataGrid_Event_Log.Rows.Count)
                        ' This full read checks the device itself, not only the window.
                        Read_All(form)
                        Assert.Equal(5, form.ComboBox_Sample_Rate.SelectedIndex)
                        Assert.Equal(79, Get_(form, "Time_Log_Array").GetLength(0))
                        Assert.Equal(8, form.DataGrid_Event_Log.Rows.Count)
                        Assert.Equal(3000UI, Get_(form, "Counter_Array")(1))
                    End Sub)
    End Sub
End Class
