' The tests share the program's one main window and the device end of the
' pseudo-terminal pair that tests/run.sh makes, so they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True, MaxParallelThreads:=1)>

Module Harness
    Private device As SerialPort

    ' The program's default instance of frmMain, shown once so that its Load has run.
    Function MainForm() As frmMain
        Dim f As frmMain = WindowsApplication1.My.MyProject.Forms.frmMain
        If Not f.Visible Then
            f.Show()
            Application.DoEvents()
        End If
        Return f
    End Function

    ' Opens Comm1 on one end of the pair with the window's Open button, and the
    ' other end for the test to play the device; leaves nothing waiting on either.
    Function OpenDevice() As SerialPort
        Dim f As frmMain = MainForm()
        If Not f.Comm1.IsOpen Then
            f.txtPort.Text = Environment.GetEnvironmentVariable("PTY_A")
            f.txtBaud.Text = "9600"
            f.cboParity.Text = "None"
            f.cmdOpen.PerformClick()
        End If
        If device Is Nothing Then
            device = New SerialPort(Environment.GetEnvironmentVariable("PTY_B"), 9600)
            device.ReadTimeout = 3000
            device.Open()
        End If
        Thread.Sleep(100)
        Application.DoEvents()
        device.DiscardInBuffer()
        Return device
    End Function

    ' The bytes written in decimal, separated by spaces, as txtTx shows them.
    Function Bytes(ByVal s As String) As Byte()
        Return s.Split(" "c).Select(Function(x) CByte(x)).ToArray()
    End Function

    ' Reads exactly n bytes from the device end.
    Function ReadFrame(ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim got As Integer = 0
        Do While got < n
            got += device.Read(b, got, n - got)
        Loop
        Return b
    End Function

    ' Lets the window's timer run until done() holds or three seconds pass.
    Sub PumpUntil(ByVal done As Func(Of Boolean))
        Dim limit As Date = Now.AddSeconds(3)
        Do Until done() OrElse Now > limit
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub
End Module
