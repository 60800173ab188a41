''' <summary>
''' Excel reports mailed on a schedule (rptable). rp_name is unique; rp_runtime is the next time
''' the report is due, worked out by CalculateRuntime from its type and its month, day and hour.
''' </summary>
Public Class Rpsql

    Public Function Add(rp_name As String, rp_dis As String, rp_to As String, rp_cc As String, rp_bc As String, rp_type As String, rp_month_no As Integer, rp_day_no As Integer, rp_hour_no As Integer) As Integer
        Return InsertReturningId("INSERT INTO rptable (rp_name, rp_dis, rp_to, rp_cc, rp_bc, rp_type, rp_month_no, rp_day_no, rp_hour_no, rp_runtime) VALUES (@name, @dis, @to, @cc, @bc, @type, @month, @day, @hour, @runtime)",
                                 "@name", rp_name, "@dis", rp_dis, "@to", rp_to, "@cc", rp_cc, "@bc", rp_bc, "@type", rp_type, "@month", rp_month_no, "@day", rp_day_no, "@hour", rp_hour_no,
                                 "@runtime", CalculateRuntime(rp_type, rp_month_no, rp_day_no, rp_hour_no))
    End Function

    ''' <summary>
    ''' The schedule may have changed, so rp_runtime is worked out again.
    ''' </summary>
    Public Function Update(rp_id As Integer, rp_name As String, rp_dis As String, rp_to As String, rp_cc As String, rp_bc As String, rp_type As String, rp_month_no As Integer, rp_day_no As Integer, rp_hour_no As Integer) As Boolean
        Return Execute("UPDATE rptable SET rp_name=@name, rp_dis=@dis, rp_to=@to, rp_cc=@cc, rp_bc=@bc, rp_type=@type, rp_month_no=@month, rp_day_no=@day, rp_hour_no=@hour, rp_runtime=@runtime WHERE rp_id=@id",
                       "@id", rp_id, "@name", rp_name, "@dis", rp_dis, "@to", rp_to, "@cc", rp_cc, "@bc", rp_bc, "@type", rp_type, "@month", rp_month_no, "@day", rp_day_no, "@hour", rp_hour_no,
                       "@runtime", CalculateRuntime(rp_type, rp_month_no, rp_day_no, rp_hour_no)) > 0
    End Function

    Public Function UpdateRuntimeById(rp_id As Integer, rp_runtime As DateTime) As Boolean
        Return Execute("UPDATE rptable SET rp_runtime=@runtime WHERE rp_id=@id", "@id", rp_id, "@runtime", rp_runtime) > 0
    End Function

    Public Function Delete(rp_id As Integer) As Boolean
        Return Execute("DELETE FROM rptable WHERE rp_id=@id", "@id", rp_id) > 0
    End Function

    Public Function FetchAll() As DataTable
        Return FetchTable("SELECT * FROM rptable ORDER BY rp_id")
    End Function

    Public Function FetchById(rp_id As Integer) As DataRow
        Return FetchRow("SELECT * FROM rptable WHERE rp_id=@id", "@id", rp_id)
    End Function

    ''' <summary>
    ''' The next run after now. Hourly types (HR, HE) run at the next full hour; daily (DR, DE) at
    ''' hour rp_hour_no; monthly (MR, ME) on day rp_day_no at that hour; yearly (YR, YE) on that
    ''' day of month rp_month_no. A day past the month's end falls on its last day.
    ''' </summary>
    Public Function CalculateRuntime(rp_type As String, rp_month_no As Integer, rp_day_no As Integer, rp_hour_no As Integer, Optional fromTime As DateTime? = Nothing) As DateTime
        Dim now As DateTime = If(fromTime, DateTime.Now)
        Dim hour = Math.Min(Math.Max(rp_hour_no, 0), 23)
        Dim month = Math.Min(Math.Max(rp_month_no, 1), 12)
        Dim slot As Func(Of Integer, Integer, DateTime) =
            Function(y, m) New DateTime(y, m, Math.Min(Math.Max(rp_day_no, 1), DateTime.DaysInMonth(y, m)), hour, 0, 0)
        Dim nextRun As DateTime
        Select Case rp_type.Trim().ToUpperInvariant().FirstOrDefault()
            Case "H"c
                Return now.Date.AddHours(now.Hour + 1)
            Case "D"c
                nextRun = now.Date.AddHours(hour)
                If nextRun <= now Then nextRun = nextRun.AddDays(1)
            Case "M"c
                nextRun = slot(now.Year, now.Month)
                If nextRun <= now Then nextRun = slot(now.AddMonths(1).Year, now.AddMonths(1).Month)
            Case Else
                nextRun = slot(now.Year, month)
                If nextRun <= now Then nextRun = slot(now.Year + 1, month)
        End Select
        Return nextRun
    End Function
End Class
