Imports RalreRix

Public Class HistogramTests
    <Fact>
    Public Sub Read_histogram_fills_the_counters_and_the_flash_cycles()
        With_Device("SERVICE_PASSWORD",
                    Sub(form, device)
                        ' Service level is enough to read the histogram.
                        form.Button_read_Histogramm.PerformClick()
                        Dim counters As UInteger() = Get_(form, "Counter_Array")
                        Assert.Equal(5000UI, counters(2))
                        Assert.Equal(15234UI, counters(25))
                        ' The read also writes the flash cycle count, 812, to a label on the Debug
                        ' form; the same value appears as counter 31 after a full read.
                        Assert.Equal("Flash cycles: 812", RalreRix.My.MyProject.Forms.Debug.Label_Flash.Text)
                    End Sub)
    End Sub

    <Fact>
    Public Sub Clear_histogram_clears_device_and_counters_only_on_OK()
        With_Device("DEVELOPER_PASSWORD",
                    Sub(form, device)
                        form.Button_read_Histogramm.PerformClick()
                        ' Cancel leaves counter 1 at 3000, while OK zeroes it; counter 25 still
                        ' reads 0 on a second read, which shows that the device itself was
                        ' cleared.
                        Assert.Equal({"Clear Histogramm?"}, Answering({"Cancel"}, AddressOf form.Button_clear_Histogramm.PerformClick))
                        Assert.Equal(3000UI, Get_(form, "Counter_Array")(1))
                        Answering({"OK"}, AddressOf form.Button_clear_Histogramm.PerformClick)
                        Assert.Equal(0UI, Get_(form, "Counter_Array")(1))
                        form.Button_read_Histogramm.PerformClick()
                        Assert.Equal(0UI, Get_(form, "Counter_Array")(25))
                    End Sub)
    End Sub
End Class
