' Reads one typed value from a Modbus TCP device and decodes it from its 16-bit registers. Connect
' opens a TcpClient and wraps it in a ModbusIpMaster, and every read method uses both fields, so
' Connect must succeed before any read. A read asks GetRegisterCount how many registers the format
' code needs and fetches that many. It then passes them to DecodeValue, which uses GetBytes to put
' the bytes in the order BitConverter expects. Every read failure, including an unknown format
' code, is caught and returns Nothing.
Imports System.Text
Imports Modbus.Device
Imports System.Net.Sockets
Imports System.IO.Ports
Imports System.Linq
Imports System.BitConverter

Public Class ModbusReader
    Private client As TcpClient
    Private master As ModbusIpMaster
    ''' <summary>
    ''' Connect reads this and port each time it runs, so a change takes effect on the next Connect.
    ''' </summary>
    Public ipAddress As String = "192.168.1.1"
    Public port As Integer = 502

    ''' <summary>
    ''' Any earlier master and client are closed first, so calling this again replaces the
    ''' connection instead of adding one. The TcpClient constructor connects at once, so a refused
    ''' or unreachable host throws and the method returns False. Otherwise the result is whatever
    ''' isConnected reports after setup.
    ''' </summary>
    Public Function Connect() As Boolean
        Dim ret As Boolean = False
        Try
            ' Dispose any previous
            If master IsNot Nothing Then
                master.Dispose()
                master = Nothing
            End If

            If client IsNot Nothing Then
                client.Close()
                client = Nothing
            End If

            ' Setup TCP client
            client = New TcpClient(ipAddress, port)
            ' Socket and transport timeouts are both 2000 ms, so a silent device makes a read fail
            ' instead of blocking.
            client.NoDelay = True
            client.ReceiveTimeout = 2000
            client.SendTimeout = 2000

            master = ModbusIpMaster.CreateIp(client)
            master.Transport.ReadTimeout = 2000
            master.Transport.WriteTimeout = 2000
            master.Transport.Retries = 1 'don't want to wait for all the retries (default is 3)
            If isConnected() Then
                ret = True
            End If
        Catch ex As Exception
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' The master is disposed before the client is closed. Each step has its own Try, so if one
    ''' throws, the other is still released and set to Nothing.
    ''' </summary>
    Public Sub Disconnect()
        Try
            If master IsNot Nothing Then
                master.Dispose()
                master = Nothing
            End If
        Catch ex As Exception
        End Try

        Try
            If client IsNot Nothing Then
                client.Close()
                client = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Any fnCode other than 3 or 4 returns Nothing without contacting the device.
    ''' </summary>
    Public Function ReadRegisters(ByVal fnCode As Integer, ByVal slaveId As Byte, ByVal startAddress As UInt16, ByVal formatCode As String) As Object
        If fnCode = 4 Then
            Return ReadHoldingRegisters(slaveId, startAddress, formatCode)
        ElseIf fnCode = 3 Then
            Return ReadInputRegisters(slaveId, startAddress, formatCode)
        End If
        Return Nothing
    End Function
    Public Function ReadInputRegisters(ByVal slaveId As Byte, ByVal startAddress As UInt16, ByVal formatCode As String) As Object
        Try
            ' This count sets the request size, and DecodeValue expects exactly that many
            ' registers. A null or unknown format throws here and ends in Nothing, and so does a
            ' call made before Connect, because master is Nothing.
            Dim registerCount As Integer = GetRegisterCount(formatCode)
            Dim registers As UShort() = master.ReadInputRegisters(slaveId, startAddress, CUShort(registerCount))
            Return DecodeValue(registers, formatCode)
        Catch ex As System.IO.IOException
        Catch ex As Modbus.SlaveException
        Catch ex As System.Net.Sockets.SocketException
        Catch ex As Exception
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Follows the same flow as ReadInputRegisters, but sends the holding-register request.
    ''' </summary>
    Public Function ReadHoldingRegisters(ByVal slaveId As Byte, ByVal startAddress As UInt16, ByVal formatCode As String) As Object
        Try
            Dim registerCount As Integer = GetRegisterCount(formatCode)
            Dim registers As UShort() = master.ReadHoldingRegisters(slaveId, startAddress, CUShort(registerCount))
            Return DecodeValue(registers, formatCode)
        Catch ex As System.IO.IOException
        Catch ex As Modbus.SlaveException
        Catch ex As System.Net.Sockets.SocketException
        Catch ex As Exception
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Matching ignores case. These names must match the Select in DecodeValue, so a format added
    ''' to one must also be added to the other.
    ''' </summary>
    Private Function GetRegisterCount(formatCode As String) As Integer
        Select Case formatCode.ToUpper()
            Case "INT16", "UINT16", "SINT16"
                Return 1
            Case "INT32", "UINT32", "FLOAT32", "INT32_WS", "UINT32_WS", "FLOAT32_WS", "INT32_BS", "UINT32_BS",
               "FLOAT32_BS", "INT32_WBS", "UINT32_WBS", "FLOAT32_WBS"
                Return 2
            Case "FLOAT64", "FLOAT64_WS", "FLOAT64_BS", "FLOAT64_WBS"
                Return 4 ' 64bits by 16bits = 4 registers
            Case Else
                Throw New Exception("Unsupported format: " & formatCode)
        End Select
    End Function
    ''' <summary>
    ''' Connected only reports the state as of the last I/O, so a 1-microsecond Poll is used as
    ''' well.
    ''' </summary>
    Function isConnected() As Boolean
        If client Is Nothing OrElse Not client.Connected Then
            Return False
        End If

        Dim socket = client.Client

        ' This will return true if connection has been closed or reset
        Return Not (socket.Poll(1, SelectMode.SelectRead) AndAlso socket.Available = 0)
    End Function

    Private Function DecodeValue(registers As UShort(), formatCode As String) As Object
        Select Case formatCode.ToUpper()
            ' Reinterprets the register's bits as signed, so 0xFFFE becomes -2. SINT16 decodes the
            ' same way.
            Case "INT16" : Return BitConverter.ToInt16(BitConverter.GetBytes(registers(0)), 0)
            Case "UINT16" : Return registers(0)
            Case "SINT16" : Return BitConverter.ToInt16(BitConverter.GetBytes(registers(0)), 0)
                'INT32 = 32bit int (2 registers)
            Case "INT32" : Return BitConverter.ToInt32(GetBytes(registers, swapWords:=False, swapBytes:=False, wordCount:=2), 0)
            Case "UINT32" : Return BitConverter.ToUInt32(GetBytes(registers, swapWords:=False, swapBytes:=False, wordCount:=2), 0)
            Case "FLOAT32" : Return BitConverter.ToSingle(GetBytes(registers, swapWords:=False, swapBytes:=False, wordCount:=2), 0)
            Case "FLOAT64" : Return BitConverter.ToDouble(GetBytes(registers, swapWords:=False, swapBytes:=False, wordCount:=4), 0)
            Case "INT32_WS" : Return BitConverter.ToInt32(GetBytes(registers, swapWords:=True, swapBytes:=False, wordCount:=2), 0)
            Case "UINT32_WS" : Return BitConverter.ToUInt32(GetBytes(registers, swapWords:=True, swapBytes:=False, wordCount:=2), 0)
            Case "FLOAT32_WS" : Return BitConverter.ToSingle(GetBytes(registers, swapWords:=True, swapBytes:=False, wordCount:=2), 0)
            Case "FLOAT64_WS" : Return BitConverter.ToDouble(GetBytes(registers, swapWords:=True, swapBytes:=False, wordCount:=4), 0)
            Case "INT32_BS" : Return BitConverter.ToInt32(GetBytes(registers, swapWords:=False, swapBytes:=True, wordCount:=2), 0)
            Case "UINT32_BS" : Return BitConverter.ToUInt32(GetBytes(registers, swapWords:=False, swapBytes:=True, wordCount:=2), 0)
            Case "FLOAT32_BS" : Return BitConverter.ToSingle(GetBytes(registers, swapWords:=False, swapBytes:=True, wordCount:=2), 0)
            Case "FLOAT64_BS" : Return BitConverter.ToDouble(GetBytes(registers, swapWords:=False, swapBytes:=True, wordCount:=4), 0)
            Case "INT32_WBS" : Return BitConverter.ToInt32(GetBytes(registers, swapWords:=True, swapBytes:=True, wordCount:=2), 0)
            Case "UINT32_WBS" : Return BitConverter.ToUInt32(GetBytes(registers, swapWords:=True, swapBytes:=True, wordCount:=2), 0)
            Case "FLOAT32_WBS" : Return BitConverter.ToSingle(GetBytes(registers, swapWords:=True, swapBytes:=True, wordCount:=2), 0)
            Case "FLOAT64_WBS" : Return BitConverter.ToDouble(GetBytes(registers, swapWords:=True, swapBytes:=True, wordCount:=4), 0)
            Case Else
                Throw New Exception("Unsupported format: " & formatCode)
        End Select
    End Function
    ''' <summary>
    ''' Splits each register high byte first, so 0x1234 becomes 0x12, 0x34. This matches the
    ''' big-endian order Modbus uses on the wire.
    ''' </summary>
    Private Function ConvertRegistersToBytes(ByVal registers As UShort()) As Byte()
        Dim result As Byte() = New Byte(registers.Length * 2 - 1) {}

        For i As Integer = 0 To registers.Length - 1
            result(i * 2) = (registers(i) >> 8) And &HFF
            result(i * 2 + 1) = registers(i) And &HFF
        Next

        Return result
    End Function
    ''' <summary>
    ''' Starts from that big-endian stream and applies the requested swaps. On little-endian hosts
    ''' it then reverses the whole array, so BitConverter reads the value as big-endian on either
    ''' kind of machine.
    ''' </summary>
    Private Function GetBytes(registers() As UShort, swapWords As Boolean, swapBytes As Boolean, Optional wordCount As Integer = 2) As Byte()
        Dim rawBytes = ConvertRegistersToBytes(registers)

        ' Limit to requested number of words
        Dim byteCount = wordCount * 2
        Dim bytes = rawBytes.Take(byteCount).ToArray()

        ' Word swap (for every 4 bytes)
        If swapWords AndAlso byteCount Mod 4 = 0 Then
            For i = 0 To byteCount - 1 Step 4
                Dim temp1 = bytes(i)
                Dim temp2 = bytes(i + 1)
                bytes(i) = bytes(i + 2)
                bytes(i + 1) = bytes(i + 3)
                bytes(i + 2) = temp1
                bytes(i + 3) = temp2
            Next
        End If

        ' Byte swap
        If swapBytes Then
            ' Swaps the two bytes within each word, and runs after any word swap.
            For i = 0 To byteCount - 1 Step 2
                Dim temp = bytes(i)
                bytes(i) = bytes(i + 1)
                bytes(i + 1) = temp
            Next
        End If

        ' If little endian, reverse whole
        If BitConverter.IsLittleEndian Then Array.Reverse(bytes)

        Return bytes
    End Function

End Class
