''' <summary>
''' Stations (dtable). d_name is unique, so a repeated name makes Add return 0 and Update False;
''' Delete is refused while vtable rows reference the station.
''' </summary>
Public Class Ssql

    ''' <summary>
    ''' Per the class note, a d_name already in dtable makes this 0, and callers read that 0 as a
    ''' name clash.
    ''' </summary>
    Public Function Add(d_g_id As Integer, d_dt_id As Integer, d_name As String, d_dis As String, d_add As Integer, d_bswap As Integer) As Integer
        Return InsertReturningId("INSERT INTO dtable (d_g_id, d_dt_id, d_name, d_dis, d_add, d_bswap) VALUES (@g_id, @dt_id, @name, @dis, @add, @bswap)",
                                 "@g_id", d_g_id, "@dt_id", d_dt_id, "@name", d_name, "@dis", d_dis, "@add", d_add, "@bswap", d_bswap)
    End Function

    ''' <summary>
    ''' True only when a row with d_id was changed, so a missing id also gives False, not just a
    ''' repeated name.
    ''' </summary>
    Public Function Update(d_id As Long, d_g_id As Integer, d_dt_id As Integer, d_name As String, d_dis As String, d_add As Integer, d_bswap As Integer) As Boolean
        Return Execute("UPDATE dtable SET d_g_id=@g_id, d_dt_id=@dt_id, d_name=@name, d_dis=@dis, d_add=@add, d_bswap=@bswap WHERE d_id=@id",
                       "@id", d_id, "@g_id", d_g_id, "@dt_id", d_dt_id, "@name", d_name, "@dis", d_dis, "@add", d_add, "@bswap", d_bswap) > 0
    End Function

    ''' <summary>
    ''' False both when no row has d_id and when vtable rows still reference the station.
    ''' </summary>
    Public Function Delete(d_id As Long) As Boolean
        Return Execute("DELETE FROM dtable WHERE d_id=@id", "@id", d_id) > 0
    End Function

    Public Function FetchAll() As DataTable
        Return FetchTable("SELECT * FROM dtable ORDER BY d_id")
    End Function

    Public Function FetchById(d_id As Long) As DataRow
        Return FetchRow("SELECT * FROM dtable WHERE d_id=@id", "@id", d_id)
    End Function

    ''' <summary>
    ''' ucStationPara uses this to reach every station of a deleted parameter's type, so the
    ''' parameter's tag can be removed from each of them.
    ''' </summary>
    Public Function FetchByDeviceTypeId(d_dt_id As Long) As DataTable
        Return FetchTable("SELECT * FROM dtable WHERE d_dt_id=@dt_id ORDER BY d_id", "@dt_id", d_dt_id)
    End Function

End Class
