Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the SQL Server stand-in (and a Modbus slave stand-in on a register file the tests
''' write) from this folder, points the program's DbConnection setting at it and lets
''' DatabaseManager make the database, as the run-time start does.
''' </summary>
Public Class StandIns
    Implements IDisposable

    Private ReadOnly processes As New List(Of Process)
    Public ReadOnly SqlPort As Integer = FreePort()
    Public ReadOnly ModbusPort As Integer = FreePort()
    Public ReadOnly RegisterFile As String = Path.Combine(Path.GetTempPath(), $"scada-registers-{Guid.NewGuid():N}.txt")
    Public ReadOnly SqlData As String = Path.Combine(Path.GetTempPath(), $"scada-sql-{Guid.NewGuid():N}")

    Public Sub New()
        File.WriteAllText(RegisterFile, "")
        Start("SqlServerStandIn.exe", $"{SqlPort} ""{SqlData}""", SqlPort)
        Start("ModbusSlave.exe", $"{ModbusPort} ""{RegisterFile}""", ModbusPort)
        AppSettingsManager.SetValue("DbConnection", $"Data Source=127.0.0.1,{SqlPort};User ID=sa;Password=scada")
        For Each f In {DbFileNameLoc, DbLogFileNameLoc}
            If File.Exists(f) Then File.Delete(f)
        Next
        Dim dbManager As New DatabaseManager()
    End Sub

    Public Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    Public Function Start(exe As String, args As String, port As Integer) As Process
        Dim p = Process.Start(New ProcessStartInfo("mono", $"""{Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe)}"" {args}") With {.UseShellExecute = False})
        processes.Add(p)
        For i = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", port)
                    Return p
                End Using
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        Throw New InvalidOperationException(exe & " did not start")
    End Function

    ''' <summary>
    ''' The Modbus slave rereads this file for every request.
    ''' </summary>
    Public Sub SetRegisters(ParamArray lines As String())
        File.WriteAllLines(RegisterFile, lines)
    End Sub

    ''' <summary>
    ''' Empties every table, children first, so each test starts from a bare database.
    ''' </summary>
    Public Sub ClearTables()
        For Each table In {"vtable", "rptable", "ptable", "dtable", "pttable", "dttable", "gtable"}
            Using conn As New Data.SqlClient.SqlConnection(DbAppConStg), cmd As New Data.SqlClient.SqlCommand("DELETE FROM " & table, conn)
                conn.Open()
                cmd.ExecuteNonQuery()
            End Using
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p In processes
            If Not p.HasExited Then p.Kill()
        Next
    End Sub
End Class

<CollectionDefinition("StandIns")>
Public Class StandInsCollection
    Implements ICollectionFixture(Of StandIns)
End Class
