' Stand-in for SQL Server, which cannot be had on these machines: a small TDS server on
' 127.0.0.1 that answers what the managed SqlClient sends (PRELOGIN, LOGIN7, SQL batches and
' RPC sp_executesql) and hands the SQL on to SQLite, one SQLite file per database at the path
' that CREATE DATABASE names. Only the T-SQL that the Scada program sends is translated.
'
' Usage: mono SqlServerStandIn.exe PORT [DATA_FOLDER]
' DATA_FOLDER keeps master.db, the list of databases (what sys.databases shows), across restarts.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module Program

    Public Function Main(args As String()) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: SqlServerStandIn.exe PORT [DATA_FOLDER]")
            Return 2
        End If
        Dim port = Integer.Parse(args(0))
        Dim dataFolder = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
        Dim catalog As New Catalog(dataFolder)

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine($"SQL Server stand-in listening on 127.0.0.1:{port}, data in {dataFolder}")
        Do
            Dim client = listener.AcceptTcpClient()
            Dim session As New TdsSession(client, catalog)
            Dim t As New Thread(AddressOf session.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Function
End Module
