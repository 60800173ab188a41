' Part of the SQL Server stand-in: one client connection speaking TDS 7.x. It answers PRELOGIN
' (no encryption), LOGIN7 (any login; the database it names becomes the current one), SQL
' batches and RPC sp_executesql, replying with LOGINACK, ENVCHANGE, COLMETADATA, ROW, DONE and
' ERROR tokens. Statements run on the current database's SQLite file.
Imports System.Net.Sockets
Imports Mono.Data.Sqlite

Public Class TdsSession
    Private Const PacketPreLogin As Byte = &H12, PacketLogin As Byte = &H10, PacketBatch As Byte = &H1
    Private Const PacketRpc As Byte = &H3, PacketAttention As Byte = &H6, PacketReply As Byte = &H4
    Private Const DoneMore As Short = &H1, DoneError As Short = &H2, DoneCount As Short = &H10, DoneAttention As Short = &H20
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly BaseDate As New DateTime(1900, 1, 1)

    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly catalog As Catalog
    Private packetSize As Integer = 4096
    Private database As String = "master"
    Private db As SqliteConnection
    Private ReadOnly identityTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(tcpClient As TcpClient, serverCatalog As Catalog)
        client = tcpClient
        stream = client.GetStream()
        catalog = serverCatalog
    End Sub

    Public Sub Run()
        Try
            Do
                Dim msgType As Byte
                Dim payload = ReadMessage(msgType)
                If payload Is Nothing Then Exit Do
                Select Case msgType
                    ' The PRELOGIN reply always declares encryption unsupported, so every
                    ' connection in this stub stays unencrypted, unlike SQL Server, which can
                    ' offer or require TLS.
                    Case PacketPreLogin : Send(PreLoginReply())
                    Case PacketLogin : Send(Login(payload))
                    Case PacketBatch : Send(RunBatch(Encoding.Unicode.GetString(payload, SkipHeaders(payload), payload.Length - SkipHeaders(payload)), Nothing, False))
                    Case PacketRpc : Send(RunRpc(payload))
                    Case PacketAttention : Send(Done(&HFD, DoneAttention, 0))
                    Case Else : Send(ErrorTokens(New SqlError(50000, $"Unsupported TDS message type {msgType}."), False))
                End Select
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine("Session error: " & ex.ToString())
        Finally
            db?.Dispose()
            client.Close()
        End Try
    End Sub

