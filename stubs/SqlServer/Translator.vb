' Part of the SQL Server stand-in: turns the T-SQL that the Scada program sends into SQLite.
' Only what the program's own statements use is translated.

Public Module Translator
    Public Const SqliteNow As String = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"

    ''' <summary>
    ''' Splits a batch at the semicolons that stand outside quotes and brackets.
    ''' </summary>
    Public Function SplitStatements(sql As String) As List(Of String)
        Dim result As New List(Of String)
        Dim current As New StringBuilder()
        Dim quote As Char = Nothing
        For Each c In sql
            If quote <> Nothing Then
                If c = quote Then quote = Nothing
            ElseIf c = "'"c OrElse c = """"c Then
                quote = c
            ElseIf c = "["c Then
                quote = "]"c
            ElseIf c = ";"c Then
                If current.ToString().Trim() <> "" Then result.Add(current.ToString().Trim())
                current.Clear()
                Continue For
            End If
            current.Append(c)
        Next
        If current.ToString().Trim() <> "" Then result.Add(current.ToString().Trim())
        Return result
    End Function

    ''' <summary>
    ''' One statement in SQLite. An IDENTITY column becomes SQLite's INTEGER PRIMARY KEY, and its
    ''' declared type is handed back in identityTypes so results can still carry it.
    ''' </summary>
    Public Function Translate(statement As String, identityTypes As Dictionary(Of String, String)) As String
        Dim s = statement
        s = Regex.Replace(s, "OBJECT_ID\('(?:dbo\.)?(\w+)'\s*,\s*'U'\)", "(SELECT name FROM sqlite_master WHERE type='table' AND name='$1')", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "OBJECT_ID\('(?:dbo\.)?(\w+)'\)", "'$1'", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\bsys\.indexes\b", "(SELECT name, tbl_name AS object_id FROM sqlite_master WHERE type='index')", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\bsys\.databases\b", "databases", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\[([^\]]*)\]", """$1""")
        s = Regex.Replace(s, "\bdbo\.", "", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\bN'", "'")
        s = Regex.Replace(s, "(\w+)\s+((?:BIG)?INT)\s+IDENTITY\s*\(\s*1\s*,\s*1\s*\)\s+PRIMARY\s+KEY",
                          Function(m)
                              identityTypes(m.Groups(1).Value) = m.Groups(2).Value.ToUpperInvariant()
                              Return m.Groups(1).Value & " INTEGER PRIMARY KEY AUTOINCREMENT"
                          End Function, RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\(\s*MAX\s*\)", "", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "DEFAULT\s+GETDATE\(\)", "DEFAULT (" & SqliteNow & ")", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "GETDATE\(\)", SqliteNow, RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "SCOPE_IDENTITY\(\)", "last_insert_rowid()", RegexOptions.IgnoreCase)
        ' SQL Server takes a table constraint without the comma before it; SQLite does not.
        s = Regex.Replace(s, "([^,(\s])\s*\bCONSTRAINT\b", "$1, CONSTRAINT", RegexOptions.IgnoreCase)
        ' + beside a string literal is concatenation.
        s = Regex.Replace(s, "'\s*\+", "' ||")
        s = Regex.Replace(s, "\+\s*'", "|| '")
        Dim top = Regex.Match(s, "^SELECT\s+TOP\s*\(?\s*(\d+)\s*\)?\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If top.Success Then s = "SELECT " & top.Groups(2).Value & " LIMIT " & top.Groups(1).Value
        Return s
    End Function
End Module
