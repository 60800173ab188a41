' Stand-in for the Modbus library that the program was built against: a Modbus TCP master with
' only the members that ModbusReader calls, written from those callers. It speaks real Modbus TCP:
' an MBAP header (transaction id, protocol 0, length, unit id) before each PDU, functions 3 (read
' holding registers) and 4 (read input registers), and exception replies (function | &H80).

''' <summary>
''' An exception reply from the slave.
''' </summary>
Public Class SlaveException
    Inherits Exception

    Public ReadOnly Property FunctionCode As Byte
    Public ReadOnly Property SlaveExceptionCode As Byte

    Public Sub New(functionCode As Byte, exceptionCode As Byte)
        MyBase.New($"Modbus exception reply: function {functionCode}, exception code {exceptionCode}")
        Me.FunctionCode = functionCode
        SlaveExceptionCode = exceptionCode
    End Sub
End Class

Namespace Device

    ''' <summary>
    ''' Timeouts (milliseconds) and how many times a request is sent again after an I/O failure.
    ''' </summary>
    Public Class ModbusTransport
        Public Property ReadTimeout As Integer = 1000
        Public Property WriteTimeout As Integer = 1000
        Public Property Retries As Integer = 3
    End Class

    Public Class ModbusIpMaster
        Implements IDisposable

        Private ReadOnly client As TcpClient
        Private transactionId As UShort = 0

        Public ReadOnly Property Transport As New ModbusTransport()

        Private Sub New(tcpClient As TcpClient)
            client = tcpClient
        End Sub

        Public Shared Function CreateIp(tcpClient As TcpClient) As ModbusIpMaster
            Return New ModbusIpMaster(tcpClient)
        End Function

        Public Function ReadHoldingRegisters(slaveId As Byte, startAddress As UShort, numberOfPoints As UShort) As UShort()
            Return ReadRegisters(3, slaveId, startAddress, numberOfPoints)
        End Function

        Public Function ReadInputRegisters(slaveId As Byte, startAddress As UShort, numberOfPoints As UShort) As UShort()
            Return ReadRegisters(4, slaveId, startAddress, numberOfPoints)
        End Function

        Private Function ReadRegisters(functionCode As Byte, slaveId As Byte, startAddress As UShort, count As UShort) As UShort()
            Dim attempt = 0
            Do
                Try
                    Return Request(functionCode, slaveId, startAddress, count)
                Catch ex As IOException When attempt < Transport.Retries
                    attempt += 1
                End Try
            Loop
        End Function

        Private Function Request(functionCode As Byte, slaveId As Byte, startAddress As UShort, count As UShort) As UShort()
            Dim stream = client.GetStream()
            stream.ReadTimeout = Transport.ReadTimeout
            stream.WriteTimeout = Transport.WriteTimeout
            transactionId = CUShort((transactionId + 1) And &HFFFF)
            Dim frame As Byte() = {
                CByte(transactionId >> 8), CByte(transactionId And &HFF), 0, 0, 0, 6, slaveId,
                functionCode, CByte(startAddress >> 8), CByte(startAddress And &HFF), CByte(count >> 8), CByte(count And &HFF)}
            stream.Write(frame, 0, frame.Length)

            Do
                Dim header = ReadExactly(stream, 7)
                Dim length = (CInt(header(4)) << 8) Or header(5)
                Dim pdu = ReadExactly(stream, length - 1)
                ' A reply to an earlier, timed-out request is skipped.
                If ((CInt(header(0)) << 8) Or header(1)) <> transactionId Then Continue Do
                If pdu(0) = (functionCode Or &H80) Then Throw New SlaveException(functionCode, pdu(1))
                If pdu(0) <> functionCode OrElse pdu(1) <> count * 2 Then Throw New IOException("Unexpected Modbus reply")
                Dim registers(count - 1) As UShort
                For i = 0 To count - 1
                    registers(i) = CUShort((CInt(pdu(2 + i * 2)) << 8) Or pdu(3 + i * 2))
                Next
                Return registers
            Loop
        End Function

        Private Shared Function ReadExactly(stream As NetworkStream, count As Integer) As Byte()
            Dim buffer(count - 1) As Byte
            Dim offset = 0
            While offset < count
                Dim n = stream.Read(buffer, offset, count - offset)
                If n = 0 Then Throw New IOException("Connection closed by the slave")
                offset += n
            End While
            Return buffer
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
