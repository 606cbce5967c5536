''' <summary>
''' Checks that after the window loads, a one-register read is built in OutBuf with CRC 132 10, and
''' that an opened port delivers those bytes.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub LoadedWindowPutsCrcOnReadRequest()
        MainForm()
        ReadHoldRegs_Modbus(0, 1, 1, 1)
        Assert.Equal(New Integer() {1, 3, 0, 0, 0, 1, 132, 10}, OutBuf.Take(8).ToArray())
    End Sub

    <Fact>
    Public Sub OpenSendsFrameToOtherEnd()
        OpenDevice()
        Assert.True(MainForm().Comm1.IsOpen)
        ReadHoldRegs_Modbus(0, 1, 1, 1)
        Assert.Equal(New Byte() {1, 3, 0, 0, 0, 1, 132, 10}, ReadFrame(8))
    End Sub
End Class
