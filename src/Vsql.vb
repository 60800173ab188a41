''' <summary>
''' Logged values (vtable): one row per tag and logging time, with its quality.
''' </summary>
Public Class Vsql

    Public Function Add(v_d_id As Long, v_p_id As Long, v_pt_id As Long, v_tag As String, v_value As Object, v_quality As String, v_time As DateTime) As Integer
        Return InsertReturningId("INSERT INTO vtable (v_d_id, v_p_id, v_pt_id, v_tag, v_value, v_quality, v_time) VALUES (@d_id, @p_id, @pt_id, @tag, @value, @quality, @time)",
                                 "@d_id", v_d_id, "@p_id", v_p_id, "@pt_id", v_pt_id, "@tag", v_tag, "@value", v_value, "@quality", v_quality, "@time", v_time)
    End Function

    ''' <summary>
    ''' One station's values of one parameter type from fromTime to toTime, both included, oldest
    ''' first.
    ''' </summary>
    Public Function FetchByDeviceParaID(v_d_id As Long, v_pt_id As Long, fromTime As DateTime, toTime As DateTime) As DataTable
        Return FetchTable("SELECT * FROM vtable WHERE v_d_id=@d_id AND v_pt_id=@pt_id AND v_time >= @from AND v_time <= @to ORDER BY v_time",
                          "@d_id", v_d_id, "@pt_id", v_pt_id, "@from", fromTime, "@to", toTime)
    End Function

    Public Function FetchByDevice(v_d_id As Long, fromTime As DateTime, toTime As DateTime) As DataTable
        Return FetchTable("SELECT * FROM vtable WHERE v_d_id=@d_id AND v_time >= @from AND v_time <= @to ORDER BY v_time",
                          "@d_id", v_d_id, "@from", fromTime, "@to", toTime)
    End Function

    ''' <summary>
    ''' The newest row of each of the station's tags.
    ''' </summary>
    Public Function FetchLatestByDevice(v_d_id As Long) As DataTable
        Return FetchTable("SELECT v.* FROM vtable v WHERE v.v_d_id=@d_id AND v.v_id = " &
                          "(SELECT MAX(x.v_id) FROM vtable x WHERE x.v_d_id = v.v_d_id AND x.v_p_id = v.v_p_id) ORDER BY v.v_tag", "@d_id", v_d_id)
    End Function

    ''' <summary>
    ''' The value a tag had the given hours, days, months and years ago: the newest row logged at
    ''' or before that moment, or Nothing when there is none.
    ''' </summary>
    Public Function GetValueHistory(v_tag As String, hours As Integer, days As Integer, months As Integer, years As Integer) As Object
        Dim atTime As DateTime = DateTime.Now.AddHours(-hours).AddDays(-days).AddMonths(-months).AddYears(-years)
        Dim row = FetchRow("SELECT TOP 1 v_value FROM vtable WHERE v_tag=@tag AND v_time <= @time ORDER BY v_time DESC",
                           "@tag", v_tag, "@time", atTime)
        If row Is Nothing OrElse IsDBNull(row("v_value")) Then Return Nothing
        Return row("v_value")
    End Function
End Class
