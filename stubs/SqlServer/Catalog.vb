' Part of the SQL Server stand-in: the server's list of databases, kept in master.db (a SQLite
' file whose table "databases" is what sys.databases shows), so it survives a restart.
Imports Mono.Data.Sqlite

Public Class Catalog
    Private ReadOnly lockObj As New Object()

    Public ReadOnly Property MasterPath As String

    Public Sub New(dataFolder As String)
        Directory.CreateDirectory(dataFolder)
        MasterPath = Path.Combine(dataFolder, "master.db")
        Using conn = Open(MasterPath)
            Exec(conn, "CREATE TABLE IF NOT EXISTS databases (name TEXT PRIMARY KEY COLLATE NOCASE, filename TEXT NOT NULL, logfile TEXT NOT NULL)")
        End Using
    End Sub

    Public Shared Function Open(file As String) As SqliteConnection
        Dim conn As New SqliteConnection("Data Source=" & file & ";Version=3;")
        conn.Open()
        Exec(conn, "PRAGMA foreign_keys = ON; PRAGMA busy_timeout = 10000;")
        Return conn
    End Function

    Private Shared Sub Exec(conn As SqliteConnection, sql As String, ParamArray values As Object())
        Using cmd As New SqliteCommand(sql, conn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' The data file of a registered database, or Nothing. "master" is the catalog itself.
    ''' </summary>
    Public Function DataFile(name As String) As String
        If String.Equals(name, "master", StringComparison.OrdinalIgnoreCase) OrElse String.IsNullOrEmpty(name) Then Return MasterPath
        SyncLock lockObj
            Using conn = Open(MasterPath), cmd As New SqliteCommand("SELECT filename FROM databases WHERE name = @p0", conn)
                cmd.Parameters.AddWithValue("@p0", name)
                Return TryCast(cmd.ExecuteScalar(), String)
            End Using
        End SyncLock
    End Function

    ''' <summary>
    ''' CREATE DATABASE name ON (NAME = logical, FILENAME = file): a new SQLite file, and the log
    ''' file that SQL Server would make beside it.
    ''' </summary>
    Public Sub Create(name As String, logicalName As String, file As String)
        SyncLock lockObj
            If DataFile(name) IsNot Nothing Then Throw New SqlError(1801, $"Database '{name}' already exists. Choose a different database name.")
            If IO.File.Exists(file) Then Throw New SqlError(5170, $"Cannot create file '{file}' because it already exists.")
            Dim logFile = Path.Combine(Path.GetDirectoryName(file), If(logicalName, name) & "_log.ldf")
            Open(file).Dispose()
            IO.File.WriteAllBytes(logFile, New Byte() {})
            Using conn = Open(MasterPath)
                Exec(conn, "INSERT INTO databases (name, filename, logfile) VALUES (@p0, @p1, @p2)", name, file, logFile)
            End Using
        End SyncLock
    End Sub

    ''' <summary>
    ''' CREATE DATABASE ... FOR ATTACH: every file named must exist.
    ''' </summary>
    Public Sub Attach(name As String, files As IList(Of String))
        SyncLock lockObj
            If DataFile(name) IsNot Nothing Then Throw New SqlError(1801, $"Database '{name}' already exists. Choose a different database name.")
            For Each f In files
                If Not IO.File.Exists(f) Then Throw New SqlError(5120, $"Unable to open the physical file ""{f}"". Operating system error 2: ""2(The system cannot find the file specified.)"".")
            Next
            Using conn = Open(MasterPath)
                Exec(conn, "INSERT INTO databases (name, filename, logfile) VALUES (@p0, @p1, @p2)", name, files(0), If(files.Count > 1, files(1), ""))
            End Using
        End SyncLock
    End Sub

    Public Sub Detach(name As String)
        SyncLock lockObj
            If DataFile(name) Is Nothing Then Throw New SqlError(15010, $"The database '{name}' does not exist. Supply a valid database name.")
            Using conn = Open(MasterPath)
                Exec(conn, "DELETE FROM databases WHERE name = @p0", name)
            End Using
        End SyncLock
    End Sub
End Class

''' <summary>
''' An error reported to the client as a TDS ERROR token with SQL Server's number for it.
''' </summary>
Public Class SqlError
    Inherits Exception

    Public ReadOnly Property Number As Integer

    Public Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class