#Region "Packets"
    Private Function ReadExactly(count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim offset = 0
        While offset < count
            Dim n = stream.Read(buffer, offset, count - offset)
            If n = 0 Then Return Nothing
            offset += n
        End While
        Return buffer
    End Function

    Private Function ReadMessage(ByRef msgType As Byte) As Byte()
        Dim body As New MemoryStream()
        Do
            Dim header = ReadExactly(8)
            If header Is Nothing Then Return Nothing
            msgType = header(0)
            Dim length = (CInt(header(2)) << 8) Or header(3)
            Dim part = If(length > 8, ReadExactly(length - 8), New Byte() {})
            If part Is Nothing Then Return Nothing
            body.Write(part, 0, part.Length)
            If (header(1) And 1) = 1 Then Return body.ToArray()
        Loop
    End Function

    Private Sub Send(message As Byte())
        Dim offset = 0
        Dim packetId As Byte = 1
        Do
            Dim size = Math.Min(packetSize - 8, message.Length - offset)
            Dim last = offset + size >= message.Length
            Dim packet(size + 7) As Byte
            packet(0) = PacketReply
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((size + 8) >> 8)
            packet(3) = CByte((size + 8) And &HFF)
            packet(6) = packetId
            Buffer.BlockCopy(message, offset, packet, 8, size)
            stream.Write(packet, 0, packet.Length)
            offset += size
            packetId = CByte((packetId + 1) Mod 256)
            If last Then Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' TDS 7.2 and later put ALL_HEADERS (its own total length first) before a batch or RPC.
    ''' </summary>
    Private Shared Function SkipHeaders(payload As Byte()) As Integer
        If payload.Length < 4 Then Return 0
        Dim total = BitConverter.ToInt32(payload, 0)
        Return If(total >= 4 AndAlso total <= payload.Length, total, 0)
    End Function
#End Region

#Region "Login"
    Private Function PreLoginReply() As Byte()
        Dim options As (Token As Byte, Data As Byte())() = {
            (CByte(0), New Byte() {15, 0, 7, &HD0, 0, 0}), (CByte(1), New Byte() {2}), (CByte(2), New Byte() {0}),
            (CByte(3), New Byte() {0, 0, 0, 0}), (CByte(4), New Byte() {0})}
        Dim w As New BinaryWriter(New MemoryStream())
        Dim offset = options.Length * 5 + 1
        For Each o In options
            w.Write(o.Token)
            w.Write(CByte(offset >> 8)) : w.Write(CByte(offset And &HFF))
            w.Write(CByte(o.Data.Length >> 8)) : w.Write(CByte(o.Data.Length And &HFF))
            offset += o.Data.Length
        Next
        w.Write(CByte(&HFF))
        For Each o In options
            w.Write(o.Data)
        Next
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    ''' <summary>
    ''' Any login name and password are accepted without a check, unlike SQL Server, which refuses
    ''' unknown logins. Only a requested database that cannot be opened makes the login fail here.
    ''' </summary>
    Private Function Login(payload As Byte()) As Byte()
        packetSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(payload, 8)))
        Dim dbOffset = BitConverter.ToUInt16(payload, 68)
        Dim dbLength = BitConverter.ToUInt16(payload, 70)
        Dim requested = If(dbLength > 0, Encoding.Unicode.GetString(payload, dbOffset, dbLength * 2), "master")
        Dim w As New BinaryWriter(New MemoryStream())
        Try
            UseDatabase(requested)
        Catch ex As SqlError
            Return ErrorTokens(New SqlError(4060, $"Cannot open database ""{requested}"" requested by the login. The login failed."), False)
        End Try
        WriteEnvChange(w, 1, database, "master")
        WriteEnvChange(w, 4, packetSize.ToString(), "4096")
        ' Collation change: new value is the 5-byte collation, old value empty.
        w.Write(CByte(&HE3)) : w.Write(CShort(3 + Collation.Length)) : w.Write(CByte(7)) : w.Write(CByte(Collation.Length)) : w.Write(Collation) : w.Write(CByte(0))
        Dim progName = Encoding.Unicode.GetBytes("SQL Server stand-in")
        w.Write(CByte(&HAD))
        w.Write(CShort(1 + 4 + 1 + progName.Length + 4))
        w.Write(CByte(1))
        ' The LOGINACK always names TDS 7.4, whatever version the client asked for. SQL Server
        ' answers with the version it negotiated with the client.
        w.Write(New Byte() {&H74, 0, 0, 4})
        w.Write(CByte(progName.Length \ 2)) : w.Write(progName)
        ' The server version in the LOGINACK is a fixed set of bytes, whatever the client sent.
        w.Write(New Byte() {15, 0, 7, &HD0})
        w.Write(Done(&HFD, 0, 0))
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    Private Shared Sub WriteEnvChange(w As BinaryWriter, envType As Byte, newValue As String, oldValue As String)
        Dim newBytes = Encoding.Unicode.GetBytes(newValue), oldBytes = Encoding.Unicode.GetBytes(oldValue)
        w.Write(CByte(&HE3))
        w.Write(CShort(3 + newBytes.Length + oldBytes.Length))
        w.Write(envType)
        w.Write(CByte(newValue.Length)) : w.Write(newBytes)
        w.Write(CByte(oldValue.Length)) : w.Write(oldBytes)
    End Sub

    Private Sub UseDatabase(name As String)
        Dim file = catalog.DataFile(name)
        If file Is Nothing OrElse Not IO.File.Exists(file) Then Throw New SqlError(4060, $"Cannot open database ""{name}"".")
        db?.Dispose()
        db = Catalog.Open(file)
        database = name
        LoadIdentityTypes()
    End Sub
#End Region

#Region "Requests"
    Private Function RunRpc(payload As Byte()) As Byte()
        Dim r As New BinaryReader(New MemoryStream(payload))
        r.BaseStream.Position = SkipHeaders(payload)
        Dim nameLength = r.ReadUInt16()
        ' When the procedure is sent by ID, only ID 10 is recognised. Any other ID becomes "?" and
        ' fails with error 2812, whereas SQL Server also runs its other built-in RPC procedures.
        Dim procName = If(nameLength = &HFFFF, If(r.ReadUInt16() = 10, "sp_executesql", "?"), Encoding.Unicode.GetString(r.ReadBytes(nameLength * 2)))
        r.ReadUInt16() ' option flags
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While r.BaseStream.Position < r.BaseStream.Length
            Dim name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
            r.ReadByte() ' status flags
            values.Add(New KeyValuePair(Of String, Object)(name, ReadValue(r)))
        End While
        If Not procName.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse values.Count = 0 Then
            Return ErrorTokens(New SqlError(2812, $"Could not find stored procedure '{procName}'."), True)
        End If
        Dim parameters As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        ' The second parameter, which holds the parameter declarations, is skipped. Declared types
        ' are therefore never checked against the values, as SQL Server checks them.
        For Each v In values.Skip(2)
            parameters(If(v.Key.StartsWith("@"), v.Key, "@" & v.Key)) = v.Value
        Next
        Return RunBatch(CStr(values(0).Value), parameters, True)
    End Function

    ''' <summary>
    ''' A value with its TYPE_INFO, as an RPC parameter carries it.
    ''' </summary>
    Private Shared Function ReadValue(r As BinaryReader) As Object
        Dim typeId = r.ReadByte()
        Select Case typeId
            Case &H26, &H6D, &H68, &H6F, &H6E ' INTN, FLTN, BITN, DATETIMN, MONEYN
                r.ReadByte()
                Dim length = r.ReadByte()
                If length = 0 Then Return DBNull.Value
                Dim data = r.ReadBytes(length)
                Select Case typeId
                    Case &H26
                        Select Case length
                            Case 1 : Return CLng(data(0))
                            Case 2 : Return CLng(BitConverter.ToInt16(data, 0))
                            Case 4 : Return CLng(BitConverter.ToInt32(data, 0))
                            Case Else : Return BitConverter.ToInt64(data, 0)
                        End Select
                    Case &H6D : Return If(length = 4, CDbl(BitConverter.ToSingle(data, 0)), BitConverter.ToDouble(data, 0))
                    Case &H68 : Return data(0) <> 0
                    Case &H6E
                        Return If(length = 4, BitConverter.ToInt32(data, 0) / 10000.0,
                                  ((CLng(BitConverter.ToInt32(data, 0)) << 32) Or BitConverter.ToUInt32(data, 4)) / 10000.0)
                    Case Else
                        If length = 4 Then Return BaseDate.AddDays(BitConverter.ToUInt16(data, 0)).AddMinutes(BitConverter.ToUInt16(data, 2))
                        Return BaseDate.AddDays(BitConverter.ToInt32(data, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(data, 4) * 10 / 3.0))
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                r.ReadByte() : r.ReadByte()
                Dim scale = r.ReadByte()
                Dim length = r.ReadByte()
                If length = 0 Then Return DBNull.Value
                Dim sign = r.ReadByte()
                Dim magnitude = r.ReadBytes(length - 1)
                Dim value As Decimal = 0
                For i = magnitude.Length - 1 To 0 Step -1
                    value = value * 256 + magnitude(i)
                Next
                value /= CDec(Math.Pow(10, scale))
                ' DECIMAL and NUMERIC values are handed on as Double, so digits beyond Double's
                ' precision are rounded. SQL Server keeps these values exact.
                Return CDbl(If(sign = 0, -value, value))
            Case &H2A ' DATETIME2N
                Dim scale = r.ReadByte()
                Dim length = r.ReadByte()
                If length = 0 Then Return DBNull.Value
                Dim data = r.ReadBytes(length)
                Dim timeBytes = data.Take(length - 3).Concat(Enumerable.Repeat(CByte(0), 8 - (length - 3))).ToArray()
                Dim days = data(length - 3) Or (CInt(data(length - 2)) << 8) Or (CInt(data(length - 1)) << 16)
                Return New DateTime(1, 1, 1).AddDays(days).AddTicks(BitConverter.ToInt64(timeBytes, 0) * CLng(Math.Pow(10, 7 - scale)))
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD ' NVARCHAR, VARCHAR, NCHAR, CHAR, VARBINARY, BINARY
                Dim maxLength = r.ReadUInt16()
                If typeId <> &HA5 AndAlso typeId <> &HAD Then r.ReadBytes(5)
                Dim data As Byte()
                If maxLength = &HFFFF Then
                    If r.ReadUInt64() = &HFFFFFFFFFFFFFFFFUL Then Return DBNull.Value
                    Dim ms As New MemoryStream()
                    Do
                        Dim chunk = r.ReadUInt32()
                        If chunk = 0 Then Exit Do
                        ms.Write(r.ReadBytes(CInt(chunk)), 0, CInt(chunk))
                    Loop
                    data = ms.ToArray()
                Else
                    Dim length = r.ReadUInt16()
                    If length = &HFFFF Then Return DBNull.Value
                    data = r.ReadBytes(length)
                End If
                If typeId = &HE7 OrElse typeId = &HEF Then Return Encoding.Unicode.GetString(data)
                ' CHAR and VARCHAR bytes are decoded as ISO-8859-1 whatever collation the
                ' parameter carries, since the collation bytes were skipped above. SQL Server
                ' decodes them by that collation.
                If typeId = &HA7 OrElse typeId = &HAF Then Return Encoding.GetEncoding(28591).GetString(data)
                Return data
            Case &H1F : Return DBNull.Value
            Case &H30 : Return CLng(r.ReadByte())
            Case &H32 : Return r.ReadByte() <> 0
            Case &H34 : Return CLng(r.ReadInt16())
            Case &H38 : Return CLng(r.ReadInt32())
            Case &H7F : Return r.ReadInt64()
            Case &H3B : Return CDbl(r.ReadSingle())
            Case &H3E : Return r.ReadDouble()
            ' Parameter types outside this list fail with error 8016 in this stub, although SQL
            ' Server accepts them.
            Case Else
                Throw New SqlError(8016, $"Parameter type 0x{typeId:X2} is not supported by the stand-in.")
        End Select
    End Function

    ''' <summary>
    ''' Runs each statement of a batch in turn; the first error ends the batch.
    ''' </summary>
    Private Function RunBatch(sql As String, parameters As Dictionary(Of String, Object), isRpc As Boolean) As Byte()
        Dim w As New BinaryWriter(New MemoryStream())
        Dim doneToken As Byte = If(isRpc, CByte(&HFF), CByte(&HFD))
        Try
            For Each statement In SplitStatements(sql)
                Dim rows As Long = -1
                Dim result = Execute(statement, parameters, rows)
                If result IsNot Nothing Then WriteResult(w, result)
                w.Write(Done(doneToken, If(rows >= 0, DoneCount, CShort(0)) Or DoneMore, Math.Max(rows, 0)))
            Next
        Catch ex As Exception
            Console.Error.WriteLine($"Error in: {sql}{Environment.NewLine}  {ex.Message}")
            w.Write(ErrorTokens(ToSqlError(ex), isRpc))
            Return CType(w.BaseStream, MemoryStream).ToArray()
        End Try
        If isRpc Then
            ' The RETURNSTATUS token always carries 0, since no procedure body runs to set a
            ' status.
            w.Write(CByte(&H79)) : w.Write(0)
            w.Write(Done(&HFE, 0, 0))
        Else
            w.Write(Done(&HFD, 0, 0))
        End If
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    Private Shared Function ToSqlError(ex As Exception) As SqlError
        If TypeOf ex Is SqlError Then Return CType(ex, SqlError)
        Dim message = ex.Message
        If message.IndexOf("UNIQUE constraint", StringComparison.OrdinalIgnoreCase) >= 0 Then Return New SqlError(2627, "Violation of UNIQUE KEY constraint. Cannot insert duplicate key. " & message)
        If message.IndexOf("FOREIGN KEY constraint", StringComparison.OrdinalIgnoreCase) >= 0 Then Return New SqlError(547, "The statement conflicted with a FOREIGN KEY or REFERENCE constraint. " & message)
        If message.IndexOf("NOT NULL constraint", StringComparison.OrdinalIgnoreCase) >= 0 Then Return New SqlError(515, "Cannot insert the value NULL into a column that does not allow nulls. " & message)
        ' Any SQLite error not matched above is reported as 102, SQL Server's number for a syntax
        ' error, even where SQL Server would report a different number.
        Return New SqlError(102, message)
    End Function
#End Region

#Region "Statements"
    ''' <summary>
    ''' A statement's rows (Nothing when it returns none); rows gets the count affected.
    ''' </summary>
    Private Function Execute(statement As String, parameters As Dictionary(Of String, Object), ByRef rows As Long) As ResultSet
        Dim create = Regex.Match(statement, "^CREATE\s+DATABASE\s+\[?([^\]\s]+)\]?\s+ON\s+(.*?)(\bFOR\s+ATTACH)?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If create.Success Then
            Dim files = Regex.Matches(create.Groups(2).Value, "FILENAME\s*=\s*N?'((?:[^']|'')*)'", RegexOptions.IgnoreCase).Cast(Of Match).Select(Function(m) m.Groups(1).Value.Replace("''", "'")).ToList()
            If create.Groups(3).Success Then
                catalog.Attach(create.Groups(1).Value, files)
            Else
                Dim logical = Regex.Match(create.Groups(2).Value, "NAME\s*=\s*N?'((?:[^']|'')*)'", RegexOptions.IgnoreCase)
                catalog.Create(create.Groups(1).Value, If(logical.Success, logical.Groups(1).Value.Replace("''", "'"), Nothing), files(0))
            End If
            Return Nothing
        End If
        Dim detach = Regex.Match(statement, "^EXEC(?:UTE)?\s+sp_detach_db\s+(?:@dbname\s*=\s*)?(@\w+|N?'[^']*')", RegexOptions.IgnoreCase)
        If detach.Success Then
            Dim arg = detach.Groups(1).Value
            catalog.Detach(If(arg.StartsWith("@"), CStr(parameters(arg)), arg.TrimStart("N"c).Trim("'"c)))
            Return Nothing
        End If
        Dim use = Regex.Match(statement, "^USE\s+\[?([^\]\s]+)\]?$", RegexOptions.IgnoreCase)
        If use.Success Then
            UseDatabase(use.Groups(1).Value)
            Return Nothing
        End If

        Dim sqlite = Translate(statement, identityTypes)
        Using cmd As New SqliteCommand(sqlite, db)
            For Each name In Regex.Matches(sqlite, "@\w+").Cast(Of Match).Select(Function(m) m.Value).Distinct(StringComparer.OrdinalIgnoreCase)
                If parameters Is Nothing OrElse Not parameters.ContainsKey(name) Then Throw New SqlError(137, $"Must declare the scalar variable ""{name}"".")
                cmd.Parameters.AddWithValue(name, ToSqlite(parameters(name)))
            Next
            Using reader = cmd.ExecuteReader()
                If reader.FieldCount = 0 Then
                    rows = reader.RecordsAffected
                    ' CREATE statements report no row count in their DONE token, whatever SQLite
                    ' counted.
                    If statement.StartsWith("CREATE", StringComparison.OrdinalIgnoreCase) Then
                        rows = -1
                        SaveIdentityTypes()
                    End If
                    Return Nothing
                End If
                Dim result As New ResultSet()
                For i = 0 To reader.FieldCount - 1
                    result.Names.Add(reader.GetName(i))
                    result.DeclaredTypes.Add(reader.GetDataTypeName(i))
                Next
                While reader.Read()
                    Dim values(reader.FieldCount - 1) As Object
                    For i = 0 To reader.FieldCount - 1
                        Try
                            values(i) = reader.GetValue(i)
                        Catch ex As FormatException
                            values(i) = reader.GetString(i)
                        End Try
                    Next
                    result.Rows.Add(values)
                End While
                rows = result.Rows.Count
                Return result
            End Using
        End Using
    End Function

    Private Shared Function ToSqlite(value As Object) As Object
        If TypeOf value Is DateTime Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff")
        If TypeOf value Is Boolean Then Return If(CBool(value), 1L, 0L)
        Return value
    End Function

    ''' <summary>
    ''' The T-SQL type of each IDENTITY column, kept in the database itself.
    ''' </summary>
    Private Sub LoadIdentityTypes()
        identityTypes.Clear()
        Using cmd As New SqliteCommand("CREATE TABLE IF NOT EXISTS __identity_types (col TEXT PRIMARY KEY, type TEXT); SELECT col, type FROM __identity_types", db),
              reader = cmd.ExecuteReader()
            While reader.Read()
                identityTypes(reader.GetString(0)) = reader.GetString(1)
            End While
        End Using
    End Sub

    Private Sub SaveIdentityTypes()
        For Each kvp In identityTypes
            Using cmd As New SqliteCommand("INSERT OR REPLACE INTO __identity_types (col, type) VALUES (@c, @t)", db)
                cmd.Parameters.AddWithValue("@c", kvp.Key)
                cmd.Parameters.AddWithValue("@t", kvp.Value)
                cmd.ExecuteNonQuery()
            End Using
        Next
    End Sub
#End Region

#Region "Results"
    Private Class ResultSet
        Public ReadOnly Names As New List(Of String)
        Public ReadOnly DeclaredTypes As New List(Of String)
        Public ReadOnly Rows As New List(Of Object())
    End Class

    Private Enum ColumnKind
        BigInt
        Int
        Float
        DateTime
        Bit
        Text
    End Enum

    ''' <summary>
    ''' The SQL type a column carries: the type its table declares, else that of its values.
    ''' </summary>
    Private Function KindOf(result As ResultSet, column As Integer) As ColumnKind
        Dim declared = If(result.DeclaredTypes(column), "").ToUpperInvariant()
        If declared = "INTEGER" Then declared = If(identityTypes.ContainsKey(result.Names(column)), identityTypes(result.Names(column)), "BIGINT")
        If declared.Contains("BIGINT") Then Return ColumnKind.BigInt
        If declared.Contains("INT") Then Return ColumnKind.Int
        If declared.Contains("FLOAT") OrElse declared.Contains("REAL") OrElse declared.Contains("DOUBLE") Then Return ColumnKind.Float
        If declared.Contains("DATE") Then Return ColumnKind.DateTime
        If declared.Contains("BIT") Then Return ColumnKind.Bit
        If declared.Contains("CHAR") OrElse declared.Contains("TEXT") Then Return ColumnKind.Text
        Dim sample = result.Rows.Select(Function(r) r(column)).FirstOrDefault(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v))
        If TypeOf sample Is Long OrElse TypeOf sample Is Integer Then Return ColumnKind.BigInt
        If TypeOf sample Is Double Then Return ColumnKind.Float
        If TypeOf sample Is DateTime Then Return ColumnKind.DateTime
        Return ColumnKind.Text
    End Function

    Private Sub WriteResult(w As BinaryWriter, result As ResultSet)
        Dim kinds = Enumerable.Range(0, result.Names.Count).Select(Function(i) KindOf(result, i)).ToList()
        w.Write(CByte(&H81))
        w.Write(CShort(kinds.Count))
        For i = 0 To kinds.Count - 1
            w.Write(0) ' user type
            w.Write(CShort(1)) ' nullable
            Select Case kinds(i)
                Case ColumnKind.BigInt : w.Write(New Byte() {&H26, 8})
                Case ColumnKind.Int : w.Write(New Byte() {&H26, 4})
                Case ColumnKind.Float : w.Write(New Byte() {&H6D, 8})
                Case ColumnKind.DateTime : w.Write(New Byte() {&H6F, 8})
                Case ColumnKind.Bit : w.Write(New Byte() {&H68, 1})
                ' Text columns, and columns whose type cannot be told, always go out as
                ' NVARCHAR(MAX) with one fixed collation, unlike SQL Server, which describes each
                ' column with its declared type and length.
                Case Else : w.Write(New Byte() {&HE7, &HFF, &HFF}) : w.Write(Collation)
            End Select
            w.Write(CByte(result.Names(i).Length)) : w.Write(Encoding.Unicode.GetBytes(result.Names(i)))
        Next
        For Each row In result.Rows
            w.Write(CByte(&HD1))
            For i = 0 To kinds.Count - 1
                WriteValue(w, kinds(i), row(i))
            Next
        Next
    End Sub

    Private Shared Sub WriteValue(w As BinaryWriter, kind As ColumnKind, value As Object)
        Dim isNull = value Is Nothing OrElse IsDBNull(value)
        Select Case kind
            Case ColumnKind.Text
                If isNull Then
                    w.Write(&HFFFFFFFFFFFFFFFFUL)
                    Return
                End If
                Dim bytes = Encoding.Unicode.GetBytes(If(TypeOf value Is DateTime, CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff"), Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)))
                w.Write(CULng(bytes.Length))
                If bytes.Length > 0 Then w.Write(bytes.Length) : w.Write(bytes)
                w.Write(0)
            Case Else
                If isNull Then
                    w.Write(CByte(0))
                    Return
                End If
                Select Case kind
                    Case ColumnKind.BigInt : w.Write(CByte(8)) : w.Write(Convert.ToInt64(value))
                    Case ColumnKind.Int : w.Write(CByte(4)) : w.Write(Convert.ToInt32(value))
                    Case ColumnKind.Float : w.Write(CByte(8)) : w.Write(Convert.ToDouble(value, Globalization.CultureInfo.InvariantCulture))
                    Case ColumnKind.Bit : w.Write(CByte(1)) : w.Write(CByte(If(Convert.ToBoolean(value), 1, 0)))
                    Case ColumnKind.DateTime
                        Dim d = If(TypeOf value Is DateTime, CDate(value), DateTime.Parse(value.ToString(), Globalization.CultureInfo.InvariantCulture))
                        w.Write(CByte(8))
                        w.Write(CInt((d.Date - BaseDate).TotalDays))
                        w.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 3 / 10)))
                End Select
        End Select
    End Sub

    Private Shared Function Done(token As Byte, status As Short, rowCount As Long) As Byte()
        Dim bytes(12) As Byte
        bytes(0) = token
        BitConverter.GetBytes(status).CopyTo(bytes, 1)
        BitConverter.GetBytes(rowCount).CopyTo(bytes, 5)
        Return bytes
    End Function

    ''' <summary>
    ''' An ERROR token of severity 16 and the DONE that closes the failed request.
    ''' </summary>
    Private Shared Function ErrorTokens(err As SqlError, isRpc As Boolean) As Byte()
        Dim w As New BinaryWriter(New MemoryStream())
        Dim message = Encoding.Unicode.GetBytes(err.Message)
        Dim server = Encoding.Unicode.GetBytes("localhost")
        w.Write(CByte(&HAA))
        ' Besides the fixed severity, the state is always 1, the line number always 1 and the
        ' server name always localhost, with an empty procedure name, whatever statement failed.
        w.Write(CShort(4 + 1 + 1 + 2 + message.Length + 1 + server.Length + 1 + 4))
        w.Write(err.Number)
        w.Write(CByte(1))
        w.Write(CByte(16))
        w.Write(CShort(err.Message.Length)) : w.Write(message)
        w.Write(CByte(9)) : w.Write(server)
        w.Write(CByte(0))
        w.Write(1)
        w.Write(Done(If(isRpc, CByte(&HFE), CByte(&HFD)), DoneError, 0))
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function
#End Region
End Class
