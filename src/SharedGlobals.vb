Imports System.IO

''' <summary>
''' Folders and database names shared by the designer and the run-time station. Every folder sits
''' beside the program and is created the first time the module is used.
''' </summary>
Public Module SharedGlobals
    Public ReadOnly ScreensFolder As String = EnsureFolder("Screens")
    Public ReadOnly HeaderLogo As String = EnsureFolder("HeaderLogo")
    Public ReadOnly ReportLoc As String = EnsureFolder("Reports")
    Public ReadOnly ReportSampleLoc As String = EnsureFolder("ReportSamples")

    Public ReadOnly DbName As String = "ScadaDB"
    Public ReadOnly Dbfolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Database")
    Public ReadOnly DbFileNameLoc As String = Path.Combine(Dbfolder, DbName & ".mdf")
    Public ReadOnly DbLogFileNameLoc As String = Path.Combine(Dbfolder, DbName & "_log.ldf")

    ''' <summary>
    ''' Server and login without a database; the setting DbConnection points them at the server.
    ''' </summary>
    Private ReadOnly Property DbServerConStg As String
        Get
            Return AppSettingsManager.GetValue("DbConnection", "Data Source=127.0.0.1,1433;User ID=sa;Password=scada")
        End Get
    End Property

    Public ReadOnly Property DbMasConStg As String
        Get
            Return DbServerConStg & ";Initial Catalog=master"
        End Get
    End Property

    Public ReadOnly Property DbAppConStg As String
        Get
            Return DbServerConStg & ";Initial Catalog=" & DbName
        End Get
    End Property

    Private Function EnsureFolder(name As String) As String
        Dim folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name)
        If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
        Return folder
    End Function
End Module
