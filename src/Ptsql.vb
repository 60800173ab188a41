''' <summary>
''' Parameter types (pttable). pt_name and pt_key are each unique; Delete is refused while ptable
''' or vtable rows reference the type.
''' </summary>
Public Class Ptsql

    Public Function Add(pt_name As String, pt_key As String) As Integer
        Return InsertReturningId("INSERT INTO pttable (pt_name, pt_key) VALUES (@name, @key)", "@name", pt_name, "@key", pt_key)
    End Function

    Public Function Update(pt_id As Long, pt_name As String, pt_key As String) As Boolean
        Return Execute("UPDATE pttable SET pt_name=@name, pt_key=@key WHERE pt_id=@id", "@id", pt_id, "@name", pt_name, "@key", pt_key) > 0
    End Function

    Public Function Delete(pt_id As Long) As Boolean
        Return Execute("DELETE FROM pttable WHERE pt_id=@id", "@id", pt_id) > 0
    End Function

    Public Function FetchAll() As DataTable
        Return FetchTable("SELECT * FROM pttable ORDER BY pt_id")
    End Function

    Public Function FetchById(pt_id As Long) As DataRow
        Return FetchRow("SELECT * FROM pttable WHERE pt_id=@id", "@id", pt_id)
    End Function
End Class
