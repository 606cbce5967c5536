' The module's helper calls, after the window has loaded (so InitArrays has run).
Public Class HelperTests
    <Fact>
    Public Sub LrcIsTwosComplementOfByteSum()
        MainForm()
        Dim frame() As Integer = {1, 3, 0, 0, 0, 1}
        frame.CopyTo(OutBuf, 0)
        frame.CopyTo(InBuf, 0)
        Assert.Equal(251S, CalcTxLRC(6))
        Assert.Equal(251S, CalcRxLRC(6))
        Array.Clear(OutBuf, 0, 6)
        Array.Clear(InBuf, 0, 6)
        Assert.Equal(0S, CalcTxLRC(6))
        Assert.Equal(0S, CalcRxLRC(6))
    End Sub

    <Fact>
    Public Sub RegCrc16OfStringMatchesCrc16OfOutBuf()
        MainForm()
        Call New Integer() {1, 3, 0, 0, 0, 1}.CopyTo(OutBuf, 0)
        CRC16(0, 6, 1)
        Dim expected() As Integer = {CRCHi, CRCLo}
        Reg_CRC16(&HFF, &HFF, Chr(1) & Chr(3) & Chr(0) & Chr(0) & Chr(0) & Chr(1), 6)
        Assert.Equal(expected, New Integer() {CRCHi, CRCLo})
    End Sub

    <Fact>
    Public Sub CheckTimeTimesOutOnceIntervalHasPassed()
        Dim now As Single = DateAndTime.Timer
        Assert.Equal(NOERROR, CheckTime(now, 100))
        Assert.Equal(TIMEOUT, CheckTime(now - 10, 5))
        ' A start later than now was before midnight: some 86390 seconds ago.
        Assert.Equal(TIMEOUT, CheckTime(now + 10, 5))
    End Sub

    ' A value below 1, a negative value, and zero, into two words and back.
    <Theory>
    <InlineData(0.501953125F, &H3F00, &H8000)>
    <InlineData(-2.5F, &HC020, 0)>
    <InlineData(0F, 0, 0)>
    Public Sub Ieee754WordsBothWays(ByVal value As Single, ByVal hi As Integer, ByVal lo As Integer)
        Dim fp As Single = value
        ConvertToIEEE754(fp)
        Assert.Equal(New Integer() {hi, lo}, New Integer() {lwd32, lwd10})
        Assert.Equal(value, IntegerToIEEE754(hi, lo))
    End Sub

    <Fact>
    Public Sub SerialStringOutSendsOnPortOneOnly()
        OpenDevice()
        SerialStringOut(2, "X")
        SerialStringOut(1, "AB")
        Assert.Equal(Bytes("65 66"), ReadFrame(2))
    End Sub
End Class
