Imports System.Data.SqlClient

''' <summary>
''' The database part of the run-time start and the data classes, through the SQL Server
''' stand-in.
''' </summary>
<Collection("StandIns")>
Public Class DatabaseTests
    Private ReadOnly env As StandIns

    ''' <summary>
    ''' xUnit creates a new instance for each test, so clearing the tables here gives every test an
    ''' empty database, whatever the test before it left behind.
    ''' </summary>
    Public Sub New(env As StandIns)
        Me.env = env
        env.ClearTables()
    End Sub

    ''' <summary>
    ''' Opens its own connection for each call and returns the first column of the first row as an
    ''' Integer. Convert.ToInt32 turns a Nothing result into 0.
    ''' </summary>
    Private Shared Function Scalar(sql As String) As Integer
        Using conn As New SqlConnection(DbAppConStg), cmd As New SqlCommand(sql, conn)
            conn.Open()
            Return Convert.ToInt32(cmd.ExecuteScalar())
        End Using
    End Function

    <Fact>
    Public Sub Start_creates_the_tables_attaches_on_the_next_start_and_recreates_a_lost_file()
        For Each table In {"gtable", "dttable", "dtable", "pttable", "ptable", "vtable", "rptable"}
            ' Translator.Translate turns OBJECT_ID('dbo.gtable', 'U') into a sqlite_master
            ' subquery that yields 'gtable' or no row. So IS NOT NULL gives 1 only when the table
            ' exists.
            Assert.Equal(1, Scalar($"SELECT CASE WHEN OBJECT_ID('dbo.{table}', 'U') IS NOT NULL THEN 1 ELSE 0 END"))
        Next
        For Each index In {"IX_vtable_v_d_pt_time", "IX_vtable_v_d_time", "IX_vtable_v_quality"}
            ' Here sys.indexes becomes a subquery that exposes tbl_name as object_id, and the
            ' one-argument OBJECT_ID('dbo.vtable') becomes the literal 'vtable'. The check
            ' therefore matches an index by both its name and its table.
            Assert.Equal(1, Scalar($"SELECT CASE WHEN EXISTS (SELECT 1 FROM sys.indexes WHERE name = '{index}' AND object_id = OBJECT_ID('dbo.vtable')) THEN 1 ELSE 0 END"))
        Next
        ' This row, added before the detach, is what later shows that the data outlived the
        ' restart.
        Assert.True(New Gsql().Add("KEPT", "10.0.0.1", 502, 5) > 0)

        ' A server that no longer knows the database attaches the files that are still there.
        Assert.True(New DatabaseDrop().DetachDatabaseIfExists())
        ' Only the constructor's side effect is used: building a DatabaseManager runs the start-up
        ' again, which has to attach the detached files.
        Dim restart As New DatabaseManager()
        Assert.Equal("KEPT", New Gsql().FetchAll().Rows(0)("g_name"))

        ' A lost data file leads to a fresh, empty database.
        SqlConnection.ClearAllPools()
        ' The pools are cleared just before this, so no idle pooled connection still has the file
        ' open when it is deleted.
        File.Delete(DbFileNameLoc)
        Dim fresh As New DatabaseManager()
        Assert.Equal(0, New Gsql().FetchAll().Rows.Count)
        ' The fresh database gets the whole schema, which is checked here through the last table
        ' of the list above.
        Assert.Equal(1, Scalar("SELECT CASE WHEN OBJECT_ID('dbo.rptable', 'U') IS NOT NULL THEN 1 ELSE 0 END"))
    End Sub

    <Fact>
    Public Sub Duplicates_and_rows_still_referenced_are_refused()
        Dim g As New Gsql()
        Dim id = g.Add("GW-A", "10.0.0.1", 502, 5)
        ' A second gateway is refused with 0 when it repeats the name, and also when it repeats
        ' only the address (next line). Both values must therefore be unique.
        Assert.Equal(0, g.Add("GW-A", "10.0.0.9", 502, 5))
        Assert.Equal(0, g.Add("GW-C", "10.0.0.1", 502, 5))
        Dim other = g.Add("GW-D", "10.0.0.4", 502, 5)
        ' An update that would give a different gateway an existing name is refused in the same
        ' way.
        Assert.False(g.Update(other, "GW-A", "10.0.0.4", 502, 5))
        Dim dt As New Dtsql()
        Dim typeId = dt.Add("PUMP")
        Assert.Equal(0, dt.Add("PUMP"))

        Assert.True(New Ssql().Add(id, typeId, "ST1", "Station", 1, 0) > 0)
        ' The same station key ST1 on the same gateway and type is refused even though the
        ' description and number differ.
        Assert.Equal(0, New Ssql().Add(id, typeId, "ST1", "Again", 2, 0))
        ' Deleting a gateway or a device type fails while a station still refers to it, and the
        ' row stays in place.
        Assert.False(g.Delete(id))
        Assert.False(dt.Delete(typeId))
        Assert.NotNull(g.FetchById(id))
    End Sub

    <Fact>
    Public Sub Tags_join_each_station_with_the_parameters_of_its_type()
        Dim g = New Gsql().Add("GW-T", "10.0.0.1", 502, 5)
        Dim pump = New Dtsql().Add("PUMP")
        Dim valve = New Dtsql().Add("VALVE")
        Dim flow = New Ptsql().Add("Flow", "FLOW")
        Dim speed = New Ptsql().Add("Speed", "SPEED")
        Dim p1 = New Ssql().Add(g, pump, "P1", "Pump 1", 1, 0)
        Call New Ssql().Add(g, pump, "P2", "Pump 2", 2, 0)
        Call New Ssql().Add(g, valve, "V1", "Valve 1", 3, 0)
        Call New Psql().Add(pump, 4, flow, "Flow", "FLOW", "INT16", 0, 1, 0)
        Call New Psql().Add(pump, 4, speed, "Speed", "SPEED", "INT16", 1, 1, 0)
        Call New Psql().Add(valve, 4, flow, "Flow", "FLOW", "INT16", 0, 1, 0)

        ' Each tag joins the station key and the parameter key with a dot. P1 and P2 get both pump
        ' parameters and V1 gets only the valve's single one, and the list is expected in this
        ' order.
        Assert.Equal({"P1.FLOW", "P1.SPEED", "P2.FLOW", "P2.SPEED", "V1.FLOW"},
                     New TagSql().FetchAllTags().AsEnumerable().Select(Function(r) CStr(r("sys_tag"))))
        Dim p1Tags = New TagSql().FetchDeviceTags(p1)
        Assert.Equal({"P1.FLOW", "P1.SPEED"}, p1Tags.AsEnumerable().Select(Function(r) CStr(r("sys_tag"))))
        Assert.Equal("Pump 1", p1Tags.Rows(0)("d_dis"))
        Assert.Equal({"P1.FLOW", "P2.FLOW", "V1.FLOW"}, New TagSql().FetchSysParaTags(flow).AsEnumerable().Select(Function(r) CStr(r("sys_tag"))))
        Assert.Equal(2, New Ssql().FetchByDeviceTypeId(pump).Rows.Count)

        ' A parameter type's new key reaches every station parameter of that type.
        Assert.True(New Psql().UpdateByPtid(flow, "Flow Rate", "RATE"))
        Assert.Contains("V1.RATE", New TagSql().FetchAllTags().AsEnumerable().Select(Function(r) CStr(r("sys_tag"))))
        ' The pump type already has the speed parameter, so adding it again returns 0.
        Assert.Equal(0, New Psql().Add(pump, 4, speed, "Speed", "SPEED", "INT16", 1, 1, 0))
    End Sub

    <Fact>
    Public Sub Logged_values_by_time_range_and_history()
        Dim g = New Gsql().Add("GW-V", "10.0.0.1", 502, 5)
        Dim dt = New Dtsql().Add("PUMP")
        Dim flow = New Ptsql().Add("Flow", "FLOW")
        Dim s = New Ssql().Add(g, dt, "P1", "Pump 1", 1, 0)
        Dim pFlow = New Psql().Add(dt, 4, flow, "Flow", "FLOW", "INT16", 0, 1, 0)
        Dim v As New Vsql()
        Dim t0 = DateTime.Now.AddHours(-3)
        For i = 0 To 3
            ' With i from 0 to 3, the readings lie at 3, 2 and 1 hours before the start time and
            ' at the start time itself, with values 0, 10, 20 and 30.
            v.Add(s, pFlow, flow, "P1.FLOW", 10 * i, "GOOD", t0.AddHours(i))
        Next

        ' The range from t0 plus 1 hour to t0 plus 2 hours includes both ends, giving 10 and 20.
        Dim range = v.FetchByDeviceParaID(s, flow, t0.AddHours(1), t0.AddHours(2))
        Assert.Equal({10.0, 20.0}, range.AsEnumerable().Select(Function(r) CDbl(r("v_value"))))

        ' The expected 20 is the reading one hour before the latest one. With the 1 moved to the
        ' next argument, no reading is found and Nothing comes back.
        Assert.Equal(20.0, CDbl(v.GetValueHistory("P1.FLOW", 1, 0, 0, 0)))
        Assert.Null(v.GetValueHistory("P1.FLOW", 0, 1, 0, 0))
    End Sub

    <Fact>
    Public Sub Report_run_time_for_each_report_type()
        Dim rp As New Rpsql()
        Dim now = New DateTime(2026, 3, 15, 10, 30, 0)
        ' From 10:30, both hourly types give the next full hour (11:00). DR with hour 12 gives
        ' 12:00 the same day, and DE with hour 8 gives 08:00 the next day.
        Assert.Equal(New DateTime(2026, 3, 15, 11, 0, 0), rp.CalculateRuntime("HR", 1, 1, 0, now))
        Assert.Equal(New DateTime(2026, 3, 15, 11, 0, 0), rp.CalculateRuntime("HE", 1, 1, 0, now))
        Assert.Equal(New DateTime(2026, 3, 15, 12, 0, 0), rp.CalculateRuntime("DR", 1, 1, 12, now))
        Assert.Equal(New DateTime(2026, 3, 16, 8, 0, 0), rp.CalculateRuntime("DE", 1, 1, 8, now))
        ' MR gives day 20 at 06:00 of the same month and ME the first of the next month at
        ' midnight. YR gives the first of month 6 in the same year, and YE the start of the next
        ' year.
        Assert.Equal(New DateTime(2026, 3, 20, 6, 0, 0), rp.CalculateRuntime("MR", 1, 20, 6, now))
        Assert.Equal(New DateTime(2026, 4, 1, 0, 0, 0), rp.CalculateRuntime("ME", 1, 1, 0, now))
        ' Day 31 falls on the last day of a shorter month.
        Assert.Equal(New DateTime(2026, 4, 30, 0, 0, 0), rp.CalculateRuntime("ME", 1, 31, 0, New DateTime(2026, 3, 31, 1, 0, 0)))
        Assert.Equal(New DateTime(2026, 6, 1, 0, 0, 0), rp.CalculateRuntime("YR", 6, 1, 0, now))
        Assert.Equal(New DateTime(2027, 1, 1, 0, 0, 0), rp.CalculateRuntime("YE", 1, 1, 0, now))

        Dim id = rp.Add("Daily", "Daily flows", "a@example.com", "", "", "DR", 1, 1, 6)
        Dim row = rp.FetchById(id)
        ' Add stores the run time from the overload that takes no time and works from the current
        ' clock, so the stored value must match a fresh call.
        Assert.Equal(rp.CalculateRuntime("DR", 1, 1, 6), CDate(row("rp_runtime")))
        ' A second report with the same name is refused with 0.
        Assert.Equal(0, rp.Add("Daily", "", "", "", "", "DR", 1, 1, 6))
        Assert.True(rp.UpdateRuntimeById(id, now))
        Assert.Equal(now, CDate(rp.FetchById(id)("rp_runtime")))
        Assert.True(rp.Delete(id))
    End Sub
End Class
