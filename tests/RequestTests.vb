' Send with each item of cboFunction, the test playing the device on the other end.
Public Class RequestTests
    ' The frame that reaches the device, and for a read, the reply as it shows in txtValues.
    <Theory>
    <InlineData(0, "1", "10", "", "1 1 0 0 0 10 188 13", "1 1 2 5 1 123 108", "5,1")>
    <InlineData(1, "1", "1", "", "1 2 0 0 0 1 185 202", "1 2 1 1 96 72", "1")>
    <InlineData(2, "400", "1", "", "1 3 39 105 0 1 94 162", "1 3 2 1 44 184 9", "300")>
    <InlineData(3, "2", "2", "", "1 4 0 1 0 2 32 11", "1 4 4 0 7 255 255 75 245", "7,65535")>
    <InlineData(4, "3", "1", "1", "1 5 0 2 255 0 45 250", Nothing, Nothing)>
    <InlineData(5, "1", "1", "-1", "1 6 0 0 255 255 136 122", Nothing, Nothing)>
    <InlineData(6, "5", "1", "1,2,300", "1 16 0 4 0 3 6 0 1 0 2 1 44 59 24", Nothing, Nothing)>
    <InlineData(7, "1", "1", "2.5", "1 16 0 0 0 2 4 64 32 0 0 231 165", Nothing, Nothing)>
    <InlineData(8, "1", "1", "", "1 3 0 0 0 2 196 11", "1 3 4 64 32 0 0 238 57", "2.5")>
    Public Sub SendRunsEachFunction(ByVal fn As Integer, ByVal start As String, ByVal num As String, ByVal values As String, ByVal sent As String, ByVal reply As String, ByVal shown As String)
        Dim device = OpenDevice()
        Dim f = MainForm()
        f.txtAddress.Text = "1"
        f.cboFunction.SelectedIndex = fn
        f.txtStart.Text = start
        f.txtNum.Text = num
        f.txtValues.Text = values
        f.cmdSend.PerformClick()
        Dim frame() As Byte = Bytes(sent)
        Assert.Equal(frame, ReadFrame(frame.Length))
        If reply IsNot Nothing Then
            frame = Bytes(reply)
            device.Write(frame, 0, frame.Length)
            PumpUntil(Function() f.txtValues.Text = shown)
            Assert.Equal(shown, f.txtValues.Text)
        End If
    End Sub

    ' Bytes above 127 go out as they are where the ANSI code page is not 1252.
    <Fact>
    Public Sub SendKeepsHighBytesUnderAnotherCodePage()
        OpenDevice()
        Dim f = MainForm()
        Dim before = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ru-RU")
        Try
            f.cboFunction.SelectedIndex = 0
            f.txtStart.Text = "1"
            f.txtNum.Text = "10"
            f.cmdSend.PerformClick()
        Finally
            Thread.CurrentThread.CurrentCulture = before
        End Try
        Assert.Equal(Bytes("1 1 0 0 0 10 188 13"), ReadFrame(8))
    End Sub

    ' A reply from another station, an exception reply and one with a wrong byte count
    ' are received whole but leave the stored register as it was.
    <Theory>
    <InlineData("2 3 2 0 9 60 66")>
    <InlineData("1 131 2 192 241")>
    <InlineData("1 3 4 0 9 0 9 234 55")>
    Public Sub MismatchedReplyLeavesStoredValues(ByVal reply As String)
        Dim device = OpenDevice()
        Dim f = MainForm()
        HoldRegs(1) = 7
        f.cboFunction.SelectedIndex = 2
        f.txtStart.Text = "1"
        f.txtNum.Text = "1"
        f.cmdSend.PerformClick()
        ReadFrame(8)
        Dim frame() As Byte = Bytes(reply)
        device.Write(frame, 0, frame.Length)
        PumpUntil(Function() f.txtRx.Text.Replace("  ", " ") = " " & reply)
        Assert.Equal(" " & reply, f.txtRx.Text.Replace("  ", " "))
        Assert.Equal(7, HoldRegs(1))
    End Sub
End Class
