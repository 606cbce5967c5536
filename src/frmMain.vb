''' <summary>
''' Drives a Modbus master by hand. Send reads the station, start, count and comma-separated values
''' from the text boxes, remembers the start in gReadReg and calls the request routine chosen in
''' cboFunction. tmrRx collects the reply by appending incoming bytes to InBuf at RxCount. Once the
''' last two bytes match the CRC of the rest, it stores the readings and shows them comma-separated
''' in txtValues. Send must reset RxCount before each request, since the timer only ever appends.
''' </summary>
Public Class frmMain
    ' Bytes of the reply received so far, stored in InBuf from index 0.
    Private RxCount As Short

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitArrays()
        cboParity.SelectedIndex = 0
        cboFunction.SelectedIndex = 0
    End Sub

    Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
        ' Data bits are fixed at 8 and stop bits at 1; the port, baud and parity come from the
        ' window.
        OpenComPort1(txtPort.Text, txtBaud.Text, 8, cboParity.Text, 1)
    End Sub

    Private Sub cmdSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSend.Click
        Dim v() As String = Split(txtValues.Text, ",")
        Dim i As Short

        PollAddress = txtAddress.Text
        PollStart = txtStart.Text
        PollNum = txtNum.Text
        If Comm1.IsOpen Then ClearComPort()
        ' Restarts the reply at InBuf(0), where the timer's CRC check begins.
        RxCount = 0
        gReadReg = PollStart
        Select Case cboFunction.SelectedIndex
            Case 0
                ReadCoils_Modbus(0, PollAddress, PollStart, PollNum)
            Case 1
                ReadInputStatus_Modbus(0, PollAddress, PollStart, PollNum)
            Case 2
                ReadHoldRegs_Modbus(0, PollAddress, PollStart, PollNum)
            Case 3
                ReadInputRegs_Modbus(0, PollAddress, PollStart, PollNum)
            Case 4
                WriteCoil_Modbus(0, PollAddress, PollStart, v(0))
            Case 5
                WriteHoldReg_Modbus(0, PollAddress, PollStart, v(0))
            Case 6
                For i = 0 To UBound(v)
                    ' For "1,2,300", three registers from PollStart are filled and 3 is sent as
                    ' the count.
                    HoldRegs(PollStart + i) = v(i)
                Next
                WriteHoldRegs_Modbus(0, PollAddress, PollStart, UBound(v) + 1)
            Case 7
                ConvertToIEEE754(v(0))
                Write2HoldRegs_Modbus(0, PollAddress, PollStart, lwd32, lwd10)
            Case 8
                ReadHoldRegs_Modbus(0, PollAddress, PollStart, 2)
        End Select
    End Sub

    ' Mono never raises Comm1.DataReceived, so the reply is read here, on the window's thread.
    Private Sub tmrRx_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRx.Tick
        Dim i As Short
        Dim s As String = ""

        If Not Comm1.IsOpen OrElse Comm1.BytesToRead = 0 Then Exit Sub
        Do While Comm1.BytesToRead > 0 And RxCount <= MAXBUF
            InBuf(RxCount) = Comm1.ReadByte()
            ' Str gives non-negative numbers a leading space, so the bytes end up separated by two
            ' spaces.
            txtRx.Text = txtRx.Text & " " & Str(InBuf(RxCount))
            RxCount = RxCount + 1
        Loop
        ' The reply is whole once it ends in its own CRC, CRCHi first.
        If RxCount < 3 OrElse CRC16(0, RxCount - 2, 0) <> InBuf(RxCount - 2) * 256 + InBuf(RxCount - 1) Then Exit Sub
        StoreReadings_Modbus()
        Select Case RxModFunc
            Case 1, 2
                ' One status byte holds eight coils, so 10 coils give (10 + 7) \ 8 = 2 bytes.
                For i = 1 To (RxNoOfRegs + 7) \ 8
                    s = s & "," & CoilStatus(i)
                Next
            Case 3, 4
                For i = gReadReg To gReadReg + RxNoOfRegs - 1
                    s = s & "," & HoldRegs(i)
                Next
            Case Else
                Exit Sub
        End Select
        ' Replaces the list built above with one float, so words 16416 and 0 show as 2.5.
        If cboFunction.SelectedIndex = 8 Then s = "," & IntegerToIEEE754(HoldRegs(gReadReg), HoldRegs(gReadReg + 1))
        txtValues.Text = Mid(s, 2)
    End Sub
End Class
