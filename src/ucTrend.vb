' Builds a chart-based trend viewer for one device: loading the control sets up the date and time
' pickers, the chart, the tag list and the button styling. Load Tags reads the chosen device's id,
' stores it, and fills the tag checklist from FetchLatestByDevice. Plot Trend then draws one line
' series per checked tag with data, using that stored id and the combined date and time range.
' Reset, right-click and Export all act on the chart built at load. Changing the station empties
' and disables the checklist, so tags must be loaded again before another plot.
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting

Public Class ucTrend
    Private v_sql As New Vsql()
    ''' <summary>
    ''' Set only by Load Tags, and read by Plot Trend instead of the combo. 0 or less means no
    ''' device has been loaded. A station change does not reset it, but it empties the checklist,
    ''' which blocks plotting.
    ''' </summary>
    Private selectedDeviceId As Integer = 0
    ''' <summary>
    ''' Created in code by InitializeChart during Load rather than placed on the form. It stays
    ''' Nothing if Load fails before that step, and the button handlers assume it exists.
    ''' </summary>
    Private trendChart As Chart

    ' Selected tags for trending
    Private selectedTags As New List(Of TrendTagInfo)()

    ' Internal structure to hold tag info
    Public Structure TrendTagInfo
        Public v_pt_id As Long
        Public tagName As String
        Public yAxisType As String ' "Primary" or "Secondary"
        Public color As Color
        Public unit As String
    End Structure

    ''' <summary>
    ''' The steps run in this order inside one Try. If an earlier step throws, the later ones are
    ''' skipped, leaving the chart or checklist unconfigured after the error box is shown.
    ''' </summary>
    Private Sub ucTrend_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Initialize device dropdown
            CbStation.Sub_refresh()

            ' Setup date/time pickers
            SetupDateTimePickers()

            ' Initialize chart
            InitializeChart()

            ' Setup tag selection panel
            SetupTagSelection()

            ' Setup UI enhancements
            SetupUI()

        Catch ex As Exception
            MessageBox.Show($"Error loading trend control: {ex.Message}", "Error",
                          MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub SetupDateTimePickers()
        ' Set format for date pickers
        dtFrom.Format = DateTimePickerFormat.Custom
        ' Day-first display. The range itself is built from the Value properties, so the format
        ' affects only what the user sees.
        dtFrom.CustomFormat = "dd/MM/yyyy"
        dtTo.Format = DateTimePickerFormat.Custom
        dtTo.CustomFormat = "dd/MM/yyyy"

        ' Set format for time pickers
        ttFrom.Format = DateTimePickerFormat.Custom
        ttFrom.CustomFormat = "HH:mm:ss"
        ttTo.Format = DateTimePickerFormat.Custom
        ttTo.CustomFormat = "HH:mm:ss"

        ' Set default values (from yesterday until the end of today)
        Dim endTime As DateTime = DateTime.Now

        ' Only the date part of dtFrom/dtTo and the time-of-day part of ttFrom/ttTo are used when
        ' plotting. The default range therefore runs from yesterday 00:00:00 to today 23:59:59.
        dtFrom.Value = endTime.AddDays(-1).Date
        dtTo.Value = endTime.Date
        ttFrom.Value = endTime.AddDays(-1).Date
        ' Adding 23:59:59 to today's midnight gives a To time of 23:59:59. The same value on
        ' ttFrom would give From 00:00:00.
        ttTo.Value = endTime.Date.Add(New TimeSpan(23, 59, 59))
    End Sub

    Private Sub InitializeChart()
        ' Create chart
        trendChart = New Chart()
        trendChart.Dock = DockStyle.Fill

        ' Create chart area
        Dim chartArea As New ChartArea("MainArea")

        ' Configure X Axis (Time)
        chartArea.AxisX.Title = "Time"
        chartArea.AxisX.TitleFont = New Font("Segoe UI", 10, FontStyle.Bold)
        ' Axis labels show the time only. For ranges spanning several days, the date is available
        ' through the title and each point's tooltip.
        chartArea.AxisX.LabelStyle.Format = "HH:mm:ss"
        chartArea.AxisX.MajorGrid.LineColor = Color.LightGray
        chartArea.AxisX.MajorGrid.LineDashStyle = ChartDashStyle.Dot

        ' Make X axis scrollable and zoomable
        chartArea.AxisX.IntervalAutoMode = IntervalAutoMode.VariableCount
        ' Together with CursorX.IsUserSelectionEnabled below, this lets a mouse drag on the X axis
        ' zoom into the selected span. The scrollbar then pans within it until the zoom is reset.
        chartArea.AxisX.ScaleView.Zoomable = True
        chartArea.AxisX.ScrollBar.Enabled = True
        chartArea.AxisX.ScrollBar.ButtonStyle = ScrollBarButtonStyles.SmallScroll

        ' Configure primary Y Axis (Voltage)
        chartArea.AxisY.Title = "Voltage (V)"
        chartArea.AxisY.TitleFont = New Font("Segoe UI", 10, FontStyle.Bold)
        chartArea.AxisY.MajorGrid.LineColor = Color.LightGray
        chartArea.AxisY.MajorGrid.LineDashStyle = ChartDashStyle.Dot
        chartArea.AxisY.ScaleView.Zoomable = True
        chartArea.AxisY.ScrollBar.Enabled = True

        ' Configure secondary Y Axis (Temperature)
        chartArea.AxisY2.Title = "Temperature (°C)"
        chartArea.AxisY2.TitleFont = New Font("Segoe UI", 10, FontStyle.Bold)
        ' Y2 is enabled even when no series uses it. Series are assigned to it by tag name in
        ' btnPlotTrend_Click.
        chartArea.AxisY2.Enabled = AxisEnabled.True
        chartArea.AxisY2.MajorGrid.Enabled = False
        chartArea.AxisY2.ScaleView.Zoomable = True

        ' Enable cursor
        chartArea.BackColor = Color.White
        chartArea.CursorX.IsUserEnabled = True
        chartArea.CursorX.IsUserSelectionEnabled = True
        chartArea.CursorX.LineColor = Color.Red
        chartArea.CursorX.LineDashStyle = ChartDashStyle.Dash
        ' Alpha 100 of 255 makes the drag-selection band a semi-transparent yellow, so the lines
        ' remain visible beneath it.
        chartArea.CursorX.SelectionColor = Color.FromArgb(100, 255, 255, 0)
        chartArea.CursorY.IsUserEnabled = True
        chartArea.CursorY.IsUserSelectionEnabled = True
        chartArea.CursorY.LineColor = Color.Red
        chartArea.CursorY.LineDashStyle = ChartDashStyle.Dash

        trendChart.ChartAreas.Add(chartArea)

        ' Configure Legend
        Dim legend As New Legend("MainLegend")
        legend.Docking = Docking.Top
        legend.Alignment = StringAlignment.Center
        legend.Font = New Font("Segoe UI", 9)
        legend.BackColor = Color.Transparent
        trendChart.Legends.Add(legend)

        ' Add chart title
        Dim chartTitle As New Title()
        chartTitle.Text = "SCADA Trend Viewer"
        chartTitle.Font = New Font("Segoe UI", 14, FontStyle.Bold)
        chartTitle.ForeColor = Color.DarkBlue
        trendChart.Titles.Add(chartTitle)

        ' Set chart background
        trendChart.BackColor = Color.WhiteSmoke
        trendChart.BorderlineColor = Color.DarkGray
        trendChart.BorderlineWidth = 2
        trendChart.BorderlineDashStyle = ChartDashStyle.Solid

        ' The chart fills pnlChart, so resizing that panel resizes the chart.
        pnlChart.Controls.Add(trendChart)

        ' Right-click resets zoom
        AddHandler trendChart.MouseClick, AddressOf Chart_MouseClick
    End Sub

    Private Sub SetupTagSelection()
        ' Configure CheckedListBox for tag selection
        clbTags.CheckOnClick = True
        clbTags.Font = New Font("Segoe UI", 10)
        ' Kept disabled until btnLoadTags_Click has filled it, and disabled again when the station
        ' changes.
        clbTags.Enabled = False
    End Sub

    Private Sub SetupUI()
        ' Style buttons
        btnLoadTags.BackColor = Color.SteelBlue
        btnLoadTags.ForeColor = Color.White
        btnLoadTags.FlatStyle = FlatStyle.Flat
        btnLoadTags.Font = New Font("Segoe UI", 10, FontStyle.Bold)

        btnPlotTrend.BackColor = Color.Green
        btnPlotTrend.ForeColor = Color.White
        btnPlotTrend.FlatStyle = FlatStyle.Flat
        btnPlotTrend.Font = New Font("Segoe UI", 10, FontStyle.Bold)

        btnReset.BackColor = Color.Orange
        btnReset.ForeColor = Color.White
        btnReset.FlatStyle = FlatStyle.Flat
        btnReset.Font = New Font("Segoe UI", 10, FontStyle.Bold)

        btnExport.BackColor = Color.DarkCyan
        btnExport.ForeColor = Color.White
        btnExport.FlatStyle = FlatStyle.Flat
        btnExport.Font = New Font("Segoe UI", 10, FontStyle.Bold)
    End Sub

    Private Sub btnLoadTags_Click(sender As Object, e As EventArgs) Handles btnLoadTags.Click
        Try
            ' Get selected device ID
            selectedDeviceId = CbStation.Get_s_id

            ' Get_s_id returning 0 or a negative value is treated as no valid selection. The
            ' previous selectedDeviceId is overwritten either way.
            If selectedDeviceId <= 0 Then
                MessageBox.Show("Please select a valid device/station.", "Warning",
                              MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Fetch the latest tags for this device
            Dim dtTags As DataTable = v_sql.FetchLatestByDevice(selectedDeviceId)

            ' An empty or Nothing result keeps the current checklist and its checks as they were.
            ' Clearing happens only once rows exist.
            If dtTags Is Nothing OrElse dtTags.Rows.Count = 0 Then
                MessageBox.Show("No tags found for selected device.", "Information",
                              MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' Clear existing items
            clbTags.Items.Clear()
            selectedTags.Clear()

            ' Populate CheckedListBox with the tags
            For Each row As DataRow In dtTags.Rows
                ' Tag names are trimmed before display, and the trimmed text is later matched
                ' against the history rows' v_tag values.
                Dim tagName As String = row("v_tag").ToString().Trim()
                ' Every tag starts unchecked, so the user must tick at least one before plotting.
                clbTags.Items.Add(tagName, False)
            Next

            clbTags.Enabled = True
            lblTagCount.Text = $"Available Tags: {clbTags.Items.Count}"

        Catch ex As Exception
            MessageBox.Show($"Error loading tags: {ex.Message}", "Error",
                          MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Requires Load Tags to have run for the current station. The checklist supplies the tag
    ''' names, and selectedDeviceId supplies the device.
    ''' </summary>
    Private Sub btnPlotTrend_Click(sender As Object, e As EventArgs) Handles btnPlotTrend.Click
        Try
            ' Validate selection
            If clbTags.CheckedItems.Count = 0 Then
                MessageBox.Show("Please select at least one tag to plot.", "Warning",
                              MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Get time range
            Dim fromDate As DateTime = dtFrom.Value.Date.Add(ttFrom.Value.TimeOfDay)
            ' The date comes from the date picker and the time from the time picker. For example,
            ' dtTo 10/03 and ttTo 08:30 give 10/03 08:30.
            Dim toDate As DateTime = dtTo.Value.Date.Add(ttTo.Value.TimeOfDay)

            ' Equal From and To values are rejected as well as reversed ones.
            If toDate <= fromDate Then
                MessageBox.Show("'To' date/time must be after 'From' date/time.", "Invalid Range",
                              MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Clear existing chart series
            trendChart.Series.Clear()
            selectedTags.Clear()

            ' Predefined colors for series
            Dim colors() As Color = {
                Color.Blue, Color.Red, Color.Green, Color.Orange,
                Color.Purple, Color.Brown, Color.Magenta, Color.Teal
            }
            ' Advances only when a series is actually added. Tags without data therefore do not
            ' consume a color.
            Dim colorIndex As Integer = 0

            ' Update chart title with device name
            trendChart.Titles(0).Text = $"Trend: {CbStation.Text} ({fromDate:dd/MM/yyyy HH:mm} - {toDate:dd/MM/yyyy HH:mm})"

            ' Plot each selected tag
            For Each checkedItem In clbTags.CheckedItems
                Dim tagName As String = CStr(checkedItem)

                ' Look up this tag among the latest values of the device
                Dim dtLatest As DataTable = v_sql.FetchLatestByDevice(selectedDeviceId)
                Dim ptId As Long = -1
                For Each latestRow As DataRow In dtLatest.Rows
                    If latestRow("v_tag").ToString().Trim() = tagName Then
                        Exit For
                    End If
                Next

                ' Fetch history of the device for the time range
                Dim dt As DataTable = v_sql.FetchByDevice(selectedDeviceId, fromDate, toDate)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    ' Filter data for this tag
                    Dim tagData() As DataRow = dt.Select($"v_tag = '{tagName.Replace("'", "''")}'")

                    ' A tag with no rows in range gets no series, and the loop moves on silently.
                    If tagData.Length > 0 Then
                        ' Create new series for this tag
                        Dim series As New Series(tagName)
                        series.ChartType = SeriesChartType.Line
                        series.BorderWidth = 2
                        ' The eight colors cycle. For example, the ninth plotted series gets
                        ' colorIndex 8, and 8 Mod 8 = 0 gives Blue again.
                        series.Color = colors(colorIndex Mod colors.Length)
                        series.MarkerStyle = MarkerStyle.Circle
                        series.MarkerSize = 4

                        ' Determine which Y-axis to use based on tag name
                        If tagName.ToLower().Contains("volt") Or tagName.ToLower().Contains("current") Then
                            series.YAxisType = AxisType.Primary
                        Else
                            series.YAxisType = AxisType.Secondary
                        End If

                        ' Add data points
                        For Each row As DataRow In tagData
                            Dim v_time As DateTime = Convert.ToDateTime(row("v_time"))
                            ' A null reading is plotted as 0, not as a gap. The tooltip then also
                            ' shows 0.
                            Dim value As Double = If(IsDBNull(row("v_value")), 0, Convert.ToDouble(row("v_value")))
                            ' Quality is read with ToString, so a null quality becomes empty text
                            ' and is treated as not GOOD below.
                            Dim quality As String = row("v_quality").ToString()

                            Dim point As New DataPoint()
                            point.SetValueXY(v_time, value)

                            ' Mark points whose quality is not GOOD
                            If quality <> "GOOD" Then
                                point.MarkerStyle = MarkerStyle.Cross
                                point.MarkerColor = Color.Red
                                point.MarkerSize = 8
                            End If

                            ' Add tooltip
                            point.ToolTip = $"{tagName}{vbNewLine}Time: {v_time:dd/MM/yyyy HH:mm:ss}{vbNewLine}Value: {value}{vbNewLine}Quality: {quality}"

                            series.Points.Add(point)
                        Next

                        trendChart.Series.Add(series)
                        colorIndex += 1
                    End If
                End If
            Next

            ' Check if any data was plotted
            If trendChart.Series.Count = 0 Then
                MessageBox.Show("No data found for selected tags in the specified time range.", "No Data",
                              MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' Update info label
                lblInfo.Text = $"Plotted {trendChart.Series.Count} tag(s) with data"
            End If

        Catch ex As Exception
            MessageBox.Show($"Error plotting trend: {ex.Message}", "Error",
                          MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        Try
            ' Reset zoom for all axes
            For Each chartArea As ChartArea In trendChart.ChartAreas
                ' All three axes are reset, so a zoom made by dragging on either Y axis is undone
                ' along with the time axis.
                chartArea.AxisX.ScaleView.ZoomReset()
                chartArea.AxisY.ScaleView.ZoomReset()
                chartArea.AxisY2.ScaleView.ZoomReset()
            Next
            lblInfo.Text = "Zoom reset"
        Catch ex As Exception
            MessageBox.Show($"Error resetting zoom: {ex.Message}", "Error",
                          MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Try
            ' Checks for series rather than points, so it also blocks export after a plot that
            ' found no data.
            If trendChart.Series.Count = 0 Then
                MessageBox.Show("No trend data to export. Please plot a trend first.", "Warning",
                              MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Create save dialog
            Dim saveDialog As New SaveFileDialog()
            saveDialog.Filter = "PNG Image|*.png|JPEG Image|*.jpg|BMP Image|*.bmp"
            saveDialog.Title = "Export Trend Chart"
            ' The station name and the current time make the default name unique per second. No
            ' extension is set here, so the chosen filter or the user's typed extension decides.
            saveDialog.FileName = $"Trend_{CbStation.Text}_{DateTime.Now:yyyyMMdd_HHmmss}"

            If saveDialog.ShowDialog() = DialogResult.OK Then
                ' Determine format based on file extension
                Dim format As System.Windows.Forms.DataVisualization.Charting.ChartImageFormat =
                    System.Windows.Forms.DataVisualization.Charting.ChartImageFormat.Png

                ' The format follows the final extension, not the selected filter entry. Any
                ' extension other than .jpg, .jpeg or .bmp, including none, is saved as PNG.
                Dim ext As String = Path.GetExtension(saveDialog.FileName).ToLower()
                Select Case ext
                    Case ".jpg", ".jpeg"
                        format = System.Windows.Forms.DataVisualization.Charting.ChartImageFormat.Jpeg
                    Case ".bmp"
                        format = System.Windows.Forms.DataVisualization.Charting.ChartImageFormat.Bmp
                End Select

                ' Save chart image
                trendChart.SaveImage(saveDialog.FileName, format)

                MessageBox.Show("Chart exported successfully!", "Success",
                              MessageBoxButtons.OK, MessageBoxIcon.Information)
                lblInfo.Text = $"Exported to: {Path.GetFileName(saveDialog.FileName)}"
            End If
        Catch ex As Exception
            MessageBox.Show($"Error exporting chart: {ex.Message}", "Error",
                          MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Chart_MouseClick(sender As Object, e As MouseEventArgs)
        ' Right-click to reset zoom
        If e.Button = MouseButtons.Right Then
            ' The reset handler ignores its arguments, so passing Nothing is enough. Left clicks
            ' fall through and are handled by the chart's own cursor and zoom behavior.
            btnReset_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub CbStation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CbStation.SelectedIndexChanged
        ' Reset tag selection when device changes
        clbTags.Items.Clear()
        clbTags.Enabled = False
        lblTagCount.Text = "Available Tags: 0"
    End Sub

End Class
