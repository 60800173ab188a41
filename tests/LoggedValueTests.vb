''' <summary>
''' Logged values: the logging schedule (R9), the Report tab (R7) and the Trend tab (R8).
''' </summary>
<Collection("StandIns")>
Public Class LoggedValueTests
    Private ReadOnly env As StandIns
    ''' <summary>
    ''' The readings are placed on the previous day, and the report and trend ranges are built from
    ''' this date.
    ''' </summary>
    Private ReadOnly day As DateTime = DateTime.Today.AddDays(-1)

    Public Sub New(env As StandIns)
        Me.env = env
        ' A new instance runs for each test, so every test starts from empty tables.
        env.ClearTables()
    End Sub

    ''' <summary>
    ''' Station LOG1 with FLOW and LEVEL; returns the station id.
    ''' </summary>
    Private Shared Function Configure(ByRef flow As Integer, ByRef level As Integer, ByRef pFlow As Integer, ByRef pLevel As Integer) As Integer
        ' Builds one gateway, one device type with FLOW and LEVEL parameters and station LOG1, and
        ' passes the parameter type ids and parameter ids back through the ByRef arguments.
        Dim g = New Gsql().Add("GW-LOG", "10.0.0.1", 502, 5)
        Dim dt = New Dtsql().Add("LOGTYPE")
        Dim s = New Ssql().Add(g, dt, "LOG1", "Logged station", 1, 0)
        flow = New Ptsql().Add("Flow", "FLOW")
        level = New Ptsql().Add("Level", "LEVEL")
        pFlow = New Psql().Add(dt, 4, flow, "Flow", "FLOW", "INT16", 0, 1, 0)
        pLevel = New Psql().Add(dt, 4, level, "Level", "LEVEL", "INT16", 1, 1, 0)
        ' The shared tag list is reloaded only after the parameters exist, so it holds LOG1.FLOW
        ' and LOG1.LEVEL.
        SysTagList = New TagSql().FetchAllTags()
        Return s
    End Function

    <Fact>
    Public Sub One_logging_cycle_writes_each_tag_with_its_value_and_quality()
        Dim flow, level, pFlow, pLevel As Integer
        Dim s = Configure(flow, level, pFlow, pLevel)
        TagDB.CreateTag("LOG1.FLOW", 0)
        TagDB.CreateTag("LOG1.LEVEL", 0)
        TagDB.SetTag("LOG1.FLOW", 12.5)
        TagDB.SetTagQuality("LOG1.LEVEL", "BAD")
        ' One logging pass, expected to write one row for each tag.
        DbScheduler.LogOnce()

        ' The window of one minute either side of now catches the rows just written.
        Dim rows = New Vsql().FetchByDevice(s, DateTime.Now.AddMinutes(-1), DateTime.Now.AddMinutes(1))
        Assert.Equal(2, rows.Rows.Count)
        Dim flowRow = rows.AsEnumerable().Single(Function(r) CStr(r("v_tag")) = "LOG1.FLOW")
        ' The id columns come back from the database as Long, hence CLng on the expected ids.
        Assert.Equal({CLng(pFlow), CLng(flow), 12.5}, {flowRow("v_p_id"), flowRow("v_pt_id"), flowRow("v_value")})
        Assert.Equal("GOOD", flowRow("v_quality"))
        Dim levelRow = rows.AsEnumerable().Single(Function(r) CStr(r("v_tag")) = "LOG1.LEVEL")
        Assert.Equal("BAD", levelRow("v_quality"))
        ' LEVEL keeps the value 0 it was created with; only its quality was set to BAD.
        Assert.Equal(0.0, levelRow("v_value"))
    End Sub

    ''' <summary>
    ''' Readings of yesterday: FLOW 10, 20 and 30 (the last in the hour's last second) between 10:00
    ''' and 11:00 and 40 at 11:10; LEVEL 5 at 10:30.
    ''' </summary>
    Private Function LogReadings() As Integer
        Dim flow, level, pFlow, pLevel As Integer
        Dim s = Configure(flow, level, pFlow, pLevel)
        Dim v As New Vsql()
        v.Add(s, pFlow, flow, "LOG1.FLOW", 20, "GOOD", day.AddHours(10).AddMinutes(20))
        ' The readings are inserted out of time order, so First, Last and the trend's points
        ' depend on sorting by time.
        v.Add(s, pFlow, flow, "LOG1.FLOW", 10, "GOOD", day.AddHours(10).AddMinutes(5))
        ' 10:59:59.5 still falls in the 10:00 slot. Its BAD quality is what the trend later marks.
        v.Add(s, pFlow, flow, "LOG1.FLOW", 30, "BAD", day.AddHours(10).AddMinutes(59).AddSeconds(59.5))
        v.Add(s, pFlow, flow, "LOG1.FLOW", 40, "GOOD", day.AddHours(11).AddMinutes(10))
        v.Add(s, pLevel, level, "LOG1.LEVEL", 5, "GOOD", day.AddHours(10).AddMinutes(30))
        Return s
    End Function

    ''' <summary>
    ''' The driver works the tag selection dialog that opens while pick runs: it selects every tag,
    ''' makes sure the first is ticked and confirms.
    ''' </summary>
    Private Shared Sub PickAllTags(pick As Action)
        Using New DialogDriver(Of pTagSelection)(Sub(d)
                                                     CallPrivate(d, "btnSelectAll_Click", d, EventArgs.Empty)
                                                     ' Each click on a tick box flips it once, so two leave it ticked.
                                                     ClickCell(d.dgvData, "Select", 0)
                                                     ClickCell(d.dgvData, "Select", 0)
                                                     CallPrivate(d, "btnOK_Click", d, EventArgs.Empty)
                                                 End Sub)
            pick()
        End Using
    End Sub

    <Fact>
    Public Sub Report_tab_buckets_each_aggregation_and_exports_csv()
        LogReadings()
        Dim view As New ucDataTableView()
        Dim host As New Form()
        host.Controls.Add(view)
        host.Show()
        ' The tag selection dialog opens from the view's own button and fills the selected-tags
        ' grid.
        PickAllTags(Sub() CallPrivate(view, "btnSelectTags_Click", view, EventArgs.Empty))
        ClickCell(view.dgvSelectedTags, "Select", 0)
        ClickCell(view.dgvSelectedTags, "Select", 0)
        ' After the two clicks the first tag's row in the grid's data is expected to be ticked.
        Assert.True(CBool(CType(view.dgvSelectedTags.Rows(0).DataBoundItem, DataRowView)("Select")))
        view.dtFrom.Value = day
        view.ttFrom.Value = day.AddHours(10)
        view.dtTo.Value = day
        ' The range runs from 10:00 to 11:59 on the same day. Date and time come from separate
        ' pickers.
        view.ttTo.Value = day.AddHours(11).AddMinutes(59)
        view.cboInterval.SelectedItem = "1 Hour"

        Dim expected As New Dictionary(Of String, Double()) From {
            {"Average", {20, 40}}, {"Minimum", {10, 40}}, {"Maximum", {30, 40}}, {"First", {10, 40}}, {"Last", {30, 40}}, {"Closest Value", {10, 40}}}
        For Each method In expected
            view.cboAggMethod.SelectedItem = method.Key
            CallPrivate(view, "btnLoadData_Click", view, EventArgs.Empty)
            Dim table = CType(view.dgvDataTable.DataSource, DataTable)
            Assert.Equal({day.AddHours(10), day.AddHours(11)}, table.AsEnumerable().Select(Function(r) CDate(r("Time"))))
            Assert.Equal(method.Value, table.AsEnumerable().Select(Function(r) CDbl(r("LOG1.FLOW"))))
            Assert.Equal(5.0, table.Rows(0)("LOG1.LEVEL"))
            ' LEVEL has only the reading at 10:30, so its 11:00 cell is DBNull.
            Assert.True(IsDBNull(table.Rows(1)("LOG1.LEVEL")))
        Next

        ' A unique file name in the temp folder keeps runs from reading each other's export.
        Dim csv = Path.Combine(Path.GetTempPath(), $"report-{Guid.NewGuid():N}.csv")
        CallPrivate(view, "ExportToExcel", csv)
        Dim lines = File.ReadAllLines(csv)
        Assert.Equal("Time,LOG1.FLOW,LOG1.LEVEL", lines(0))
        ' Each time is written as day/month/year and time, followed by the values of the table
        ' last loaded.
        Assert.Equal($"{day.AddHours(10):dd/MM/yyyy} 10:00:00,10,5", lines(1))

        ' A 7 Days slot takes every reading of its seven days, not only its first day's.
        view.dtFrom.Value = day.AddDays(-1)
        view.cboInterval.SelectedItem = "7 Days"
        view.cboAggMethod.SelectedItem = "Average"
        CallPrivate(view, "btnLoadData_Click", view, EventArgs.Empty)
        Dim week = CType(view.dgvDataTable.DataSource, DataTable)
        ' With the start moved a day earlier, one 7 Days slot holds all four FLOW readings: 10,
        ' 20, 30 and 40 average to 25.
        Assert.Equal(25.0, week.Rows(0)("LOG1.FLOW"))
        host.Close()
    End Sub

    <Fact>
    Public Sub Trend_tab_plots_a_series_per_tag_zooms_and_exports_an_image()
        LogReadings()
        Dim trend As New ucTrendAdaptive()
        Dim host As New Form With {.Size = New Size(1000, 600)}
        trend.Dock = DockStyle.Fill
        host.Controls.Add(trend)
        host.Show()
        PickAllTags(Sub() CallPrivate(trend, "btnSelectTags_Click", trend, EventArgs.Empty))
        ClickCell(trend.dgvData, "Select", 0)
        ClickCell(trend.dgvData, "Select", 0)
        Assert.True(CBool(CType(trend.dgvData.Rows(0).DataBoundItem, DataRowView)("Select")))
        trend.dtFrom.Value = day
        ' 09:00 to 12:00 covers every reading of the day.
        trend.ttFrom.Value = day.AddHours(9)
        trend.dtTo.Value = day
        trend.ttTo.Value = day.AddHours(12)
        CallPrivate(trend, "btnPlotTrend_Click", trend, EventArgs.Empty)

        Dim chart = CType(GetPrivate(trend, "trendChart"), DataVisualization.Charting.Chart)
        Assert.Equal({"LOG1.FLOW", "LOG1.LEVEL"}, chart.Series.Select(Function(s) s.Name))
        Dim flow = chart.Series("LOG1.FLOW").Points
        ' The points come in time order even though they were inserted out of order.
        Assert.Equal({10.0, 20.0, 30.0, 40.0}, flow.Select(Function(p) p.YValues(0)))
        Assert.Equal(day.AddHours(10).AddMinutes(5), DateTime.FromOADate(flow(0).XValue))
        ' A reading that is not GOOD is marked; the Y axis spans the values with 5% to spare.
        Assert.Equal(DataVisualization.Charting.MarkerStyle.Cross, flow(2).MarkerStyle)
        ' The values run from 5 (LEVEL) to 40, a span of 35, and 5% of that is 1.75. This gives
        ' 3.25 and 41.75.
        Assert.Equal(3.25, chart.ChartAreas(0).AxisY.Minimum, 6)
        Assert.Equal(41.75, chart.ChartAreas(0).AxisY.Maximum, 6)

        ' Dragging across the plot zooms the time axis and its interval follows; Reset shows the
        ' whole range again.
        chart.Refresh()
        Dim area = chart.ChartAreas(0)
        Dim wholeInterval = area.AxisX.Interval
        Dim left = CInt(area.AxisX.ValueToPixelPosition(day.AddHours(10).AddMinutes(10).ToOADate()))
        Dim right = CInt(area.AxisX.ValueToPixelPosition(day.AddHours(10).AddMinutes(40).ToOADate()))
        Dim y = CInt(area.AxisY.ValueToPixelPosition(20))
        CallPrivate(chart, "OnMouseDown", Click(left, y))
        CallPrivate(chart, "OnMouseMove", Click(right, y))
        CallPrivate(chart, "OnMouseUp", Click(right, y))
        Assert.True(area.AxisX.ScaleView.IsZoomed)
        ' The view should start at the press point, within 2 minutes to allow for pixel rounding.
        Assert.Equal(day.AddHours(10).AddMinutes(10), DateTime.FromOADate(area.AxisX.ScaleView.ViewMinimum), TimeSpan.FromMinutes(2))
        Dim zoomedInterval = area.AxisX.Interval
        Assert.True(zoomedInterval < wholeInterval)
        CallPrivate(trend, "btnReset_Click", trend, EventArgs.Empty)
        Assert.False(area.AxisX.ScaleView.IsZoomed)
        ' After Reset the interval grows again, above the zoomed one.
        Assert.True(area.AxisX.Interval > zoomedInterval)

        ' Export Image: the file dialog is given a name and saved, then the message box closed.
        Dim image = Path.Combine(Path.GetTempPath(), $"trend-{Guid.NewGuid():N}.png")
        Using New DialogDriver(Of Form)(Sub(d)
                                            Dim save = d.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "Save")
                                            ' The driver sees both the file dialog and the message
                                            ' box that follows. A form without a Save button is
                                            ' taken as the message box and closed with OK.
                                            If save Is Nothing Then d.DialogResult = DialogResult.OK : Return
                                            ' The file name box is found by the default name it
                                            ' starts with, and the temp path is written into it.
                                            d.Controls.OfType(Of ComboBox)().Single(Function(c) c.Text.StartsWith("Trend_")).Text = image
                                            save.PerformClick()
                                        End Sub)
            CallPrivate(trend, "btnExport_Click", trend, EventArgs.Empty)
        End Using
        Using saved As New Bitmap(image)
            ' The saved image is expected to have the chart's size.
            Assert.Equal(chart.Size, saved.Size)
        End Using
        host.Close()
    End Sub
End Class
