' Creates the SQL Server database and its application tables, and can be run on every launch
' because each step first checks what already exists. EnsureDbExists uses the DbMasConStg
' connection to create or attach the database named DbName. Every other Ensure method opens its
' own DbAppConStg connection, checks for one object and issues CREATE only when that object is
' missing. EnsureAllTables runs the steps in foreign-key order and stops at the first one that
' reports False. No step throws: each catches its exception, writes it to the console and returns
' False.
Imports System.Data.SqlClient
Public Class CreateTable
    ''' <summary>
    ''' FileExist says whether the data file at DbFileNameLoc is already on disk. Together with the
    ''' sys.databases lookup it picks one of three outcomes: registered (do nothing), unregistered
    ''' with no file (create), or unregistered with a file (attach).
    ''' </summary>
    Public Function EnsureDbExists(FileExist As Boolean) As Boolean
        Try

            ' Check if database already registered in SQL
            Dim dbExists As Boolean = False
            Using connMaster As New SqlConnection(DbMasConStg)
                connMaster.Open()
                Dim checkSql As String =
                        "SELECT COUNT(*) FROM sys.databases WHERE name = @n"
                Using cmd As New SqlCommand(checkSql, connMaster)
                    cmd.Parameters.AddWithValue("@n", DbName)
                    ' Database names are unique on a server, so COUNT(*) is 0 or 1. The name is
                    ' passed as a parameter here, whereas the DDL below must build identifiers and
                    ' file paths into the text.
                    dbExists = Convert.ToInt32(cmd.ExecuteScalar()) = 1
                End Using
            End Using
            ' If not registered AND file doesn't exist — create fresh
            If Not dbExists And Not FileExist Then
                Using connMaster As New SqlConnection(DbMasConStg)
                    connMaster.Open()
                    ' Escaping doubles the closing character. A name a]b becomes [a]]b] and a path
                    ' C:\x'y.mdf becomes 'C:\x''y.mdf', so the text cannot end the bracket or
                    ' quote early. Only the data file is given; with no LOG ON clause the server
                    ' creates the log file itself.
                    Dim createSql As String =
                            "CREATE DATABASE [" & Replace(DbName, "]", "]]") & "] ON " &
                            "(NAME = N'" & Replace(DbName, "'", "''") & "', " &
                            "FILENAME = '" & Replace(DbFileNameLoc, "'", "''") & "')"
                    Using cmd As New SqlCommand(createSql, connMaster)
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            End If

            ' If not registered BUT file exists — attach it
            If Not dbExists And FileExist Then
                Using connMaster As New SqlConnection(DbMasConStg)
                    connMaster.Open()
                    ' FOR ATTACH registers files that already exist instead of creating new ones,
                    ' so both the data file and the log file at DbLogFileNameLoc are listed.
                    Dim attachSql As String =
                            "CREATE DATABASE [" & Replace(DbName, "]", "]]") & "] ON " &
                            "(FILENAME = '" & Replace(DbFileNameLoc, "'", "''") & "'), " &
                            "(FILENAME = '" & Replace(DbLogFileNameLoc, "'", "''") & "') " &
                            "FOR ATTACH;"
                    Using cmd As New SqlCommand(attachSql, connMaster)
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            End If

                ' This is also reached when the database was already registered; in that case
                ' FileExist is ignored and no statement runs.
                Return True
        Catch ex As Exception
            ' Any failure ends here, whether the connection is refused or a CREATE is rejected.
            ' EnsureAllTables then skips every table step.
            Console.WriteLine("Error creating gtable: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' g_ip and g_name are each UNIQUE, so a row that repeats either value is rejected; Gsql.Add
    ''' reports this as 0 and Gsql.Update as False. dtable references g_id, so this table must exist
    ''' before EnsureDTableExists runs.
    ''' </summary>
    Public Function EnsureGTableExists() As Boolean
        Try

            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                ' check ว่า gtable มีใน database แล้วหรือยัง
                Dim exists As Boolean = False
                Using cmd As New SqlCommand(
                "SELECT CASE WHEN OBJECT_ID('dbo.gtable', 'U') IS NOT NULL THEN 1 ELSE 0 END", conn)
                    ' OBJECT_ID with type 'U' matches only a user table, so the probe yields 1 or
                    ' 0. Only existence is checked: an existing table keeps its columns even if
                    ' they differ from the definition below.
                    exists = Convert.ToInt32(cmd.ExecuteScalar()) = 1
                End Using

                ' ถ้ายังไม่มี → สร้าง table
                If Not exists Then
                    ' VARCHAR(45) fits the longest textual IPv6 form. g_x, g_y and g_time have
                    ' defaults, so an insert needs only name, ip, port and reftime, which is
                    ' exactly what Gsql.Add supplies.
                    Dim sql As String =
                        "CREATE TABLE dbo.gtable (" &
                        "g_id BIGINT IDENTITY(1,1) PRIMARY KEY," &
                        "g_name NVARCHAR(50) NOT NULL," &
                        "g_ip VARCHAR(45) NOT NULL," &
                        "g_port INT NOT NULL," &
                        "g_reftime INT NOT NULL," &
                        "g_x INT NOT NULL DEFAULT 0," &
                        "g_y INT NOT NULL DEFAULT 0," &
                        "g_time DATETIME NOT NULL DEFAULT GETDATE()," &
                           "CONSTRAINT UQ_gtable_ip UNIQUE (g_ip)," &
                           "CONSTRAINT UQ_gtable_name UNIQUE (g_name))"
                    Using cmd As New SqlCommand(sql, conn)
                        cmd.ExecuteNonQuery()
                    End Using
                End If
                Return True
            End Using

        Catch ex As Exception
            Console.WriteLine("Error creating gtable: " & ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' dtable and ptable both reference dt_id, so this must run before EnsureDTableExists and
    ''' EnsurePTableExists. For the same reason, Dtsql.Delete fails on a row that either of them
    ''' still references.
    ''' </summary>
    Public Function EnsureDtTableExists() As Boolean
        Try

            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                ' check ว่า dtTable มีใน database แล้วหรือยัง
                Dim exists As Boolean = False
                Using cmd As New SqlCommand(
                "SELECT CASE WHEN OBJECT_ID('dbo.dttable', 'U') IS NOT NULL THEN 1 ELSE 0 END", conn)
                    exists = Convert.ToInt32(cmd.ExecuteScalar()) = 1
                End Using

                ' ถ้ายังไม่มี → สร้าง table
                If Not exists Then
                    Dim sql As String =
                        "CREATE TABLE dbo.dttable (" &
                        "dt_id BIGINT IDENTITY(1,1) PRIMARY KEY," &
                        "dt_name NVARCHAR(50) NOT NULL," &
                         "dt_time DATETIME NOT NULL DEFAULT GETDATE()" &
                           "CONSTRAINT UQ_dttable_name UNIQUE (dt_name))"
                    Using cmd As New SqlCommand(sql, conn)
                        cmd.ExecuteNonQuery()
                    End Using
                End If
                Return True
            End Using
        Catch ex As Exception
            Console.WriteLine("Error creating dttable: " & ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Each dtable row points to one gtable row (d_g_id) and one dttable row (d_dt_id) through
    ''' foreign keys. Both parent tables must therefore exist when this CREATE runs, or it fails and
    ''' returns False. d_name is unique across the whole table, not per parent.
    ''' </summary>
    Public Function EnsureDTableExists() As Boolean
        Try

            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                ' check ว่า dtable มีใน database แล้วหรือยัง
                Dim exists As Boolean = False
                Using cmd As New SqlCommand(
                "SELECT CASE WHEN OBJECT_ID('dbo.dtable', 'U') IS NOT NULL THEN 1 ELSE 0 END", conn)
                    exists = Convert.ToInt32(cmd.ExecuteScalar()) = 1
                End Using

                ' ถ้ายังไม่มี → สร้าง table
                If Not exists Then
                    ' d_dis, d_add and d_bswap have no defaults, so every insert must supply them.
                    ' d_x, d_y and d_time default to 0, 0 and the current server time.
                    Dim sql As String =
                        "CREATE TABLE dbo.dtable (" &
                        "d_id BIGINT IDENTITY(1,1) PRIMARY KEY," &
                        "d_g_id BIGINT NOT NULL," &
                        "d_dt_id BIGINT NOT NULL," &
                        "d_name NVARCHAR(50) NOT NULL," &
                        "d_dis NVARCHAR(100) NOT NULL," &
                        "d_add INT NOT NULL," &
                        "d_bswap INT NOT NULL," &
                        "d_x INT NOT NULL DEFAULT 0," &
                        "d_y INT NOT NULL DEFAULT 0," &
                        "d_time DATETIME NOT NULL DEFAULT GETDATE()," &
                            "CONSTRAINT FK_dtable_gtable FOREIGN KEY (d_g_id) REFERENCES dbo.gtable(g_id)," &
                             "CONSTRAINT FK_dtable_dttable FOREIGN KEY (d_dt_id) REFERENCES dbo.dttable(dt_id)," &
                           "CONSTRAINT UQ_dtable_name UNIQUE (d_name))"
                    Using cmd As New SqlCommand(sql, conn)
                        cmd.ExecuteNonQuery()
                    End Using
                End If
                Return True
            End Using

        Catch ex As Exception
            Console.WriteLine("Error creating dtable: " & ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' pttable has no foreign keys of its own, but ptable and vtable both reference pt_id, so it
    ''' must come before them. pt_key and pt_name are each unique on their own.
    ''' </summary>
    Public Function EnsurePtTableExists() As Boolean
        Try

            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()


                ' check ว่า pttable มีใน database แล้วหรือยัง
                Dim exists As Boolean = False
                Using cmd As New SqlCommand(
                "SELECT CASE WHEN OBJECT_ID('dbo.pttable', 'U') IS NOT NULL THEN 1 ELSE 0 END", conn)
                    exists = Convert.ToInt32(cmd.ExecuteScalar()) = 1
                End Using

                ' ถ้ายังไม่มี → สร้าง table
                If Not exists Then
                    Dim sql As String =
                        "CREATE TABLE dbo.pttable (" &
                        "pt_id BIGINT IDENTITY(1,1) PRIMARY KEY," &
                        "pt_name NVARCHAR(100) NOT NULL," &
                        "pt_key NVARCHAR(50) NOT NULL," &
                        "pt_time DATETIME NOT NULL DEFAULT GETDATE()," &
                           "CONSTRAINT UQ_pttable_key UNIQUE (pt_key)," &
                           "CONSTRAINT UQ_pttable_name UNIQUE (pt_name))"
                    Using cmd As New SqlCommand(sql, conn)
                        cmd.ExecuteNonQuery()
                    End Using
                End If
                Return True
            End Using

        Catch ex As Exception
            Console.WriteLine("Error creating pttable: " & ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' ptable references dttable and pttable. The composite UNIQUE (p_dt_id, p_key) makes keys
    ''' unique per dttable row: (1, 'A') and (2, 'A') can coexist, but a second (1, 'A') is
    ''' rejected.
    ''' </summary>
    Public Function EnsurePTableExists() As Boolean
        Try

            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                ' check ว่า ptable มีใน database แล้วหรือยัง
                Dim exists As Boolean = False
                Using cmd As New SqlCommand(
                "SELECT CASE WHEN OBJECT_ID('dbo.ptable', 'U') IS NOT NULL THEN 1 ELSE 0 END", conn)
                    exists = Convert.ToInt32(cmd.ExecuteScalar()) = 1
                End Using

                ' ถ้ายังไม่มี → สร้าง table
                If Not exists Then
                    Dim sql As String =
                        "CREATE TABLE dbo.ptable (" &
                        "p_id BIGINT IDENTITY(1,1) PRIMARY KEY," &
                        "p_dt_id BIGINT NOT NULL," &
                        "p_mr_t BIGINT NOT NULL," &
                        "p_pt_id BIGINT NOT NULL," &
                        "p_key NVARCHAR(50) NOT NULL," &
                        "p_name NVARCHAR(50) NOT NULL," &
                        "p_type NVARCHAR(50) NOT NULL," &
                        "p_add INT NOT NULL," &
                        "p_m FLOAT NOT NULL," &
                        "p_c FLOAT NOT NULL," &
                        "p_time DATETIME NOT NULL DEFAULT GETDATE()," &
                            "CONSTRAINT FK_ptable_dttable FOREIGN KEY (p_dt_id) REFERENCES dbo.dttable(dt_id)," &
                            "CONSTRAINT FK_ptable_pttable FOREIGN KEY (p_pt_id) REFERENCES dbo.pttable(pt_id)," &
                          "CONSTRAINT UQ_ptable_dt_id_key UNIQUE (p_dt_id, p_key))"
                    Using cmd As New SqlCommand(sql, conn)
                        cmd.ExecuteNonQuery()
                    End Using
                End If
                Return True
            End Using
        Catch ex As Exception
            Console.WriteLine("Error creating ptable: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' vtable is last in the chain and references dtable, ptable and pttable. It also maintains
    ''' three indexes. Those index checks run whether or not the table was just created, so an
    ''' existing vtable that lacks them gains them on the next run.
    ''' </summary>
    Public Function EnsureVTableExists() As Boolean
        Try

            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
            ' check ว่า vtable มีใน database แล้วหรือยัง
            Dim exists As Boolean = False
                Using cmdCheck As New SqlCommand(
                "SELECT CASE WHEN OBJECT_ID('dbo.vtable', 'U') IS NOT NULL THEN 1 ELSE 0 END", conn)
                    exists = Convert.ToInt32(cmdCheck.ExecuteScalar()) = 1
                End Using

            ' ถ้ายังไม่มี → สร้าง table
            If Not exists Then
                Dim sqlCreate As String =
                        "CREATE TABLE dbo.vtable (" &
                        "v_id BIGINT IDENTITY(1,1) PRIMARY KEY," &
                        "v_d_id BIGINT NOT NULL," &
                        "v_p_id BIGINT NOT NULL," &
                        "v_pt_id BIGINT NOT NULL," &
                        "v_tag NVARCHAR(100) NOT NULL," &
                        "v_value FLOAT NULL," &
                        "v_quality NVARCHAR(20) NOT NULL DEFAULT 'GOOD'," &
                        "v_time DATETIME NOT NULL DEFAULT GETDATE()," &
                        "CONSTRAINT FK_vtable_dtable FOREIGN KEY (v_d_id) REFERENCES dbo.dtable(d_id)," &
                        "CONSTRAINT FK_vtable_ptable FOREIGN KEY (v_p_id) REFERENCES dbo.ptable(p_id)," &
                        "CONSTRAINT FK_vtable_pttable FOREIGN KEY (v_pt_id) REFERENCES dbo.pttable(pt_id))"

                Using cmdCreate As New SqlCommand(sqlCreate, conn)
                    cmdCreate.ExecuteNonQuery()
                End Using
            End If

            ' สร้าง indexes
            ' Index 1: v_d_id + v_pt_id + v_time
            Dim idx1Exists As Boolean = False
                ' Each index is looked up by name and limited to vtable's object_id, so an index
                ' with the same name on another table does not count. An index found under that
                ' name is left as it is, even if its columns differ.
                Using cmd1 As New SqlCommand(
                "SELECT CASE WHEN EXISTS (SELECT 1 FROM sys.indexes WHERE name = 'IX_vtable_v_d_pt_time' AND object_id = OBJECT_ID('dbo.vtable')) THEN 1 ELSE 0 END", conn)
                    idx1Exists = Convert.ToInt32(cmd1.ExecuteScalar()) = 1
                End Using
            If Not idx1Exists Then
                ' Column order matters here. A B-tree can seek only on its leading columns, so
                ' this index serves filters on v_d_id, or on v_d_id plus v_pt_id, optionally
                ' narrowed by a v_time range.
                Using cmd1 As New SqlCommand(
                    "CREATE INDEX IX_vtable_v_d_pt_time ON dbo.vtable (v_d_id, v_pt_id, v_time)", conn)
                    cmd1.ExecuteNonQuery()
                End Using
            End If

            ' Index 2: v_d_id + v_time
            Dim idx2Exists As Boolean = False
                Using cmd2 As New SqlCommand(
                "SELECT CASE WHEN EXISTS (SELECT 1 FROM sys.indexes WHERE name = 'IX_vtable_v_d_time' AND object_id = OBJECT_ID('dbo.vtable')) THEN 1 ELSE 0 END", conn)
                    idx2Exists = Convert.ToInt32(cmd2.ExecuteScalar()) = 1
                End Using
            If Not idx2Exists Then
                ' This index serves a v_d_id filter with a v_time range but no v_pt_id. The first
                ' index cannot narrow such a query past its v_d_id column.
                Using cmd2 As New SqlCommand(
                    "CREATE INDEX IX_vtable_v_d_time ON dbo.vtable (v_d_id, v_time)", conn)
                    cmd2.ExecuteNonQuery()
                End Using
            End If

            ' Index 3: v_quality
            Dim idx3Exists As Boolean = False
                Using cmd3 As New SqlCommand(
                "SELECT CASE WHEN EXISTS (SELECT 1 FROM sys.indexes WHERE name = 'IX_vtable_v_quality' AND object_id = OBJECT_ID('dbo.vtable')) THEN 1 ELSE 0 END", conn)
                    idx3Exists = Convert.ToInt32(cmd3.ExecuteScalar()) = 1
                End Using
            If Not idx3Exists Then
                Using cmd3 As New SqlCommand(
                    "CREATE INDEX IX_vtable_v_quality ON dbo.vtable (v_quality)", conn)
                    cmd3.ExecuteNonQuery()
                End Using
            End If
                ' True requires the table and all three indexes to be present or created without
                ' error. A failure on any index returns False, even if the table itself was
                ' created.
                Return True
            End Using
        Catch ex As Exception
            Console.WriteLine("Error creating vtable or indexes: " & ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' rp_id is INT rather than BIGINT as in the other tables. rp_runtime is NOT NULL with no
    ''' default, so every insert must supply it.
    ''' </summary>
    Public Function EnsureRPTableExists() As Boolean
        Try

            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                ' check ว่า rptable มีใน database แล้วหรือยัง
                Dim exists As Boolean = False
                Using cmd As New SqlCommand(
                "SELECT CASE WHEN OBJECT_ID('dbo.rptable', 'U') IS NOT NULL THEN 1 ELSE 0 END", conn)
                    exists = Convert.ToInt32(cmd.ExecuteScalar()) = 1
                End Using

                ' ถ้ายังไม่มี → สร้าง table
                If Not exists Then
                    Dim sql As String =
                        "CREATE TABLE dbo.rptable (" &
                        "rp_id INT IDENTITY(1,1) PRIMARY KEY," &
                        "rp_name NVARCHAR(200) NOT NULL," &
                        "rp_dis NVARCHAR(MAX) NULL," &
                        "rp_to NVARCHAR(MAX) NULL," &
                        "rp_cc NVARCHAR(MAX) NULL," &
                        "rp_bc NVARCHAR(MAX) NULL," &
                        "rp_type NVARCHAR(50) NOT NULL," &
                        "rp_month_no INT NOT NULL," &
                        "rp_day_no INT NOT NULL," &
                        "rp_hour_no INT NOT NULL," &
                        "rp_runtime DATETIME NOT NULL," &
                        "rp_time DATETIME NOT NULL DEFAULT GETDATE()," &
                         "CONSTRAINT UQ_rp_table_rp_name UNIQUE (rp_name))"
                    Using cmd As New SqlCommand(sql, conn)
                        cmd.ExecuteNonQuery()
                    End Using
                End If
                Return True
            End Using

        Catch ex As Exception
            Console.WriteLine("Error creating rp_table: " & ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The steps are chained with AndAlso, so once one returns False the rest are not called. For
    ''' example, a False from EnsureDtTableExists skips dtable, pttable, ptable, vtable and rptable,
    ''' and the method returns False.
    ''' </summary>
    Public Function EnsureAllTables(FileExist As Boolean) As Boolean
        Dim allTablesExist As Boolean = True


        ' The order follows the foreign keys: the database first, gtable and dttable before
        ' dtable, pttable before ptable, and those three before vtable. Reordering makes a CREATE
        ' reference a table that is not there yet.
        allTablesExist = allTablesExist AndAlso EnsureDbExists(FileExist)
        allTablesExist = allTablesExist AndAlso EnsureGTableExists()
        allTablesExist = allTablesExist AndAlso EnsureDtTableExists()
        allTablesExist = allTablesExist AndAlso EnsureDTableExists()
        allTablesExist = allTablesExist AndAlso EnsurePtTableExists()
        allTablesExist = allTablesExist AndAlso EnsurePTableExists()
        allTablesExist = allTablesExist AndAlso EnsureVTableExists()
        allTablesExist = allTablesExist AndAlso EnsureRPTableExists()
        Return allTablesExist
    End Function

End Class
