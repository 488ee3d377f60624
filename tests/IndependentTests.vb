' ModBusTCPIndependent: the cycle with the typed values against the PLC stand-in, and the typed
' values kept in My.Settings.
<Collection("Stand-ins")>
Public Class IndependentTests
    Inherits WindowTest

    <Fact>
    Public Sub TheCycleAndSendCommandWriteTheTypedValuesAndATipeLessCycleSkipsItsWrites()
        UsePlc()
        Dim window As New ModBusTCPIndependent
        window.Show()
        window.txIPAddress.Text = "127.0.0.1"
        window.txTipe.Text = "K"
        ' PlcOutput is shared by the whole run, so skip counts the lines printed before this point
        ' and only requests made afterwards are matched.
        Dim skip As Integer = PlcOutput.Count
        window.Button1.PerformClick()
        Assert.True(WaitFor(Function() PlcPrinted("10 write 0017: 4B00", skip)))
        ' A raw Modbus TCP frame, function 06 writing 1234 to register 0030, which Button4 sends
        ' as typed.
        window.TextBox1.Text = "00  09  00  00  00  06  01  06  00  30  12  34"
        window.Button4.PerformClick()
        Assert.True(WaitFor(Function() PlcPrinted("06 write 0030: 1234", skip)))

        window.txTipe.Text = ""
        ' One second of timers lets a cycle begun with "K" finish before skip is taken again.
        WaitFor(Function() False, 1)
        skip = PlcOutput.Count
        Assert.True(WaitFor(Function() PlcPrinted("04 read 0000 x64", skip)))
        ' The read proves a new cycle ran, and two more seconds leave room for any write that an
        ' empty Tipe must not produce.
        WaitFor(Function() False, 2)
        Assert.False(PlcPrinted("10 write", skip))
        Assert.False(window.IsDisposed)
    End Sub

    <Fact>
    Public Sub TypedValuesGoOutOnClosingAndComeBackOnLoading()
        Dim window As New ModBusTCPIndependent
        window.Show()
        window.txMachine.Text = "77"
        window.txBrandPacker.Text = "9ZZZ"
        window.txBatchMaker.Text = "4321"
        window.Close()

        Dim again As New ModBusTCPIndependent
        again.Show()
        Assert.Equal({"77", "9ZZZ", "4321"}, {again.txMachine.Text, again.txBrandPacker.Text, again.txBatchMaker.Text})
    End Sub
End Class
