' Plots the stored history of tags the user picks as time-series lines in a WinForms chart, with
' automatic axis scaling, drag-to-zoom and a hover crosshair that lists each visible series'
' nearest value. The user picks tags through a selection dialog into a checkbox grid and sets a
' date and time range. The plot button then fetches each ticked tag's rows through Vsql and builds
' one series plus one time index per tag. The Y limits live in currentYMin and currentYMax, which
' the automatic calculation, the manual textboxes and the scaling label all share. The X intervals
' are recomputed from the visible span after each zoom. Load must build the chart before the
' crosshair panels, because those panels are child controls of the chart.
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting

Public Class ucTrendAdaptive
    ''' <summary>
    ''' Data access used only by btnPlotTrend_Click, which fetches each ticked tag's rows for a
    ''' device id and parameter id within the chosen time range.
    ''' </summary>
    Private v_sql As New Vsql

    ' Chart components
    Private trendChart As Chart

    ' Tooltip for crosshair
    Private customTooltip As ToolTip

    ' Crosshair components
    Private crosshairLine As Panel
    ''' <summary>
    ''' Floating box that holds the crosshair readout. ShowCrosshairTooltip clears and rebuilds its
    ''' contents on each throttled mouse move.
    ''' </summary>
    Private crosshairPanel As Panel
    Private crosshairLabels As New List(Of Label)
    Private lastMousePosition As Point = Point.Empty

    ' Performance optimization
    Private lastTooltipUpdate As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Minimum gap between two crosshair refreshes. A move that arrives sooner after
    ''' lastTooltipUpdate is dropped, so at 100 ms there are at most about ten rebuilds per second.
    ''' </summary>
    Private tooltipUpdateInterval As Integer = 100 ' milliseconds

    ' Data management
    ' Time lookup for fast crosshair
    Private timeIndex As Dictionary(Of Series, SortedList(Of DateTime, Integer))
    ''' <summary>
    ''' Table last returned by the tag selection dialog. It is handed back to the dialog the next
    ''' time it opens, while the grid binds to a copy held in selectedTags.
    ''' </summary>
    Private loadedTags As DataTable = Nothing
    ''' <summary>
    ''' Grid-bound copy of loadedTags with an added Boolean Select column. Only rows ticked in that
    ''' column are plotted.
    ''' </summary>
    Private selectedTags As DataTable = Nothing

    ' Y-axis manual control
    Private currentYMin As Double = 0
    ''' <summary>
    ''' Current Y limits, written by CalculateAdaptiveYAxis and btnApplyYAxis_Click and pushed to
    ''' the axis by ApplyYAxisRange. The 0 to 100 defaults hold until a plot runs.
    ''' </summary>
    Private currentYMax As Double = 100
    ''' <summary>
    ''' Length of the last plotted range. UpdateAxisScalingOnZoom uses it as the 100% reference for
    ''' the zoom percentage.
    ''' </summary>
    Private currentTimeSpan As TimeSpan
    ''' <summary>
    ''' Last visible X range, kept as "min:max" text with six decimals, so a repeated
    ''' AxisViewChanged for the same view skips the interval recalculation.
    ''' </summary>
    Private previousZoomState As String = ""


    ''' <summary>
    ''' Order matters. The chart must exist before SetupUI ticks the grid checkboxes, whose handlers
    ''' touch the chart area, and before InitializeCrosshair adds its panels to the chart's
    ''' Controls.
    ''' </summary>
    Private Sub ucTrendAdaptive_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            SetupDateTimePickers()
            InitializeChart()
            SetupUI()
            InitializeCrosshair()
        Catch ex As Exception
            MessageBox.Show("Error loading trend control: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The date and the time live in separate pickers. btnPlotTrend_Click reads only the date from
    ''' dtFrom/dtTo and only the time of day from ttFrom/ttTo.
    ''' </summary>
    Private Sub SetupDateTimePickers()
        Try
            ' Configure date pickers for day/month/year format only
            dtFrom.Format = DateTimePickerFormat.Custom
            dtFrom.CustomFormat = "dd/MM/yyyy"

            dtTo.Format = DateTimePickerFormat.Custom
            dtTo.CustomFormat = "dd/MM/yyyy"

            ttFrom.Format = DateTimePickerFormat.Custom
            ttFrom.CustomFormat = "HH:mm:ss"

            ttTo.Format = DateTimePickerFormat.Custom
            ttTo.CustomFormat = "HH:mm:ss"

            ' Set default values (whole current day)
            Dim currentTime As DateTime = DateTime.Now
            ' Defaults cover today from 00:00:00 to 23:59:59. The time pickers also carry today's
            ' date, but only their time of day is ever read.
            dtFrom.Value = currentTime.Date
            dtTo.Value = currentTime.Date
            ttFrom.Value = currentTime.Date
            ttTo.Value = currentTime.Date.Add(New TimeSpan(23, 59, 59))

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the one chart area, the legend and the title that the rest of the class reaches by
    ''' index 0. Exceptions here are swallowed without a message.
    ''' </summary>
    Private Sub InitializeChart()
        Try
            ' Create chart programmatically
            trendChart = New Chart()
            trendChart.Dock = DockStyle.Fill

            ' Create chart area
            Dim mainArea As New ChartArea("MainArea")

            ' X-Axis configuration
            mainArea.AxisX.Title = "Time"
            mainArea.AxisX.TitleFont = New Font("Segoe UI", 10, FontStyle.Bold)
            mainArea.AxisX.MajorGrid.LineColor = Color.Gray
            mainArea.AxisX.MajorGrid.LineDashStyle = ChartDashStyle.Solid
            mainArea.AxisX.MajorGrid.LineWidth = 1
            mainArea.AxisX.MinorGrid.Enabled = True
            mainArea.AxisX.MinorGrid.LineColor = Color.LightGray
            mainArea.AxisX.MinorGrid.LineDashStyle = ChartDashStyle.Dot
            ' VariableCount lets the chart choose the X label spacing until ApplyXAxisSettings or
            ' ApplyManualXAxisForSparseData sets a fixed Interval.
            mainArea.AxisX.IntervalAutoMode = IntervalAutoMode.VariableCount
            ' Zoomable views plus the cursor selection below give drag-to-zoom. Each user zoom or
            ' scroll raises AxisViewChanged, which UpdateAxisScalingOnZoom handles.
            mainArea.AxisX.ScaleView.Zoomable = True
            mainArea.AxisX.ScrollBar.Enabled = True
            mainArea.AxisX.ScrollBar.ButtonStyle = ScrollBarButtonStyles.SmallScroll

            ' Y-Axis configuration
            mainArea.AxisY.Title = "Values (Mixed Units)"
            mainArea.AxisY.TitleFont = New Font("Segoe UI", 10, FontStyle.Bold)
            mainArea.AxisY.MajorGrid.LineColor = Color.Gray
            mainArea.AxisY.MajorGrid.LineDashStyle = ChartDashStyle.Solid
            mainArea.AxisY.MajorGrid.LineWidth = 1
            mainArea.AxisY.MinorGrid.Enabled = True
            mainArea.AxisY.MinorGrid.LineColor = Color.LightGray
            mainArea.AxisY.MinorGrid.LineDashStyle = ChartDashStyle.Dot
            mainArea.AxisY.ScaleView.Zoomable = True
            mainArea.AxisY.ScrollBar.Enabled = True


            ' Set chart area background
            mainArea.BackColor = Color.White

            ' Configure cursor for zoom
            mainArea.CursorX.IsUserEnabled = True
            ' Dragging across X selects a time span to zoom into. Alpha 100 makes the yellow
            ' selection band translucent, so the lines stay visible underneath.
            mainArea.CursorX.IsUserSelectionEnabled = True
            mainArea.CursorX.LineColor = Color.Red
            mainArea.CursorX.LineDashStyle = ChartDashStyle.Dash
            mainArea.CursorX.LineWidth = 2
            mainArea.CursorX.SelectionColor = Color.FromArgb(100, 255, 255, 0)

            ' The Y cursor also allows drag selection, so the user can zoom the value axis
            ' independently of time. btnReset_Click resets both axes.
            mainArea.CursorY.IsUserEnabled = True
            mainArea.CursorY.IsUserSelectionEnabled = True
            mainArea.CursorY.LineColor = Color.Red
            mainArea.CursorY.LineDashStyle = ChartDashStyle.Dash
            mainArea.CursorY.LineWidth = 1

            trendChart.ChartAreas.Add(mainArea)

            ' Add legend
            Dim chartLegend As New Legend("MainLegend")
            chartLegend.Docking = Docking.Top
            chartLegend.Alignment = StringAlignment.Center
            chartLegend.Font = New Font("Segoe UI", 9)
            chartLegend.BackColor = Color.Transparent
            trendChart.Legends.Add(chartLegend)

            ' Add title
            Dim chartTitle As New Title()
            ' Starting text only. btnPlotTrend_Click replaces Titles(0).Text with the plotted time
            ' range.
            chartTitle.Text = "SCADA Adaptive Trend Viewer"
            chartTitle.Font = New Font("Segoe UI", 14, FontStyle.Bold)
            chartTitle.ForeColor = Color.DarkBlue
            trendChart.Titles.Add(chartTitle)

            ' Set chart properties for professional appearance
            trendChart.BackColor = Color.WhiteSmoke
            trendChart.BorderlineColor = Color.DarkGray
            trendChart.BorderlineWidth = 2
            trendChart.BorderlineDashStyle = ChartDashStyle.Solid

            ' Add chart to panel
            pnlChart.Controls.Add(trendChart)

            ' Wire up events
            AddHandler trendChart.MouseClick, AddressOf Chart_MouseClick
            AddHandler trendChart.MouseMove, AddressOf Chart_MouseMove
            AddHandler trendChart.MouseLeave, AddressOf Chart_MouseLeave
            ' AxisViewChanged passes a sender and event args, but UpdateAxisScalingOnZoom takes no
            ' parameters. VB's relaxed delegate conversion lets AddHandler accept it.
            AddHandler trendChart.AxisViewChanged, AddressOf UpdateAxisScalingOnZoom

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Both overlays are children of trendChart, so their Location values are chart client
    ''' coordinates. These are the same coordinates the chart's MouseEventArgs report.
    ''' </summary>
    Private Sub InitializeCrosshair()
        Try

            ' Create vertical crosshair line
            crosshairLine = New Panel()
            crosshairLine.Width = 1
            crosshairLine.BackColor = Color.Red
            crosshairLine.Visible = False
            ' Disabled, so a press on the line reaches the chart and starts its selection.
            crosshairLine.Enabled = False
            trendChart.Controls.Add(crosshairLine)

            ' Create tooltip panel
            crosshairPanel = New Panel()
            crosshairPanel.BorderStyle = BorderStyle.FixedSingle
            crosshairPanel.BackColor = Color.FromArgb(240, 255, 255, 220) ' Light yellow tooltip
            crosshairPanel.Visible = False
            ' AutoSize lets the panel grow to fit the table that ShowCrosshairTooltip builds,
            ' capped by the MaximumSize below.
            crosshairPanel.AutoSize = True
            crosshairPanel.MaximumSize = New Size(450, 600) ' Increased height for more series
            crosshairPanel.Padding = New Padding(8)
            trendChart.Controls.Add(crosshairPanel)
            ' Puts the readout above crosshairLine, which was added first and would otherwise
            ' cover it.
            crosshairPanel.BringToFront()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub SetupUI()
        ' Initialize grid checkboxes
        chkMajorGrid.Checked = True
        ' Setting Checked raises the CheckedChanged handlers only when the value actually changes,
        ' so the grid state matches the boxes after Load.
        chkMinorGrid.Checked = True
        chkCrosshair.Checked = True
    End Sub

    ' Event Handlers

    Private Sub btnPlotTrend_Click(sender As Object, e As EventArgs) Handles btnPlotTrend.Click
        ' Plot flow: check the selection and the range, fetch every ticked tag, derive the Y range
        ' from all non-null values, pick the X intervals, and only then build the series and their
        ' time indexes.
        Try
            ' Check if any tags are loaded into the DataGridView
            If selectedTags Is Nothing OrElse selectedTags.Rows.Count = 0 Then
                MessageBox.Show("Please select at least one tag Or Multiple Tags to plot.",
                           "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Check if any rows are marked as selected (checkbox)
            Dim selectedRowsCount As Integer = 0
            For Each row As DataRow In selectedTags.Rows
                ' A DBNull Select cell counts as unticked, both here and in the fetch loop below.
                If Not IsDBNull(row("Select")) AndAlso CBool(row("Select")) Then
                    selectedRowsCount += 1
                End If
            Next

            If selectedRowsCount = 0 Then
                MessageBox.Show("Please select at least one tag to plot.",
                           "No Tag Selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                lblInfo.Text = "No tags selected"
                Return
            End If

            ' Get time range
            Dim timeFrom As DateTime = dtFrom.Value.Date.Add(ttFrom.Value.TimeOfDay)
            Dim timeTo As DateTime = dtTo.Value.Date.Add(ttTo.Value.TimeOfDay)

            ' Validate time range
            If timeTo <= timeFrom Then
                MessageBox.Show("'To' date/time must be after 'From' date/time.", "Invalid Range",
                           MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Calculate time span for X-axis optimization
            currentTimeSpan = timeTo - timeFrom

            lblInfo.Text = "⏳ Loading and analyzing data..."
            ' DoEvents lets the status label repaint before the blocking database fetches. It also
            ' processes any other queued input while this handler is still running.
            Application.DoEvents()

            ' Clear previous series
            trendChart.Series.Clear()
            ' The series and their indexes are rebuilt together. timeIndex maps each Series object
            ' to a sorted list of time → position in that series' Points, which
            ' FindNearestPointFast uses.
            timeIndex = New Dictionary(Of Series, SortedList(Of DateTime, Integer))()

            ' Color palette for series
            Dim seriesColors() As Color = {
            Color.Blue, Color.Red, Color.Green, Color.Orange,
            Color.Purple, Color.Brown, Color.Magenta, Color.Teal,
            Color.Navy, Color.DarkGreen, Color.Crimson, Color.DarkOrange
        }

            ' Advances only when a tag actually has rows, so colors go to plotted series in order.
            ' With 12 colors, the 13th series gets Blue again.
            Dim colorIndex As Integer = 0
            Dim allValues As New List(Of Double)()
            Dim seriesDataList As New List(Of SeriesData)()

            ' Track if we have sparse data (single points per series)
            Dim hasSparseData As Boolean = True

            ' First pass: Load data from DATABASE using selected tags
            For Each row As DataRow In selectedTags.Rows
                If Not IsDBNull(row("Select")) AndAlso CBool(row("Select")) Then
                    Dim tagName As String = CStr(row("sys_tag"))
                    ' d_id and p_pt_id are read as text and parsed. A non-numeric value throws and
                    ' ends the whole plot in the outer Catch.
                    Dim deviceId As Integer = Integer.Parse(CStr(row("d_id")))
                    Dim paramId As Integer = Integer.Parse(CStr(row("p_pt_id")))

                    ' Fetch time-filtered data from the database
                    Dim tagData As DataTable = v_sql.FetchByDeviceParaID(deviceId, paramId, timeFrom, timeTo)

                    ' A tag with no rows in the range gets neither a series nor a color.
                    If tagData IsNot Nothing AndAlso tagData.Rows.Count > 0 Then
                        ' Check for sparse data
                        Dim rows() As DataRow = tagData.Select()
                        If rows.Length > 0 Then
                            ' hasSparseData stays True only if every tag with data returned
                            ' exactly one row. A single multi-row tag switches the plot to the
                            ' normal adaptive X intervals.
                            If rows.Length > 1 Then
                                hasSparseData = False
                            End If

                            Dim tagSeries As New SeriesData()
                            tagSeries.TagName = tagName
                            tagSeries.Rows = rows
                            tagSeries.Color = seriesColors(colorIndex Mod seriesColors.Length)
                            seriesDataList.Add(tagSeries)

                            ' Collect values for Y-axis calculation
                            For Each valueRow As DataRow In rows
                                If Not IsDBNull(valueRow("v_value")) Then
                                    ' Null values are left out of the Y range. allValues counts
                                    ' every value fetched before any downsampling, and that count
                                    ' feeds the final "total points" text.
                                    allValues.Add(Convert.ToDouble(valueRow("v_value")))
                                End If
                            Next

                            colorIndex += 1
                        End If
                    End If
                End If
            Next

            ' Check if we have any data
            If seriesDataList.Count = 0 Then
                MessageBox.Show("No data found for selected tags in the specified time range.", "No Data",
                               MessageBoxButtons.OK, MessageBoxIcon.Information)
                lblInfo.Text = "No data found"
                Return
            End If

            ' Calculate adaptive Y-axis range
            CalculateAdaptiveYAxis(allValues)

            ' Apply custom X-axis settings based on time range and data density
            If hasSparseData Then
                ' Every series has one point here, so the fixed wide bands in
                ' ApplyManualXAxisForSparseData are used instead of spacing derived from density.
                ApplyManualXAxisForSparseData(currentTimeSpan)
                lblInfo.Text = "Single point per series detected - Applied wide grid intervals"
            Else
                ' For example, the default whole day is 86,399 seconds, about 1,440 minutes. That
                ' gives an ideal spacing of about 144 minutes, which picks 120-minute major and
                ' 30-minute minor lines.
                Dim xSettings As XAxisSettingsData = GetOptimalXAxisInterval(currentTimeSpan)
                ApplyXAxisSettings(xSettings)
            End If

            ' Update chart title with time range
            trendChart.Titles(0).Text = $"Trend: ({timeFrom:dd/MM/yyyy HH:mm} - {timeTo:dd/MM/yyyy HH:mm})"

            ' Plot all series with data points
            For Each tagSeries As SeriesData In seriesDataList
                ' Create series
                Dim newSeries As New Series(tagSeries.TagName)
                newSeries.ChartType = SeriesChartType.Line
                newSeries.BorderWidth = 2
                newSeries.Color = tagSeries.Color
                newSeries.MarkerStyle = MarkerStyle.Circle
                newSeries.MarkerSize = 6
                ' Every series shares the primary Y axis, so tags with different units are drawn
                ' on one scale set by CalculateAdaptiveYAxis.
                newSeries.YAxisType = AxisType.Primary

                ' Create time index for this series
                Dim index As New SortedList(Of DateTime, Integer)()
                ' indexCounter mirrors the position each point gets in newSeries.Points, so an
                ' index entry can fetch its point back directly.
                Dim indexCounter As Integer = 0

                ' Dynamic downsampling based on point count
                Dim downsample As Integer = 1
                ' Caps each series at about 5,000 points. For example, 12,000 rows give
                ' Ceiling(2.4) = 3, so rows 0, 3, … 11,997 are kept, which is 4,000 points.
                If tagSeries.Rows.Length > 5000 Then
                    downsample = CInt(Math.Ceiling(tagSeries.Rows.Length / 5000))
                    lblInfo.Text &= $" (Downsampled {tagSeries.TagName})"
                End If

                ' Add data points with quality-based styling
                For i As Integer = 0 To tagSeries.Rows.Length - 1 Step downsample
                    Dim row As DataRow = tagSeries.Rows(i)
                    Dim time As DateTime = Convert.ToDateTime(row("v_time"))
                    ' A null value is drawn at 0 here, while the Y range above was computed from
                    ' non-null values only.
                    Dim val As Double = If(IsDBNull(row("v_value")), 0, Convert.ToDouble(row("v_value")))
                    Dim quality As String = row("v_quality").ToString()

                    Dim newPoint As New DataPoint()
                    newPoint.SetValueXY(time, val)

                    ' Style point based on quality
                    If quality <> "GOOD" Then
                        newPoint.MarkerStyle = MarkerStyle.Cross
                        newPoint.MarkerColor = Color.Red
                        newPoint.MarkerSize = 8
                    End If

                    newSeries.Points.Add(newPoint)

                    ' Add to time index
                    If Not index.ContainsKey(time) Then
                        index.Add(time, indexCounter)
                    End If
                    indexCounter += 1
                Next

                ' Add last point if not included
                If downsample > 1 AndAlso (tagSeries.Rows.Length - 1) Mod downsample <> 0 Then
                    Dim lastRow As DataRow = tagSeries.Rows(tagSeries.Rows.Length - 1)
                    Dim lastTime As DateTime = Convert.ToDateTime(lastRow("v_time"))
                    Dim lastVal As Double = If(IsDBNull(lastRow("v_value")), 0, Convert.ToDouble(lastRow("v_value")))
                    Dim lastQuality As String = lastRow("v_quality").ToString()

                    Dim lastPoint As New DataPoint()
                    lastPoint.SetValueXY(lastTime, lastVal)

                    If lastQuality <> "GOOD" Then
                        lastPoint.MarkerStyle = MarkerStyle.Cross
                        lastPoint.MarkerColor = Color.Red
                        lastPoint.MarkerSize = 8
                    End If

                    newSeries.Points.Add(lastPoint)
                End If

                ' Add series to chart
                trendChart.Series.Add(newSeries)
                ' Keyed by the Series instance itself, so the index is valid only for series
                ' created in this run.
                timeIndex.Add(newSeries, index)
            Next

            ' Update scaling info
            lblScalingInfo.Text = $"Y: {currentYMin:F2} to {currentYMax:F2} | X: {currentTimeSpan.TotalHours:F1}h"

            ' Overwrites the earlier status text, including any downsampling or sparse-data note
            ' added above.
            lblInfo.Text = $"Plotted {seriesDataList.Count} tag(s) with {allValues.Count} total points"

        Catch ex As Exception
            ' The stack trace is shown to the user together with the message.
            MessageBox.Show("Error plotting trend: " & ex.Message & vbCrLf & ex.StackTrace, "Error",
                       MessageBoxButtons.OK, MessageBoxIcon.Error)
            lblInfo.Text = "Error plotting trend"
        End Try
    End Sub

    ''' <summary>
    ''' Sets the Y limits to the data minimum and maximum widened by 5% of the range. For example,
    ''' values 10 to 50 give range 40, padding 2 and limits 8 to 52.
    ''' </summary>
    Private Sub CalculateAdaptiveYAxis(allValues As List(Of Double))
        Try
            ' With no values, only the fields and textboxes are reset to 0 and 100. The method
            ' returns before ApplyYAxisRange, so the axis keeps its previous limits.
            If allValues.Count = 0 Then
                currentYMin = 0
                currentYMax = 100
                txtYMin.Text = currentYMin.ToString("F2")
                txtYMax.Text = currentYMax.ToString("F2")
                Return
            End If

            Dim minVal As Double = allValues.Min()
            Dim maxVal As Double = allValues.Max()

            ' Handle flat lines (all values same)
            If Math.Abs(maxVal - minVal) < 0.0001 Then
                currentYMin = minVal - 1
                currentYMax = maxVal + 1
            Else
                ' Calculate range with dynamic padding
                Dim range As Double = maxVal - minVal
                Dim padValue As Double = range * 0.05 ' 5% padding

                currentYMin = minVal - padValue
                currentYMax = maxVal + padValue
            End If

            ' Update Y-axis range textboxes
            txtYMin.Text = currentYMin.ToString("F2")
            txtYMax.Text = currentYMax.ToString("F2")

            ' Apply the range
            ApplyYAxisRange()

            ' Apply appropriate number format based on magnitude
            If Math.Abs(currentYMax) > 1000000 OrElse Math.Abs(currentYMin) > 1000000 Then
                trendChart.ChartAreas(0).AxisY.LabelStyle.Format = "0.##E+0"
            ElseIf Math.Abs(currentYMax - currentYMin) < 1 Then
                trendChart.ChartAreas(0).AxisY.LabelStyle.Format = "0.####"
            Else
                trendChart.ChartAreas(0).AxisY.LabelStyle.Format = "0.##"
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fixed Minimum and Maximum replace automatic Y scaling until the next plot or manual apply.
    ''' This method also refreshes the scaling label with the full plotted span.
    ''' </summary>
    Private Sub ApplyYAxisRange()
        Try
            trendChart.ChartAreas(0).AxisY.Minimum = currentYMin
            trendChart.ChartAreas(0).AxisY.Maximum = currentYMax

            ' Update scaling info
            lblScalingInfo.Text = $"Y: {currentYMin:F2} to {currentYMax:F2} | X: {currentTimeSpan.TotalHours:F1}h"
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user override the automatic Y limits. Only a pair that parses and has Max above Min
    ''' replaces currentYMin and currentYMax.
    ''' </summary>
    Private Sub btnApplyYAxis_Click(sender As Object, e As EventArgs) Handles btnApplyYAxis.Click
        Try
            ' Parse Y Min
            Dim newMin As Double
            ' Double.TryParse without a culture argument uses the current culture, so the decimal
            ' separator follows system settings. On failure, the box is restored to the value in
            ' effect.
            If Not Double.TryParse(txtYMin.Text, newMin) Then
                MessageBox.Show("Invalid Y Min value. Please enter a valid number.",
                               "Invalid Input", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtYMin.Text = currentYMin.ToString("F2")
                Exit Sub
            End If

            ' Parse Y Max
            Dim newMax As Double
            If Not Double.TryParse(txtYMax.Text, newMax) Then
                MessageBox.Show("Invalid Y Max value. Please enter a valid number.",
                               "Invalid Input", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtYMax.Text = currentYMax.ToString("F2")
                Exit Sub
            End If

            ' Validate range
            If newMax <= newMin Then
                MessageBox.Show("Y Max must be greater than Y Min.",
                               "Invalid Range", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Update values
            currentYMin = newMin
            currentYMax = newMax

            ' Apply the range
            ApplyYAxisRange()

            lblInfo.Text = $"Y-axis updated: {currentYMin:F2} to {currentYMax:F2}"

        Catch ex As Exception
            MessageBox.Show("Error applying Y-axis range: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Used when every series has a single point, where density-based spacing has nothing to work
    ''' with. The grid interval comes only from the length of the requested range.
    ''' </summary>
    Private Sub ApplyManualXAxisForSparseData(span As TimeSpan)
        Try
            ' Apply appropriate X-axis settings for sparse data
            Dim xAxis As Axis = trendChart.ChartAreas(0).AxisX

            ' Calculate wide interval based on actual time range
            Dim totalHours As Double = span.TotalHours
            Dim intervalMinutes As Double

            ' Each band picks a step that gives at most about 4 to 6 lines. For example, a 6-hour
            ' range falls in the 12-hour band and uses 180-minute lines.
            If totalHours <= 1 Then
                intervalMinutes = 15 ' 15 minute intervals up to 1 hour
            ElseIf totalHours <= 4 Then
                intervalMinutes = 60 ' 1 hour intervals up to 4 hours
            ElseIf totalHours <= 12 Then
                intervalMinutes = 180 ' 3 hour intervals up to 12 hours
            ElseIf totalHours <= 24 Then
                intervalMinutes = 360 ' 6 hour intervals up to 24 hours
            ElseIf totalHours <= 72 Then
                intervalMinutes = 720 ' 12 hour intervals up to 3 days
            Else
                intervalMinutes = 1440 ' 1 day intervals for longer ranges
            End If

            ' Convert minutes to days for X-axis interval
            xAxis.Interval = intervalMinutes / 1440
            xAxis.IntervalType = DateTimeIntervalType.Days
            xAxis.LabelStyle.Format = "dd/MM/yyyy" & vbLf & "HH:mm:ss"

            ' Keep gridlines visible
            xAxis.MajorGrid.LineDashStyle = ChartDashStyle.Solid
            ' The major grid still follows its checkbox. The minor grid is forced off here
            ' regardless of chkMinorGrid.
            xAxis.MajorGrid.Enabled = chkMajorGrid.Checked

            ' Disable minor grid for sparse data to avoid clutter
            xAxis.MinorGrid.Enabled = False
        Catch ex As Exception
        End Try
    End Sub

    ' Helper class for crosshair values
    Private Class CrosshairValueData
        ''' <summary>
        ''' One crosshair row: the nearest point of one series, its time and value, quality inferred
        ''' from its marker, the series color, and a unit that Chart_MouseMove always sets empty.
        ''' </summary>
        Public Property SeriesName As String
        Public Property Time As DateTime
        Public Property Value As Double
        Public Property Quality As String
        Public Property SeriesColor As Color
        Public Property Unit As String
    End Class

    ' Helper class for X-axis settings
    Private Class XAxisSettingsData
        ''' <summary>
        ''' Both intervals are in minutes. ApplyXAxisSettings divides them by 1440 to get the
        ''' chart's day-based Interval.
        ''' </summary>
        Public Property MajorInterval As Double
        Public Property MinorInterval As Double
        Public Property Format As String
        Public Property MajorGridStyle As ChartDashStyle
        Public Property MinorGridStyle As ChartDashStyle
    End Class

    ' Helper class for storing series data
    Private Class SeriesData
        ''' <summary>
        ''' Carries one tag's fetched rows and its assigned color from the fetch loop to the
        ''' plotting loop in btnPlotTrend_Click.
        ''' </summary>
        Public Property TagName As String
        Public Property Rows As DataRow()
        Public Property Color As Color
    End Class

    ' ========== ADAPTIVE X-AXIS SCALING METHODS ==========

    Private Function GetOptimalXAxisInterval(span As TimeSpan) As XAxisSettingsData
        ' Aims for about ten major lines. It takes span minutes / 10 and picks a step from a fixed
        ' ladder of round values. Each band bound is the midpoint between neighbouring steps (1.5
        ' between 1 and 2, 45 between 30 and 60), so the nearest step wins. Minor lines split each
        ' major step into 3 to 5 parts.
        Dim settings As New XAxisSettingsData()

        Try
            Dim totalMinutes As Double = span.TotalMinutes

            ' Target number of major gridlines
            Dim targetMajorLines As Integer = 10

            ' Calculate ideal interval in minutes
            Dim idealIntervalMinutes As Double = totalMinutes / targetMajorLines

            ' Pick major and minor intervals (in minutes)
            If idealIntervalMinutes <= 1.5 Then
                settings.MajorInterval = 1
                settings.MinorInterval = 0.25
            ElseIf idealIntervalMinutes <= 3.5 Then
                settings.MajorInterval = 2
                settings.MinorInterval = 0.5
            ElseIf idealIntervalMinutes <= 7.5 Then
                settings.MajorInterval = 5
                settings.MinorInterval = 1
            ElseIf idealIntervalMinutes <= 12.5 Then
                settings.MajorInterval = 10
                settings.MinorInterval = 2
            ElseIf idealIntervalMinutes <= 22.5 Then
                settings.MajorInterval = 15
                settings.MinorInterval = 5
            ElseIf idealIntervalMinutes <= 45 Then
                settings.MajorInterval = 30
                settings.MinorInterval = 10
            ElseIf idealIntervalMinutes <= 75 Then
                settings.MajorInterval = 60
                settings.MinorInterval = 15
            ElseIf idealIntervalMinutes <= 105 Then
                settings.MajorInterval = 90
                settings.MinorInterval = 30
            ElseIf idealIntervalMinutes <= 150 Then
                settings.MajorInterval = 120
                settings.MinorInterval = 30
            ElseIf idealIntervalMinutes <= 210 Then
                settings.MajorInterval = 180
                settings.MinorInterval = 60
            ElseIf idealIntervalMinutes <= 300 Then
                settings.MajorInterval = 240
                settings.MinorInterval = 60
            ElseIf idealIntervalMinutes <= 420 Then
                settings.MajorInterval = 360
                settings.MinorInterval = 120
            ElseIf idealIntervalMinutes <= 600 Then
                settings.MajorInterval = 480
                settings.MinorInterval = 120
            ElseIf idealIntervalMinutes <= 1080 Then
                settings.MajorInterval = 720
                settings.MinorInterval = 180
            ElseIf idealIntervalMinutes <= 2160 Then
                settings.MajorInterval = 1440
                settings.MinorInterval = 360
            ElseIf idealIntervalMinutes <= 4320 Then
                settings.MajorInterval = 2880
                settings.MinorInterval = 720
            Else
                settings.MajorInterval = Math.Ceiling(totalMinutes / 10)
                settings.MinorInterval = settings.MajorInterval / 4
            End If

            ' Label format
            settings.Format = "dd/MM/yyyy" & vbLf & "HH:mm:ss"

            ' Set grid line styles
            settings.MajorGridStyle = ChartDashStyle.Solid
            settings.MinorGridStyle = ChartDashStyle.Dot

        Catch ex As Exception
        End Try

        ' If anything throws, the partly filled object is still returned. A minor interval left at
        ' 0 makes ApplyXAxisSettings turn the minor grid off.
        Return settings
    End Function

    ''' <summary>
    ''' Divides minutes by 1440 because DateTime X values are stored as OLE Automation dates, where
    ''' 1.0 is one day. For example, 60 minutes becomes about 0.0417.
    ''' </summary>
    Private Sub ApplyXAxisSettings(settings As XAxisSettingsData)
        Try
            Dim xAxis As Axis = trendChart.ChartAreas(0).AxisX

            ' Manually assign calculated intervals (disable auto-adjustment)
            xAxis.Interval = settings.MajorInterval / (24.0 * 60.0) ' Convert minutes to days for interval
            xAxis.IntervalType = DateTimeIntervalType.Days

            xAxis.LabelStyle.Format = settings.Format

            xAxis.MajorGrid.LineDashStyle = settings.MajorGridStyle

            ' The minor grid still follows its checkbox. A non-positive minor interval turns it
            ' off regardless.
            If settings.MinorInterval > 0 Then
                xAxis.MinorGrid.Enabled = chkMinorGrid.Checked
                xAxis.MinorGrid.Interval = settings.MinorInterval / (24.0 * 60.0)
                xAxis.MinorGrid.IntervalType = DateTimeIntervalType.Days
                xAxis.MinorGrid.LineDashStyle = settings.MinorGridStyle
            Else
                xAxis.MinorGrid.Enabled = False
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Re-runs the same interval ladder on the visible span after each zoom or scroll, so grid
    ''' density follows the view instead of the whole plot.
    ''' </summary>
    Private Sub UpdateAxisScalingOnZoom()
        Try
            Dim area As ChartArea = trendChart.ChartAreas(0)

            ' Get current X-axis view range
            Dim xMin As Double = area.AxisX.ScaleView.ViewMinimum
            Dim xMax As Double = area.AxisX.ScaleView.ViewMaximum

            ' Check if view is reset or invalid
            If xMin = 0 AndAlso xMax = 0 Then
                ' View was reset - don't recalculate intervals
                Return
            End If

            ' Check if values are valid
            If Double.IsNaN(xMin) OrElse Double.IsNaN(xMax) Then
                ' A NaN bound would make FromOADate throw, so the update is skipped.
                Return
            End If

            ' Convert to DateTime
            Dim viewStart As DateTime = DateTime.FromOADate(xMin)
            Dim viewEnd As DateTime = DateTime.FromOADate(xMax)
            Dim viewTimeSpan As TimeSpan = viewEnd - viewStart

            ' Check if zoom state changed
            Dim currentZoomState As String = $"{xMin:F6}:{xMax:F6}"
            ' Repeated events for an identical view return early, which avoids reapplying the same
            ' intervals.
            If currentZoomState = previousZoomState Then
                Return
            End If
            previousZoomState = currentZoomState

            ' Use the same adaptive logic as initial plot
            Dim settings As XAxisSettingsData = GetOptimalXAxisInterval(viewTimeSpan)

            ' Apply the calculated settings
            ApplyXAxisSettings(settings)

            ' Update scaling info
            If currentTimeSpan.TotalSeconds > 0 Then
                ' Share of the plotted range now visible. For example, a 6-hour view of a 24-hour
                ' plot shows 25%. The guard skips this before any plot, while currentTimeSpan is
                ' still zero.
                Dim zoomPercent As Double = (viewTimeSpan.TotalSeconds / currentTimeSpan.TotalSeconds) * 100
                lblScalingInfo.Text = $"Y: {currentYMin:F2} to {currentYMax:F2} | Zoom: {zoomPercent:F0}%"
            End If

        Catch ex As Exception
            ' Ignore errors during zoom update
        End Try
    End Sub

    ' ========== END OF ADAPTIVE X-AXIS METHODS ==========

    Private Sub Chart_MouseMove(sender As Object, e As MouseEventArgs)
        ' With the crosshair box unticked, both overlays are hidden on every move and nothing else
        ' runs.
        Try
            If Not chkCrosshair.Checked Then
                crosshairPanel.Visible = False
                crosshairLine.Visible = False
                Return
            End If
        Catch
        End Try
        Try
            ' Throttle tooltip updates for performance
            If (DateTime.Now - lastTooltipUpdate).TotalMilliseconds < tooltipUpdateInterval Then
                Return
            End If
            ' The timestamp is recorded before the work, so the 100 ms gap counts from the start
            ' of each rebuild.
            lastTooltipUpdate = DateTime.Now

            Dim chartArea As ChartArea = trendChart.ChartAreas(0)
            ' ChartArea.Position is in percent of the chart control's size, so each part is
            ' scaled. For example, X = 3 on an 800-pixel-wide chart puts the left edge at 24
            ' pixels.
            Dim areaPosition As RectangleF = chartArea.Position.ToRectangleF()
            Dim areaRect As New Rectangle(
            CInt(trendChart.Width * areaPosition.X / 100),
            CInt(trendChart.Height * areaPosition.Y / 100),
            CInt(trendChart.Width * areaPosition.Width / 100),
            CInt(trendChart.Height * areaPosition.Height / 100))

            ' Check if mouse is within chart area
            If Not areaRect.Contains(e.Location) Then
                crosshairPanel.Visible = False
                crosshairLine.Visible = False
                Return
            End If

            ' Draw vertical crosshair line
            crosshairLine.Location = New Point(e.X, areaRect.Top)
            crosshairLine.Height = areaRect.Height
            crosshairLine.Visible = True
            crosshairLine.BringToFront()

            ' Get X value at mouse position
            Dim xValue As Double = chartArea.AxisX.PixelPositionToValue(e.X)
            Dim targetTime As DateTime = DateTime.FromOADate(xValue)

            ' Collect values from ALL series at this time (optimized)
            Dim crosshairData As New List(Of CrosshairValueData)()

            ' Hidden or empty series are skipped, so the readout lists only drawn series.
            For Each series As Series In trendChart.Series
                If Not series.Enabled OrElse series.Points.Count = 0 Then Continue For

                ' Find nearest point using binary search if index exists
                Dim nearestPoint As DataPoint = FindNearestPoint(series, targetTime)

                If nearestPoint IsNot Nothing Then
                    ' Quality is not stored on the point. It is recovered from the Cross marker
                    ' that btnPlotTrend_Click gives non-GOOD points, so the readout can only show
                    ' GOOD or BAD.
                    Dim quality As String = If(nearestPoint.MarkerStyle = MarkerStyle.Cross, "BAD", "GOOD")
                    Dim valueData As New CrosshairValueData()
                    valueData.SeriesName = series.Name
                    valueData.Time = DateTime.FromOADate(nearestPoint.XValue)
                    valueData.Value = nearestPoint.YValues(0)
                    valueData.Quality = quality
                    valueData.SeriesColor = series.Color
                    valueData.Unit = ""
                    crosshairData.Add(valueData)
                End If
            Next

            ' Show tooltip with all values
            If crosshairData.Count > 0 Then
                ShowCrosshairTooltip(crosshairData, e.Location)
            Else
                crosshairPanel.Visible = False
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses the time index when the series has one. The linear scan serves only a series missing
    ''' from timeIndex: it compares distances in seconds and keeps the first point on a tie.
    ''' </summary>
    Private Function FindNearestPoint(chartSeries As Series, targetTime As DateTime) As DataPoint
        If chartSeries.Points.Count = 0 Then Return Nothing

        Dim nearestPoint As DataPoint = Nothing

        Try
            ' Use time index if available for binary search
            If timeIndex.ContainsKey(chartSeries) Then
                Return FindNearestPointFast(chartSeries, targetTime)
            End If

            ' Fallback to linear search
            Dim minDiff As Double = Double.MaxValue
            For Each pt As DataPoint In chartSeries.Points
                Dim pointTime As DateTime = DateTime.FromOADate(pt.XValue)
                Dim diff As Double = Math.Abs((pointTime - targetTime).TotalSeconds)

                If diff < minDiff Then
                    minDiff = diff
                    nearestPoint = pt
                End If
            Next
        Catch ex As Exception
        End Try

        Return nearestPoint
    End Function

    ''' <summary>
    ''' Binary search over the sorted index keys, then a neighbour check. For keys 10:00, 10:05,
    ''' 10:10 and target 10:06: mid 1 (10:05) is before the target, so low becomes 2. Mid 2 (10:10)
    ''' is after it; its predecessor is nearer (1 min vs 4 min), so 1 is kept. The next-key check
    ''' leaves 1, giving Points(index(10:05)).
    ''' </summary>
    Private Function FindNearestPointFast(chartSeries As Series, targetTime As DateTime) As DataPoint
        Try
            Dim index As SortedList(Of DateTime, Integer) = timeIndex(chartSeries)
            If index.Count = 0 Then Return Nothing

            ' Binary search for nearest time
            Dim keys As IList(Of DateTime) = index.Keys
            Dim low As Integer = 0
            Dim high As Integer = keys.Count - 1
            Dim nearestIndex As Integer = 0

            While low <= high
                Dim mid As Integer = (low + high) \ 2
                Dim midTime As DateTime = keys(mid)

                If midTime = targetTime Then
                    nearestIndex = mid
                    Exit While
                ElseIf midTime < targetTime Then
                    low = mid + 1
                    nearestIndex = mid
                Else
                    high = mid - 1
                    ' When mid overshoots, the nearer of mid and its predecessor is kept, so a
                    ' target between two keys is resolved even if the loop ends on this branch.
                    If mid > 0 Then
                        ' Compare with previous point to find nearest
                        Dim diffCurrentSeconds As Double = Math.Abs((keys(mid) - targetTime).TotalSeconds)
                        Dim diffPrevAbs As Double = Math.Abs((keys(mid - 1) - targetTime).TotalSeconds)
                        nearestIndex = If(diffCurrentSeconds < diffPrevAbs, mid, mid - 1)
                    Else
                        nearestIndex = 0
                    End If
                End If
            End While

            ' Check whether the next point is closer
            If nearestIndex < keys.Count - 1 Then
                ' Compare with next point
                Dim diffCurrentSeconds As Double = Math.Abs((keys(nearestIndex) - targetTime).TotalSeconds)
                ' The loop can finish on the last key before the target. This step moves to the
                ' following key when that one is nearer.
                Dim diffNextAbs As Double = Math.Abs((keys(nearestIndex + 1) - targetTime).TotalSeconds)
                If diffNextAbs < diffCurrentSeconds Then
                    nearestIndex += 1
                End If
            End If

            ' Translates the chosen time back into its position in Points. The bounds check
            ' returns Nothing if that position is past the end of the series.
            Dim originalIndex As Integer = index(keys(nearestIndex))
            If originalIndex < chartSeries.Points.Count Then
                Return chartSeries.Points(originalIndex)
            End If
        Catch ex As Exception
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds the readout from scratch each time: a time header, a separator, then one row per
    ''' series with a colour box, a value and a quality mark. The whole box is then placed beside
    ''' the cursor.
    ''' </summary>
    Private Sub ShowCrosshairTooltip(crosshairData As List(Of CrosshairValueData), mousePos As Point)
        Try
            ' Clear existing labels, disposing the old table and its rows
            For Each oldControl As Control In crosshairPanel.Controls.Cast(Of Control)().ToList()
                ' Old controls are disposed, not only removed, because the table and all its
                ' labels are recreated on every update.
                oldControl.Dispose()
            Next
            crosshairPanel.Controls.Clear()
            crosshairLabels.Clear()

            ' Limit number of displayed series to avoid overflow (show top 20 max)
            Dim displayData As List(Of CrosshairValueData) = crosshairData
            Dim hasMore As Boolean = False
            ' At most 20 rows are built. The header then says how many series were found in total.
            If crosshairData.Count > 20 Then
                displayData = crosshairData.Take(20).ToList()
                hasMore = True
            End If

            ' Create table layout
            Dim table As New TableLayoutPanel()
            table.AutoSize = True
            table.ColumnCount = 1
            table.Padding = New Padding(5)

            ' Add time header
            Dim timeLabel As New Label()
            ' The header shows the nearest-point time of the first listed series, not the time
            ' under the cursor. Series sampled at other times may differ from it.
            timeLabel.Text = $"📅 {crosshairData(0).Time:dd/MM/yyyy HH:mm:ss}"
            If hasMore Then timeLabel.Text &= $" (Showing 20 of {crosshairData.Count})"
            timeLabel.Font = New Font("Segoe UI", 10, FontStyle.Bold)
            timeLabel.AutoSize = True
            timeLabel.Padding = New Padding(0, 0, 0, 5)
            table.Controls.Add(timeLabel)

            ' Add separator line
            Dim separator As New Label()
            separator.Text = "─────────────────────────────"
            separator.Font = New Font("Consolas", 8)
            separator.AutoSize = True
            table.Controls.Add(separator)

            ' Add value for each series
            For Each data As CrosshairValueData In displayData
                ' Create row container
                Dim rowPanel As New Panel()
                rowPanel.AutoSize = True
                rowPanel.Height = 25

                ' Color indicator (small colored square)
                Dim colorBox As New Label()
                colorBox.BackColor = data.SeriesColor
                colorBox.Width = 15
                colorBox.Height = 15
                colorBox.Location = New Point(5, 5)
                rowPanel.Controls.Add(colorBox)

                ' Series name and value
                Dim valueLabel As New Label()
                ' Always two decimals, independent of the Y-axis label format chosen in
                ' CalculateAdaptiveYAxis.
                Dim formattedValue As String = data.Value.ToString("F2")
                Dim unitText As String = If(String.IsNullOrEmpty(data.Unit), "", " " & data.Unit)

                valueLabel.Text = $"{data.SeriesName}: {formattedValue}{unitText}"
                valueLabel.Font = New Font("Segoe UI", 9)
                valueLabel.AutoSize = True
                valueLabel.Location = New Point(25, 3)
                rowPanel.Controls.Add(valueLabel)

                ' Quality indicator
                If Not String.IsNullOrEmpty(data.Quality) Then
                    Dim qualityLabel As New Label()
                    qualityLabel.Text = If(data.Quality = "GOOD", "✓", "✗")
                    qualityLabel.ForeColor = If(data.Quality = "GOOD", Color.Green, Color.Red)
                    qualityLabel.Font = New Font("Segoe UI", 10, FontStyle.Bold)
                    qualityLabel.AutoSize = True
                    ' Placed 10 pixels to the right of the value label's right edge as it stands
                    ' after its text is set.
                    qualityLabel.Location = New Point(valueLabel.Right + 10, 2)
                    rowPanel.Controls.Add(qualityLabel)
                End If

                table.Controls.Add(rowPanel)
            Next

            ' Add scrollbar if many series
            If crosshairData.Count > 15 Then
                table.AutoScroll = True
                table.MaximumSize = New Size(400, 500)
            End If

            crosshairPanel.Controls.Add(table)

            ' Position tooltip near mouse cursor
            Dim tooltipX As Integer = mousePos.X + 20
            Dim tooltipY As Integer = mousePos.Y + 20

            ' Ensure tooltip stays within chart bounds
            If tooltipX + crosshairPanel.Width > trendChart.Width Then
                tooltipX = mousePos.X - crosshairPanel.Width - 20
            End If
            If tooltipY + crosshairPanel.Height > trendChart.Height Then
                tooltipY = mousePos.Y - crosshairPanel.Height - 20
            End If

            crosshairPanel.Location = New Point(Math.Max(0, tooltipX), Math.Max(0, tooltipY))
            crosshairPanel.Visible = True
            crosshairPanel.BringToFront()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hides both overlays only when the pointer has really left the chart's client area.
    ''' </summary>
    Private Sub Chart_MouseLeave(sender As Object, e As EventArgs)
        Try
            ' The chart also gets MouseLeave when the crosshair line is moved under the pointer.
            If trendChart.ClientRectangle.Contains(trendChart.PointToClient(MousePosition)) Then Return
            crosshairPanel.Visible = False
            crosshairLine.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restores both axes to their full scale. Chart_MouseClick calls this with Nothing arguments,
    ''' which the handler never reads.
    ''' </summary>
    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        Try
            ' Reset zoom to show full data range
            For Each area As ChartArea In trendChart.ChartAreas
                area.AxisX.ScaleView.ZoomReset()
                area.AxisY.ScaleView.ZoomReset()
            Next

            lblInfo.Text = "Zoom reset to full view"

        Catch ex As Exception
            MessageBox.Show("Error resetting zoom: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ============== TIME RANGE PRESETS ==============
    ' These buttons set the time range to the last hours

    Private Sub btnZoomPreset1_Click(sender As Object, e As EventArgs) Handles btnZoomPreset1.Click
        ' Last Hour
        Try
            ' Splits date and time the way btnPlotTrend_Click recombines them. For example, at
            ' 00:30 the range runs from the previous day at 23:30 to today at 00:30. Only the
            ' pickers change; the user must still press plot.
            Dim currentTime As DateTime = DateTime.Now
            dtFrom.Value = currentTime.AddHours(-1).Date
            dtTo.Value = currentTime.Date
            ttFrom.Value = currentTime.AddHours(-1)
            ttTo.Value = currentTime
            lblInfo.Text = "Time range set to: Last Hour"
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnZoomPreset2_Click(sender As Object, e As EventArgs) Handles btnZoomPreset2.Click
        ' Last 4 Hours
        Try
            ' Same pattern as the last-hour preset with a 4-hour offset, so a start before
            ' midnight also moves dtFrom to the previous day.
            Dim currentTime As DateTime = DateTime.Now
            dtFrom.Value = currentTime.AddHours(-4).Date
            dtTo.Value = currentTime.Date
            ttFrom.Value = currentTime.AddHours(-4)
            ttTo.Value = currentTime
            lblInfo.Text = "Time range set to: Last 4 Hours"
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnZoomPreset3_Click(sender As Object, e As EventArgs) Handles btnZoomPreset3.Click
        ' Last 8 Hours
        Try
            ' Same pattern with an 8-hour offset.
            Dim currentTime As DateTime = DateTime.Now
            dtFrom.Value = currentTime.AddHours(-8).Date
            dtTo.Value = currentTime.Date
            ttFrom.Value = currentTime.AddHours(-8)
            ttTo.Value = currentTime
            lblInfo.Text = "Time range set to: Last 8 Hours"
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnZoomPreset4_Click(sender As Object, e As EventArgs) Handles btnZoomPreset4.Click
        ' Last 12 Hours
        Try
            ' Same pattern with a 12-hour offset.
            Dim currentTime As DateTime = DateTime.Now
            dtFrom.Value = currentTime.AddHours(-12).Date
            dtTo.Value = currentTime.Date
            ttFrom.Value = currentTime.AddHours(-12)
            ttTo.Value = currentTime
            lblInfo.Text = "Time range set to: Last 12 Hours"
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Chart_MouseClick(sender As Object, e As MouseEventArgs)
        ' Right-click to reset zoom
        If e.Button = MouseButtons.Right Then
            btnReset_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Applies to both axes at once. ApplyXAxisSettings and ApplyManualXAxisForSparseData read this
    ''' box again whenever they rebuild the X axis.
    ''' </summary>
    Private Sub chkMajorGrid_CheckedChanged(sender As Object, e As EventArgs) Handles chkMajorGrid.CheckedChanged
        Try
            If trendChart.ChartAreas.Count > 0 Then
                trendChart.ChartAreas(0).AxisX.MajorGrid.Enabled = chkMajorGrid.Checked
                trendChart.ChartAreas(0).AxisY.MajorGrid.Enabled = chkMajorGrid.Checked
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies to both axes at once. ApplyXAxisSettings reads this box again, while the sparse-data
    ''' path forces the X minor grid off.
    ''' </summary>
    Private Sub chkMinorGrid_CheckedChanged(sender As Object, e As EventArgs) Handles chkMinorGrid.CheckedChanged
        Try
            If trendChart.ChartAreas.Count > 0 Then
                trendChart.ChartAreas(0).AxisX.MinorGrid.Enabled = chkMinorGrid.Checked
                trendChart.ChartAreas(0).AxisY.MinorGrid.Enabled = chkMinorGrid.Checked
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Saves the chart as an image. The format follows the chosen file's extension, and the
    ''' crosshair readout is hidden while the dialog and the save run.
    ''' </summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Try
            ' Check if chart has data
            If trendChart.Series.Count = 0 Then
                MessageBox.Show("No trend data to export. Please plot a trend first.", "Warning",
                               MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Temporarily hide crosshair panel during export
            Dim wasPanelVisible As Boolean = crosshairPanel.Visible
            crosshairPanel.Visible = False

            ' Create save file dialog
            Dim saveDialog As New SaveFileDialog()
            saveDialog.Filter = "PNG Image|*.png|JPEG Image|*.jpg|BMP Image|*.bmp"
            saveDialog.Title = "Export Trend Chart"
            saveDialog.FileName = $"Trend_{DateTime.Now:yyyyMMdd_HHmmss}"

            If saveDialog.ShowDialog() = DialogResult.OK Then
                ' Determine image format
                Dim imageFormat As ChartImageFormat = ChartImageFormat.Png
                ' The format follows the typed extension. Any other extension, or none, is written
                ' as PNG.
                Select Case Path.GetExtension(saveDialog.FileName).ToLower()
                    Case ".jpg", ".jpeg"
                        imageFormat = ChartImageFormat.Jpeg
                    Case ".bmp"
                        imageFormat = ChartImageFormat.Bmp
                End Select

                ' Save the chart image
                trendChart.SaveImage(saveDialog.FileName, imageFormat)

                ' Success is reported only after SaveImage returns. A failing save goes to the
                ' Catch below instead.
                MessageBox.Show("Chart exported successfully!", "Success",
                               MessageBoxButtons.OK, MessageBoxIcon.Information)

                lblInfo.Text = $"Exported: {Path.GetFileName(saveDialog.FileName)}"
            End If

            ' Restore crosshair panel visibility
            crosshairPanel.Visible = wasPanelVisible

        Catch ex As Exception
            MessageBox.Show("Error exporting chart: " & ex.Message, "Error",
                           MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnSelectTags_Click(sender As Object, e As EventArgs) Handles btnSelectTags.Click
        Try
            ' Show Tag Selection Dialog
            Using tagSelectionForm As New pTagSelection(GlobalTags.SysTagList, loadedTags)
                If tagSelectionForm.ShowDialog() = DialogResult.OK Then
                    ' Get loaded tags from dialog
                    loadedTags = tagSelectionForm.SelectedDataTable

                    If loadedTags IsNot Nothing AndAlso loadedTags.Rows.Count > 0 Then
                        ' Copy leaves loadedTags without the Select column, so the next dialog
                        ' receives the table as it returned it.
                        selectedTags = loadedTags.Copy()
                        ' Add Select column if it doesn't exist in the DataTable (before binding)
                        If Not selectedTags.Columns.Contains("Select") Then
                            Dim selectColumn As New DataColumn("Select", GetType(Boolean))
                            ' Adding a column with a DefaultValue fills the existing rows, so
                            ' every fetched tag starts ticked.
                            selectColumn.DefaultValue = True
                            selectedTags.Columns.Add(selectColumn)
                            selectColumn.SetOrdinal(0) ' Move to first position
                        End If

                        ' Rebind the grid to the new data
                        dgvData.DataSource = Nothing
                        ' Clearing DataSource first makes the grid regenerate its columns for the
                        ' new table, including the added Select column.
                        dgvData.DataSource = selectedTags

                        ' Update columns
                        dgvData.AutoGenerateColumns = True
                        ConfigureColumns()
                    End If
                End If
            End Using

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only Select and sys_tag stay visible. The id columns that btnPlotTrend_Click reads stay in
    ''' the table but are hidden.
    ''' </summary>
    Private Sub ConfigureColumns()
        Try
            ' Make all columns read-only, Select too: CellClick flips the checkbox, so the grid
            ' must not flip it as well.
            For Each column As DataGridViewColumn In dgvData.Columns
                column.ReadOnly = True
            Next

            ' Hide unwanted columns
            Dim visibleColumns As New List(Of String)({"Select", "sys_tag"})

            For Each column As DataGridViewColumn In dgvData.Columns
                If Not visibleColumns.Contains(column.Name) Then
                    column.Visible = False
                End If
            Next

            ' Configure visible columns
            If dgvData.Columns.Contains("Select") Then
                dgvData.Columns("Select").DisplayIndex = 0
                dgvData.Columns("Select").HeaderText = "Select"
                dgvData.Columns("Select").Width = 60
            End If

            If dgvData.Columns.Contains("sys_tag") Then
                dgvData.Columns("sys_tag").DisplayIndex = 1
                dgvData.Columns("sys_tag").HeaderText = "Tag Name"
                dgvData.Columns("sys_tag").Width = 100
                dgvData.Columns("sys_tag").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Toggles through the bound DataRowView, so the change lands in selectedTags, where
    ''' btnPlotTrend_Click reads it. Header clicks (row -1) are ignored. A DBNull Select makes CBool
    ''' throw, and the click is only logged.
    ''' </summary>
    Private Sub dgvData_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvData.CellClick
        Try
            If e.RowIndex < 0 Then Return
            Dim currentRow As DataGridViewRow = dgvData.Rows(e.RowIndex)

            ' Toggle checkbox when clicking on any cell in the row
            Dim drv As DataRowView = CType(currentRow.DataBoundItem, DataRowView)
            Dim currentValue As Boolean = CBool(drv("Select"))
            drv("Select") = Not currentValue

            dgvData.Refresh()

        Catch ex As Exception
            Console.WriteLine("Error toggling checkbox: " & ex.Message)
        End Try
    End Sub

    ' Commit checkbox edits immediately
    Private Sub dgvData_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvData.CurrentCellDirtyStateChanged
        Try
            ' Commits a pending checkbox edit at once, so the bound row holds the new value
            ' without waiting for the cell to lose focus.
            If dgvData.IsCurrentCellDirty Then
                dgvData.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
