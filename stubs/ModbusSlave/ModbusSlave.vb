' Stand-in for a Modbus RTU slave device, so that the program has something to
' talk to. It listens on a serial port (start.sh gives it one end of a
' pseudo-terminal pair), keeps 65536 coils and 65536 registers, answers
' functions 1 to 6 and 16 for its own station, and prints a line for each
' request it answers. A request for another station or with a wrong CRC gets
' no answer.
' Usage: ModbusSlave.exe PORT [STATION]   (station 1 when none is given)
Module ModbusSlave
    Private coils(65535) As Boolean
    Private regs(65535) As Integer
    Private station As Integer = 1

    Sub Main(ByVal args() As String)
        If args.Length > 1 Then station = CInt(args(1))
        Dim port As New System.IO.Ports.SerialPort(args(0), 9600)
        Dim frame As New List(Of Byte)
        port.ReadTimeout = 20
        port.Open()
        Console.WriteLine("Modbus slave, station {0}, on {1}", station, args(0))
        Do
            Try
                frame.Add(CByte(port.ReadByte()))
            Catch ex As TimeoutException
                ' A silence on the line ends the frame.
                If frame.Count > 0 Then
                    Dim reply() As Byte = Answer(frame.ToArray())
                    If reply IsNot Nothing Then port.Write(reply, 0, reply.Length)
                    frame.Clear()
                End If
            End Try
        Loop
    End Sub

    ' The reply to request q, or Nothing when it gets none.
    Function Answer(ByVal q() As Byte) As Byte()
        Dim n As Integer = q.Length
        If n < 8 OrElse q(0) <> station OrElse Crc(q, n - 2) <> q(n - 2) + q(n - 1) * 256 Then Return Nothing
        Dim addr As Integer = q(2) * 256 + q(3)
        Dim count As Integer = q(4) * 256 + q(5)
        Dim r As New List(Of Byte)(New Byte() {q(0), q(1)})
        Select Case q(1)
            Case 1, 2
                Console.WriteLine("function {0} address {1} count {2}", q(1), addr, count)
                r.Add(CByte((count + 7) \ 8))
                For i = 0 To (count + 7) \ 8 - 1
                    Dim b As Integer = 0
                    For k = 0 To 7
                        If i * 8 + k < count AndAlso coils((addr + i * 8 + k) And &HFFFF) Then b = b Or (1 << k)
                    Next
                    r.Add(CByte(b))
                Next
            Case 3, 4
                Console.WriteLine("function {0} address {1} count {2}", q(1), addr, count)
                r.Add(CByte(2 * count))
                For i = 0 To count - 1
                    r.Add(CByte(regs((addr + i) And &HFFFF) \ 256))
                    r.Add(CByte(regs((addr + i) And &HFFFF) And 255))
                Next
            Case 5
                Console.WriteLine("function 5 address {0} value {1}", addr, count)
                coils(addr) = (q(4) = &HFF)
                Return q
            Case 6
                Console.WriteLine("function 6 address {0} value {1}", addr, count)
                regs(addr) = count
                Return q
            Case 16
                Console.WriteLine("function 16 address {0} count {1}", addr, count)
                For i = 0 To count - 1
                    regs((addr + i) And &HFFFF) = q(7 + 2 * i) * 256 + q(8 + 2 * i)
                Next
                r.AddRange(New Byte() {q(2), q(3), q(4), q(5)})
            Case Else
                Return Nothing
        End Select
        Dim c As Integer = Crc(r.ToArray(), r.Count)
        r.Add(CByte(c And 255))
        r.Add(CByte(c >> 8))
        Return r.ToArray()
    End Function

    ' Modbus CRC-16 of the first n bytes: polynomial A001, starting from FFFF;
    ' its low byte goes first on the wire.
    Function Crc(ByVal b() As Byte, ByVal n As Integer) As Integer
        Dim c As Integer = &HFFFF
        For i = 0 To n - 1
            c = c Xor b(i)
            For k = 1 To 8
                If (c And 1) <> 0 Then c = (c >> 1) Xor &HA001 Else c = c >> 1
            Next
        Next
        Return c
    End Function
End Module
