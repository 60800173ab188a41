' Stand-in for a Modbus TCP device: a plain slave on 127.0.0.1 that answers function 3 (read
' holding registers) and function 4 (read input registers) for its unit ids, from a text file of
' register values that it reads again for every request, so a tester changes values by editing it.
'
' Usage: mono ModbusSlave.exe PORT REGISTER_FILE
' Each line of the file: UNIT holding|input ADDRESS VALUE   (VALUE 0..65535 or -32768..-1;
' blank lines and lines starting with # are skipped). A request for a register the file does not
' hold gets exception 02 (illegal data address); any other function gets exception 01.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module Program

    Public Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: ModbusSlave.exe PORT REGISTER_FILE")
            Return 2
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        listener.Start()
        Console.WriteLine($"Modbus slave listening on 127.0.0.1:{args(0)}, registers from {args(1)}")
        Do
            Dim client = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(client, args(1))) With {.IsBackground = True}
            t.Start()
        Loop
    End Function

    ''' <summary>
    ''' Key: unit id, function code (3 holding, 4 input) and address.
    ''' </summary>
    Private Function LoadRegisters(file As String) As Dictionary(Of (Byte, Byte, Integer), UShort)
        Dim registers As New Dictionary(Of (Byte, Byte, Integer), UShort)
        If Not IO.File.Exists(file) Then Return registers
        For Each line In IO.File.ReadAllLines(file)
            Dim parts = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length < 4 OrElse parts(0).StartsWith("#") Then Continue For
            Dim fn As Byte = If(parts(1).Equals("input", StringComparison.OrdinalIgnoreCase), CByte(4), CByte(3))
            registers((Byte.Parse(parts(0)), fn, Integer.Parse(parts(2)))) = CUShort(Integer.Parse(parts(3)) And &HFFFF)
        Next
        Return registers
    End Function

    Private Sub Serve(client As TcpClient, file As String)
        Using client
            Dim stream = client.GetStream()
            Try
                Do
                    Dim header = ReadExactly(stream, 7)
                    If header Is Nothing Then Return
                    Dim pdu = ReadExactly(stream, ((CInt(header(4)) << 8) Or header(5)) - 1)
                    If pdu Is Nothing Then Return
                    Dim reply = Answer(header(6), pdu, LoadRegisters(file))
                    Dim frame(6 + reply.Length) As Byte
                    Array.Copy(header, frame, 4)
                    frame(4) = CByte((reply.Length + 1) >> 8)
                    frame(5) = CByte((reply.Length + 1) And &HFF)
                    frame(6) = header(6)
                    reply.CopyTo(frame, 7)
                    stream.Write(frame, 0, frame.Length)
                Loop
            Catch ex As IOException
            End Try
        End Using
    End Sub

    Private Function Answer(unit As Byte, pdu As Byte(), registers As Dictionary(Of (Byte, Byte, Integer), UShort)) As Byte()
        Dim fn = pdu(0)
        If (fn <> 3 AndAlso fn <> 4) OrElse pdu.Length < 5 Then Return {CByte(fn Or &H80), CByte(1)}
        Dim start = (CInt(pdu(1)) << 8) Or pdu(2)
        Dim count = (CInt(pdu(3)) << 8) Or pdu(4)
        Dim reply(1 + count * 2) As Byte
        reply(0) = fn
        reply(1) = CByte(count * 2)
        For i = 0 To count - 1
            Dim value As UShort
            If Not registers.TryGetValue((unit, fn, start + i), value) Then Return {CByte(fn Or &H80), CByte(2)}
            reply(2 + i * 2) = CByte(value >> 8)
            reply(3 + i * 2) = CByte(value And &HFF)
        Next
        Return reply
    End Function

    Private Function ReadExactly(stream As NetworkStream, count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim offset = 0
        While offset < count
            Dim n = stream.Read(buffer, offset, count - offset)
            If n = 0 Then Return Nothing
            offset += n
        End While
        Return buffer
    End Function
End Module
