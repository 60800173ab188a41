''' <summary>
''' Station parameters (ptable): one register of a station type, read as p_type from p_add and
''' scaled as value * p_m + p_c. The pair (p_dt_id, p_key) is unique.
''' </summary>
Public Class Psql

    Public Function Add(p_dt_id As Integer, p_mr_t As Integer, p_pt_id As Integer, p_name As String, p_key As String, p_type As String, p_add As Integer, p_m As Double, p_c As Double) As Integer
        Return InsertReturningId("INSERT INTO ptable (p_dt_id, p_mr_t, p_pt_id, p_name, p_key, p_type, p_add, p_m, p_c) VALUES (@dt_id, @mr_t, @pt_id, @name, @key, @type, @add, @m, @c)",
                                 "@dt_id", p_dt_id, "@mr_t", p_mr_t, "@pt_id", p_pt_id, "@name", p_name, "@key", p_key, "@type", p_type, "@add", p_add, "@m", p_m, "@c", p_c)
    End Function

    Public Function Update(p_id As Long, p_dt_id As Integer, p_mr_t As Integer, p_pt_id As Integer, p_name As String, p_key As String, p_type As String, p_add As Integer, p_m As Double, p_c As Double) As Boolean
        Return Execute("UPDATE ptable SET p_dt_id=@dt_id, p_mr_t=@mr_t, p_pt_id=@pt_id, p_name=@name, p_key=@key, p_type=@type, p_add=@add, p_m=@m, p_c=@c WHERE p_id=@id",
                       "@id", p_id, "@dt_id", p_dt_id, "@mr_t", p_mr_t, "@pt_id", p_pt_id, "@name", p_name, "@key", p_key, "@type", p_type, "@add", p_add, "@m", p_m, "@c", p_c) > 0
    End Function

    ''' <summary>
    ''' Carries a parameter type's new name and key to every station parameter of that type.
    ''' True unless the update fails; a type that no parameter uses changes nothing and is True.
    ''' </summary>
    Public Function UpdateByPtid(p_pt_id As Long, p_name As String, p_key As String) As Boolean
        Return Execute("UPDATE ptable SET p_name=@name, p_key=@key WHERE p_pt_id=@pt_id", "@pt_id", p_pt_id, "@name", p_name, "@key", p_key) >= 0
    End Function

    Public Function Delete(p_id As Long) As Boolean
        Return Execute("DELETE FROM ptable WHERE p_id=@id", "@id", p_id) > 0
    End Function

    Public Function FetchAll() As DataTable
        Return FetchTable("SELECT * FROM ptable ORDER BY p_id")
    End Function

    Public Function FetchById(p_id As Long) As DataRow
        Return FetchRow("SELECT * FROM ptable WHERE p_id=@id", "@id", p_id)
    End Function

    Public Function FetchBySystemPara(p_pt_id As Long) As DataTable
        Return FetchTable("SELECT * FROM ptable WHERE p_pt_id=@pt_id ORDER BY p_id", "@pt_id", p_pt_id)
    End Function
End Class
