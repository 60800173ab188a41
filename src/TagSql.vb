''' <summary>
''' The configured tags: each station (dtable) joined with every parameter (ptable) of its station
''' type, named sys_tag = d_name + '.' + p_key.
''' </summary>
Public Class TagSql
    ''' <summary>
    ''' The inner join yields no rows for a station whose type has no parameters. sys_tag joins two
    ''' names, so station P1 with key Flow gives P1.Flow.
    ''' </summary>
    Private Const TagSelect As String =
        "SELECT d.d_id, d.d_g_id, d.d_name, d.d_dis, d.d_add, p.p_id, p.p_pt_id, p.p_mr_t, p.p_key, p.p_name, p.p_type, p.p_add, p.p_m, p.p_c, " &
        "d.d_name + '.' + p.p_key AS sys_tag FROM dtable d INNER JOIN ptable p ON p.p_dt_id = d.d_dt_id"

    Public Function FetchAllTags() As DataTable
        Return FetchTable(TagSelect & " ORDER BY d.d_name, p.p_key")
    End Function

    ''' <summary>
    ''' ucStationList reads this before deleting a station, because after the delete the join finds
    ''' nothing to name the tags to remove.
    ''' </summary>
    Public Function FetchDeviceTags(d_id As Long) As DataTable
        Return FetchTable(TagSelect & " WHERE d.d_id=@id ORDER BY p.p_key", "@id", d_id)
    End Function

    Public Function FetchSysParaTags(p_pt_id As Long) As DataTable
        Return FetchTable(TagSelect & " WHERE p.p_pt_id=@pt_id ORDER BY d.d_name", "@pt_id", p_pt_id)
    End Function

    Public Function FetchGatewayTags(d_g_id As Long) As DataTable
        Return FetchTable(TagSelect & " WHERE d.d_g_id=@g_id ORDER BY d.d_name, p.p_key", "@g_id", d_g_id)
    End Function
End Class
