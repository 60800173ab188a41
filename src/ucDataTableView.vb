' Builds a time-aligned table of stored values for user-chosen tags and exports it as CSV. The
' user picks tags through a selection dialog, ticks which ones to load, and chooses a date/time
' range, a slot size and an aggregation method. btnLoadData_Click checks these and passes them to
' LoadTabularData. LoadTabularData fetches each ticked tag's raw rows once, lays out slots with
' GenerateTimeBuckets, AlignToBucket and AddInterval, and fills one cell per slot and tag through
' GetAggregatedValue. The combo boxes are filled in the same order as the timeIntervals and
' aggMethods lists, so a combo index is used directly as a list index. FormatDataTableColumns
' styles the bound result table and ExportToExcel writes it out.
Imports System.IO
Imports System.Text

Public Class ucDataTableView

    ' Enum for interval types
    Private Enum IntervalType
        ''' <summary>
        ''' Chooses how a slot's start is aligned and how the next slot is reached: Minutes and
        ''' Hours step by a fixed number of minutes, Days by whole days, and Months and Years by
        ''' calendar steps.
        ''' </summary>
        Minutes
        Hours
        Days
        Months
        Years
    End Enum

    ' Class to store time interval settings
    Private Class TimeIntervalSetting
        Public Property Name As String
        ''' <summary>
        ''' Slot length in minutes. It always feeds the row estimate. For Minutes and Hours it is
        ''' also the step and alignment width, and for Days it is divided by 1440 to get the day
        ''' count. Months and Years ignore it when stepping, so 43200 and 525600 only approximate
        ''' their length in the estimate.
        ''' </summary>
        Public Property Minutes As Double
        ''' <summary>
        ''' Format string applied to the grid's Time column; the CSV export uses its own fixed date
        ''' format instead.
        ''' </summary>
        Public Property DisplayFormat As String
        Public Property IntervalType As IntervalType
    End Class

    ' Class to store aggregation settings
    Private Class AggregationMethod
        Public Property Name As String
        ''' <summary>
        ''' Matched literally in GetAggregatedValue; a code with no matching case yields an empty
        ''' cell.
        ''' </summary>
        Public Property Code As String ' CLOSEST, AVERAGE, MINIMUM, MAXIMUM, FIRST, LAST
    End Class

    ' Class to store time bucket data
    Private Class TimeBucket
        Public Property BucketTime As DateTime
        Public Property TagValues As Dictionary(Of String, Double?)
    End Class

    ''' <summary>
    ''' Data-access object: LoadTabularData calls FetchByDeviceParaID on it once per ticked tag for
    ''' the whole range, and reads v_time and v_value from the rows it returns.
    ''' </summary>
    Dim v_sql As New Vsql

    ' Class-level variables
    Private loadedTags As DataTable = Nothing
    ''' <summary>
    ''' loadedTags is what the selection dialog returned, and it is handed back to the dialog as the
    ''' prior selection. selectedTags is a copy that also carries the Select checkbox column, so
    ''' tick state stays out of the dialog's table. Picking tags again rebuilds the copy and resets
    ''' every tick.
    ''' </summary>
    Private selectedTags As DataTable = Nothing
    ''' <summary>
    ''' Index-aligned with cboInterval.Items, so reordering one without the other makes the combo
    ''' choose the wrong setting.
    ''' </summary>
    Private timeIntervals As New List(Of TimeIntervalSetting)
    Private aggMethods As New List(Of AggregationMethod)

    ' Control Load Event
    Private Sub ucDataTableView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The list initializers must run before Load can be pressed, since btnLoadData_Click
        ' indexes the lists by combo position. Each helper swallows its own errors, so one failing
        ' setup step does not stop the ones after it.
        Try
            SetupDateTimePickers()
            InitializeTimeIntervals()
            InitializeAggregationMethods()
            SetupUI()
        Catch ex As Exception
            MessageBox.Show("Error loading data table view: " & ex.Message, "Error",
                       MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' Setup DateTimePickers with default values
    Private Sub SetupDateTimePickers()
        Try
            ' Set format for date pickers
            dtFrom.Format = DateTimePickerFormat.Custom
            dtFrom.CustomFormat = "dd/MM/yyyy"

            dtTo.Format = DateTimePickerFormat.Custom
            dtTo.CustomFormat = "dd/MM/yyyy"

            ' Set format for time pickers
            ttFrom.Format = DateTimePickerFormat.Custom
            ttFrom.CustomFormat = "HH:mm:ss"

            ttTo.Format = DateTimePickerFormat.Custom
            ttTo.CustomFormat = "HH:mm:ss"

            ' Set default values (today from 00:00 to 23:59)
            Dim today As DateTime = DateTime.Now
            ' The default range covers the whole current day, 00:00:00 to 23:59:59, which with the
            ' default 1 Hour slot gives 24 rows.
            dtFrom.Value = today.Date
            dtTo.Value = today.Date

            ttFrom.Value = today.Date
            ttTo.Value = today.Date.AddHours(23).AddMinutes(59).AddSeconds(59)

        Catch ex As Exception
            ' Ignore error, use default values
        End Try
    End Sub

    ' Initialize time intervals
    Private Sub InitializeTimeIntervals()
        Try
            ' Clearing first keeps the list and the combo from gaining duplicate entries if this
            ' runs again.
            timeIntervals.Clear()

            ' Define standard intervals
            timeIntervals.Add(New TimeIntervalSetting With {
                .Name = "10 Minutes", .Minutes = 10, .DisplayFormat = "dd/MM/yyyy HH:mm", .IntervalType = IntervalType.Minutes
            })
            timeIntervals.Add(New TimeIntervalSetting With {
                .Name = "20 Minutes", .Minutes = 20, .DisplayFormat = "dd/MM/yyyy HH:mm", .IntervalType = IntervalType.Minutes
            })
            timeIntervals.Add(New TimeIntervalSetting With {
                .Name = "30 Minutes", .Minutes = 30, .DisplayFormat = "dd/MM/yyyy HH:mm", .IntervalType = IntervalType.Minutes
            })
            timeIntervals.Add(New TimeIntervalSetting With {
                .Name = "1 Hour", .Minutes = 60, .DisplayFormat = "dd/MM/yyyy HH:mm", .IntervalType = IntervalType.Hours
            })
            timeIntervals.Add(New TimeIntervalSetting With {
                .Name = "2 Hours", .Minutes = 120, .DisplayFormat = "dd/MM/yyyy HH:mm", .IntervalType = IntervalType.Hours
            })
            timeIntervals.Add(New TimeIntervalSetting With {
                .Name = "4 Hours", .Minutes = 240, .DisplayFormat = "dd/MM/yyyy HH:mm", .IntervalType = IntervalType.Hours
            })
            timeIntervals.Add(New TimeIntervalSetting With {
                .Name = "8 Hours", .Minutes = 480, .DisplayFormat = "dd/MM/yyyy HH:mm", .IntervalType = IntervalType.Hours
            })
            timeIntervals.Add(New TimeIntervalSetting With {
                .Name = "12 Hours", .Minutes = 720, .DisplayFormat = "dd/MM/yyyy HH:mm", .IntervalType = IntervalType.Hours
            })
            timeIntervals.Add(New TimeIntervalSetting With {
                .Name = "1 Day", .Minutes = 1440, .DisplayFormat = "dd/MM/yyyy", .IntervalType = IntervalType.Days
            })
            timeIntervals.Add(New TimeIntervalSetting With {
                .Name = "7 Days", .Minutes = 10080, .DisplayFormat = "dd/MM/yyyy", .IntervalType = IntervalType.Days
            })
            timeIntervals.Add(New TimeIntervalSetting With {
                .Name = "1 Month", .Minutes = 43200, .DisplayFormat = "MMM yyyy", .IntervalType = IntervalType.Months
            })
            timeIntervals.Add(New TimeIntervalSetting With {
                .Name = "1 Year", .Minutes = 525600, .DisplayFormat = "yyyy", .IntervalType = IntervalType.Years
            })

            ' Add to ComboBox
            cboInterval.Items.Clear()
            For Each interval In timeIntervals
                cboInterval.Items.Add(interval.Name)
            Next
            ' Index 3 is the fourth entry added above, 1 Hour.
            cboInterval.SelectedIndex = 3 ' Default to 1 Hour

        Catch ex As Exception
            ' Ignore error
        End Try
    End Sub

    ' Initialize aggregation methods
    Private Sub InitializeAggregationMethods()
        Try
            aggMethods.Clear()

            aggMethods.Add(New AggregationMethod With {
                .Name = "Closest Value", .Code = "CLOSEST"
            })
            aggMethods.Add(New AggregationMethod With {
                .Name = "Average", .Code = "AVERAGE"
            })
            aggMethods.Add(New AggregationMethod With {
                .Name = "Minimum", .Code = "MINIMUM"
            })
            aggMethods.Add(New AggregationMethod With {
                .Name = "Maximum", .Code = "MAXIMUM"
            })
            aggMethods.Add(New AggregationMethod With {
                .Name = "First", .Code = "FIRST"
            })
            aggMethods.Add(New AggregationMethod With {
                .Name = "Last", .Code = "LAST"
            })

            ' Add to ComboBox
            cboAggMethod.Items.Clear()
            For Each method In aggMethods
                cboAggMethod.Items.Add(method.Name)
            Next
            ' Index 0 is the first entry added above, Closest Value; aggMethods and the combo
            ' share this order.
            cboAggMethod.SelectedIndex = 0 ' Default to Closest Value

        Catch ex As Exception
            ' Ignore error
        End Try
    End Sub

    ' Setup UI components
    Private Sub SetupUI()
        Try
            ' Setup DataGridView for selected tags
            dgvSelectedTags.AutoGenerateColumns = True
            dgvSelectedTags.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            dgvSelectedTags.MultiSelect = False
            dgvSelectedTags.AllowUserToResizeRows = False

            ' Setup DataGridView for data table
            dgvDataTable.AutoGenerateColumns = True
            dgvDataTable.SelectionMode = DataGridViewSelectionMode.CellSelect
            dgvDataTable.AllowUserToResizeColumns = True
            dgvDataTable.AllowUserToResizeRows = False

            ' Set column headers style
            dgvDataTable.ColumnHeadersDefaultCellStyle.Font = New Font("Segoe UI", 9, FontStyle.Bold)
            dgvDataTable.ColumnHeadersDefaultCellStyle.BackColor = Color.LightSteelBlue
            dgvDataTable.AlternatingRowsDefaultCellStyle.BackColor = Color.AliceBlue
            dgvDataTable.DefaultCellStyle.SelectionBackColor = Color.CornflowerBlue

        Catch ex As Exception
            ' Ignore error
        End Try
    End Sub

    ' Load Tags Button Click
    Private Sub btnSelectTags_Click(sender As Object, e As EventArgs) Handles btnSelectTags.Click
        Try
            ' The dialog receives the global tag list plus the previous selection; Using disposes
            ' it whether or not the user confirms.
            Using dlg As New pTagSelection(GlobalTags.SysTagList, loadedTags)
                If dlg.ShowDialog() = DialogResult.OK Then
                    ' Cancelling leaves loadedTags, selectedTags and the grid as they were.
                    ' Confirming replaces the selection even when the new one is empty.
                    loadedTags = dlg.SelectedDataTable

                    If loadedTags IsNot Nothing AndAlso loadedTags.Rows.Count > 0 Then
                        ' Create copy of loaded tags
                        selectedTags = loadedTags.Copy()
                        ' Check if "Select" column exists, if not add it (before binding, so the grid
                        ' makes a column for it)
                        If Not selectedTags.Columns.Contains("Select") Then
                            Dim selectColumn As New DataColumn("Select", GetType(Boolean))
                            ' A column with a default, added to a table that already has rows,
                            ' fills those rows with the default, so every tag starts ticked.
                            selectColumn.DefaultValue = True
                            selectedTags.Columns.Add(selectColumn)

                            ' Move to first position
                            selectColumn.SetOrdinal(0)
                        End If

                        ' Display in DataGridView
                        dgvSelectedTags.DataSource = Nothing
                        dgvSelectedTags.DataSource = selectedTags
                        dgvSelectedTags.AutoGenerateColumns = True

                        ' Configure columns
                        ConfigureSelectedTagsColumns()

                        lblInfo.Text = $"Selected {selectedTags.Rows.Count} tag(s)"
                    Else
                        ' With selectedTags set to Nothing, btnLoadData_Click stops at its first
                        ' check.
                        selectedTags = Nothing
                        lblInfo.Text = "No tags selected"
                    End If
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show("Error selecting tags: " & ex.Message, "Error",
                       MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' Configure columns for selected tags display
    Private Sub ConfigureSelectedTagsColumns()
        Try
            ' Make all columns read-only, "Select" too: CellClick flips the checkbox, so the grid
            ' must not flip it as well.
            For Each column As DataGridViewColumn In dgvSelectedTags.Columns
                column.ReadOnly = True
            Next

            ' Hide unnecessary columns
            Dim columnsToShow As New List(Of String) From {
            "Select", "sys_tag"
        }

            For Each column As DataGridViewColumn In dgvSelectedTags.Columns
                ' Hidden columns stay in the bound table, so LoadTabularData can still read d_id
                ' and p_pt_id from it.
                If Not columnsToShow.Contains(column.Name) Then
                    column.Visible = False
                End If
            Next

            ' Set display order and widths
            If dgvSelectedTags.Columns.Contains("Select") Then
                dgvSelectedTags.Columns("Select").DisplayIndex = 0
                dgvSelectedTags.Columns("Select").HeaderText = "Select"
                dgvSelectedTags.Columns("Select").Width = 60
            End If

            If dgvSelectedTags.Columns.Contains("sys_tag") Then
                dgvSelectedTags.Columns("sys_tag").DisplayIndex = 1
                dgvSelectedTags.Columns("sys_tag").HeaderText = "Tag Name"
                ' Fill lets the tag name take whatever width the 60-pixel checkbox column leaves.
                dgvSelectedTags.Columns("sys_tag").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If

        Catch ex As Exception
            ' Ignore error
        End Try
    End Sub

    ' Handle CellClick for checkbox
    Private Sub dgvSelectedTags_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSelectedTags.CellClick
        Try
            ' Header clicks have RowIndex -1 and are ignored. A click on any cell of a data row,
            ' not just the checkbox, flips that row's tick.
            If e.RowIndex >= 0 Then
                Dim row As DataGridViewRow = dgvSelectedTags.Rows(e.RowIndex)
                ' Writing through the DataRowView changes selectedTags itself, which
                ' btnLoadData_Click and LoadTabularData read.
                Dim rowView As DataRowView = CType(row.DataBoundItem, DataRowView)

                ' Toggle checkbox
                Dim currentValue As Boolean = CBool(rowView("Select"))
                rowView("Select") = Not currentValue

                ' Refresh repaints the grid so the changed checkbox shows at once.
                dgvSelectedTags.Refresh()
            End If
        Catch ex As Exception
            Console.WriteLine("Error toggling checkbox: " & ex.Message)
        End Try
    End Sub

    ' Handle CurrentCellDirtyStateChanged for auto-commit edit
    Private Sub dgvSelectedTags_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvSelectedTags.CurrentCellDirtyStateChanged
        Try
            ' Committing as soon as the cell turns dirty pushes an edited value into the bound row
            ' without waiting for the user to leave the cell.
            If dgvSelectedTags.IsCurrentCellDirty Then
                dgvSelectedTags.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        Catch ex As Exception
            ' Ignore error
        End Try
    End Sub


    ' Load Data Button Click
    Private Sub btnLoadData_Click(sender As Object, e As EventArgs) Handles btnLoadData.Click
        Try
            ' Check if tags are selected
            If selectedTags Is Nothing OrElse selectedTags.Rows.Count = 0 Then
                MessageBox.Show("Please select at least one tag.", "Warning",
                           MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Check if at least one tag is checked
            Dim checkedCount As Integer = 0
            For Each row As DataRow In selectedTags.Rows
                ' DBNull ticks are treated as unticked here rather than converted.
                If Not IsDBNull(row("Select")) AndAlso CBool(row("Select")) Then
                    checkedCount += 1
                End If
            Next

            If checkedCount = 0 Then
                MessageBox.Show("Please select at least one tag to load.", "No Tag Selected",
                           MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Get date/time range
            Dim fromDateTime As DateTime = dtFrom.Value.Date.Add(ttFrom.Value.TimeOfDay)
            Dim toDateTime As DateTime = dtTo.Value.Date.Add(ttTo.Value.TimeOfDay)

            ' Validate date range
            If toDateTime <= fromDateTime Then
                MessageBox.Show("'To' date/time must be after 'From' date/time.", "Invalid Range",
                           MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Get selected interval
            If cboInterval.SelectedIndex < 0 Then
                MessageBox.Show("Please select a time interval.", "Warning",
                           MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Valid only because the combo items were added in the same order as timeIntervals.
            Dim selectedInterval As TimeIntervalSetting = timeIntervals(cboInterval.SelectedIndex)

            ' Get selected aggregation method
            If cboAggMethod.SelectedIndex < 0 Then
                MessageBox.Show("Please select an aggregation method.", "Warning",
                           MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            Dim selectedAggMethod As AggregationMethod = aggMethods(cboAggMethod.SelectedIndex)

            ' Calculate estimated rows
            Dim totalMinutes As Double = (toDateTime - fromDateTime).TotalMinutes
            ' The estimate is rounded up. The default day, 00:00:00 to 23:59:59, is 1439.98
            ' minutes; with 60-minute slots that gives 23.99, rounded to 24. It can differ from
            ' the real count because alignment may pull the first slot earlier: 09:30 to 10:30
            ' estimates 1 row but yields slots at 09:00 and 10:00.
            Dim estimatedRows As Integer = CInt(Math.Ceiling(totalMinutes / selectedInterval.Minutes))

            ' Above 10,000 estimated rows the user must confirm, and No returns before any fetch.
            If estimatedRows > 10000 Then
                Dim warning As DialogResult = MessageBox.Show(
                $"This will generate approximately {estimatedRows:N0} rows. This may take some time and use significant memory." & vbCrLf & vbCrLf &
                "Do you want to continue?",
                "Large Dataset Warning",
                MessageBoxButtons.YesNo,
                MessageBoxIcon.Warning)

                If warning = DialogResult.No Then Return
            End If

            ' Show loading message
            lblInfo.Text = "⏳ Loading data, please wait..."
            ' DoEvents lets the label repaint before the load, which runs on the UI thread and
            ' holds the window until it ends.
            Application.DoEvents()

            Me.Cursor = Cursors.WaitCursor

            ' Load and process data
            Dim resultTable As DataTable = LoadTabularData(
            fromDateTime,
            toDateTime,
            selectedInterval,
            selectedAggMethod
        )

            ' Display in DataGridView
            dgvDataTable.DataSource = Nothing
            dgvDataTable.DataSource = resultTable

            ' Format columns AFTER setting DataSource
            FormatDataTableColumns(resultTable, selectedInterval)

            lblInfo.Text = $"Loaded {resultTable.Rows.Count:N0} rows with {checkedCount} tag(s) | Interval: {selectedInterval.Name} | Method: {selectedAggMethod.Name}"

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ' Resetting the cursor here covers failures anywhere after the wait cursor was set.
            Me.Cursor = Cursors.Default
            MessageBox.Show("Error loading data: " & ex.Message & vbCrLf & ex.StackTrace, "Error",
                       MessageBoxButtons.OK, MessageBoxIcon.Error)
            lblInfo.Text = "Error loading data"
        End Try
    End Sub

    ' Load tabular data with time buckets
    Private Function LoadTabularData(fromDateTime As DateTime, toDateTime As DateTime,
                           interval As TimeIntervalSetting,
                           aggMethod As AggregationMethod) As DataTable

        ' Column 0 is Time, followed by each ticked tag in selectedTags order.
        ' FormatDataTableColumns relies on Time being first.
        Dim resultTable As New DataTable()

        Try
            ' Add time column
            resultTable.Columns.Add("Time", GetType(DateTime))

            ' Get only checked tags with d_id and p_pt_id
            Dim selectedTagRows As New List(Of DataRow)
            ' Ticks are filtered by the same rule as in btnLoadData_Click, so the tag count shown
            ' in the status label matches the columns built here.
            For Each row As DataRow In selectedTags.Rows
                If Not IsDBNull(row("Select")) AndAlso CBool(row("Select")) Then
                    selectedTagRows.Add(row)
                End If
            Next

            ' Add columns for each tag
            For Each tagRow In selectedTagRows
                ' The tag name becomes the column name. Two ticked rows with the same sys_tag, or
                ' a tag named Time, make Columns.Add throw, and the load ends in the caller's
                ' error box.
                Dim tagName As String = tagRow("sys_tag").ToString()
                resultTable.Columns.Add(tagName, GetType(Double))
            Next

            ' Generate time buckets
            Dim timeBuckets As List(Of DateTime) = GenerateTimeBuckets(fromDateTime, toDateTime, interval)

            ' Load raw data for each tag
            Dim tagDataDict As New Dictionary(Of String, DataTable)

            For Each tagRow In selectedTagRows
                ' CStr plus Integer.Parse throws on DBNull or non-numeric IDs, which ends the
                ' whole load.
                Dim dId As Integer = Integer.Parse(CStr(tagRow("d_id")))
                Dim pPtId As Integer = Integer.Parse(CStr(tagRow("p_pt_id")))
                Dim tagName As String = tagRow("sys_tag").ToString()

                ' Fetch data from vsql
                Dim tagData As DataTable = v_sql.FetchByDeviceParaID(dId, pPtId, fromDateTime, toDateTime)

                ' Tags that return no rows are left out of the dictionary and get an empty cell in
                ' every row below.
                If tagData IsNot Nothing AndAlso tagData.Rows.Count > 0 Then
                    tagDataDict.Add(tagName, tagData)
                End If
            Next

            ' For each time bucket, calculate values
            For Each bucketTime In timeBuckets
                Dim newRow As DataRow = resultTable.NewRow()
                newRow("Time") = bucketTime

                ' Process each tag
                For Each tagRow In selectedTagRows
                    Dim tagName As String = tagRow("sys_tag").ToString()

                    If tagDataDict.ContainsKey(tagName) Then
                        Dim data As DataTable = tagDataDict(tagName)
                        Dim aggregatedValue As Double? = GetAggregatedValue(data, bucketTime, interval, aggMethod)

                        If aggregatedValue.HasValue Then
                            newRow(tagName) = aggregatedValue.Value
                        Else
                            newRow(tagName) = DBNull.Value
                        End If
                    Else
                        newRow(tagName) = DBNull.Value
                    End If
                Next

                resultTable.Rows.Add(newRow)
            Next

        Catch ex As Exception
            Throw
        End Try

        ' Errors inside reach the caller's error box rather than an empty or partly built table.
        Return resultTable
    End Function


    ' Generate time buckets based on interval
    Private Function GenerateTimeBuckets(startTime As DateTime, endTime As DateTime,
                                    interval As TimeIntervalSetting) As List(Of DateTime)
        Dim buckets As New List(Of DateTime)

        Try
            ' The first slot starts at or before startTime, so data just after From lands in a
            ' slot labelled earlier: From 09:47 with 20 Minutes starts at 09:40.
            Dim currentTime As DateTime = AlignToBucket(startTime, interval)

            ' The end is inclusive, so a slot starting exactly at endTime is still produced.
            While currentTime <= endTime
                buckets.Add(currentTime)
                currentTime = AddInterval(currentTime, interval)
            End While
        Catch ex As Exception
            ' Ignore error
        End Try

        Return buckets
    End Function

    ' Align time to bucket boundaries
    Private Function AlignToBucket(dt As DateTime, interval As TimeIntervalSetting) As DateTime
        Try
            ' Each case returns a time at or before dt, never after it.
            Select Case interval.IntervalType
                Case IntervalType.Minutes
                    ' Align to minute boundaries
                    Dim minutes As Integer = CInt(Math.Floor(dt.TimeOfDay.TotalMinutes / interval.Minutes)) * CInt(interval.Minutes)
                    Return dt.Date.AddMinutes(minutes)

                Case IntervalType.Hours
                    ' Align to hour boundaries
                    Dim hourInterval As Integer = CInt(Math.Floor(interval.Minutes / 60))
                    Dim hour As Integer = CInt(Math.Floor(dt.Hour / hourInterval)) * hourInterval
                    Return New DateTime(dt.Year, dt.Month, dt.Day, hour, 0, 0)

                Case IntervalType.Days
                    ' Days alignment is midnight of dt's own date whatever the day count, so 7
                    ' Days slots start on the From date, not on a fixed weekday.
                    Return dt.Date

                Case IntervalType.Months
                    Return New DateTime(dt.Year, dt.Month, 1)

                Case IntervalType.Years
                    Return New DateTime(dt.Year, 1, 1)

                Case Else
                    Return dt
            End Select
        Catch ex As Exception
            Return DateTime.MinValue
        End Try
    End Function

    ' Add interval to datetime
    Private Function AddInterval(dt As DateTime, interval As TimeIntervalSetting) As DateTime
        Try
            Select Case interval.IntervalType
                ' Minute and hour settings step by a fixed span. Months and Years use calendar
                ' arithmetic, so month lengths and leap years are respected.
                Case IntervalType.Minutes, IntervalType.Hours
                    Return dt.AddMinutes(interval.Minutes)

                Case IntervalType.Days
                    ' At 1440 minutes per day, 1 Day steps by 1 and 7 Days (10080) steps by 7.
                    Dim days As Integer = CInt(interval.Minutes / 1440)
                    Return dt.AddDays(days)

                Case IntervalType.Months
                    Return dt.AddMonths(1)

                Case IntervalType.Years
                    Return dt.AddYears(1)

                Case Else
                    Return dt.AddMinutes(interval.Minutes)
            End Select
        Catch ex As Exception
            Return DateTime.MinValue
        End Try
    End Function

    ' Get aggregated value for a time bucket
    Private Function GetAggregatedValue(tagData As DataTable, bucketTime As DateTime,
                                   interval As TimeIntervalSetting,
                                   aggMethod As AggregationMethod) As Double?

        Try
            ' Calculate bucket range
            Dim bucketStart As DateTime
            Dim nextBucketTime As DateTime

            ' Slot bounds are rebuilt from the slot time with the same stepping rules
            ' GenerateTimeBuckets used, so consecutive slots tile the range without gaps or
            ' overlap.
            Select Case interval.IntervalType
                Case IntervalType.Minutes, IntervalType.Hours
                    ' For minute and hour intervals the slot runs from bucketTime to the next
                    ' aligned time.
                    bucketStart = bucketTime
                    nextBucketTime = AddInterval(bucketTime, interval)

                Case IntervalType.Days
                    ' Day slots start at midnight and span the interval's day count.
                    bucketStart = bucketTime.Date
                    nextBucketTime = AddInterval(bucketStart, interval)

                Case IntervalType.Months
                    ' Month and year bounds come from the calendar, so each slot covers exactly
                    ' one calendar month or year.
                    bucketStart = New DateTime(bucketTime.Year, bucketTime.Month, 1)
                    nextBucketTime = bucketStart.AddMonths(1)

                Case IntervalType.Years
                    bucketStart = New DateTime(bucketTime.Year, 1, 1)
                    nextBucketTime = bucketStart.AddYears(1)

                Case Else
                    bucketStart = bucketTime
                    nextBucketTime = AddInterval(bucketTime, interval)
            End Select

            ' Filter data within bucket range
            Dim bucketData As New List(Of DataRow)

            For Each row As DataRow In tagData.Rows
                ' Every raw row is scanned for every slot. A v_time that cannot be converted
                ' throws, and the catch below leaves the whole slot empty.
                Dim timeValue As DateTime = Convert.ToDateTime(row("v_time"))

                ' The lower bound is inclusive and the upper bound, the next slot's start, is
                ' exclusive: a 1 Hour slot at 09:00 keeps rows with 09:00:00 <= time < 10:00:00.
                If timeValue >= bucketStart AndAlso timeValue < nextBucketTime Then
                    ' Null values are dropped before aggregating, so a slot holding only nulls
                    ' counts as empty.
                    If Not IsDBNull(row("v_value")) Then
                        bucketData.Add(row)
                    End If
                End If
            Next

            ' If no data in bucket, return Nothing
            If bucketData.Count = 0 Then
                ' Nothing becomes DBNull in the result table, which shows grey in the grid and
                ' blank in the CSV.
                Return Nothing
            End If

            ' Apply aggregation method
            Select Case aggMethod.Code
                Case "CLOSEST"
                    ' Every kept row lies at or after bucketStart, so the closest row is the
                    ' earliest one in the slot.
                    Return GetClosestValueFromList(bucketData, bucketStart)

                Case "AVERAGE"
                    ' Arithmetic mean of the non-null values: 2, 4 and 9 give 15 / 3 = 5.
                    Dim sum As Double = 0
                    For Each row As DataRow In bucketData
                        sum += Convert.ToDouble(row("v_value"))
                    Next
                    Return sum / bucketData.Count

                Case "MINIMUM"
                    ' The list is non-empty here, so this seed, like the one for MAXIMUM, is
                    ' always replaced by a real value.
                    Dim min As Double = Double.MaxValue
                    For Each row As DataRow In bucketData
                        Dim val As Double = Convert.ToDouble(row("v_value"))
                        If val < min Then min = val
                    Next
                    Return min

                Case "MAXIMUM"
                    Dim max As Double = Double.MinValue
                    For Each row As DataRow In bucketData
                        Dim val As Double = Convert.ToDouble(row("v_value"))
                        If val > max Then max = val
                    Next
                    Return max

                Case "FIRST"
                    ' OrderBy is stable, so among rows with the same time, FIRST takes the first
                    ' in table order and LAST the last.
                    Dim firstRow = bucketData.OrderBy(Function(r) Convert.ToDateTime(r("v_time"))).First()
                    Return Convert.ToDouble(firstRow("v_value"))

                Case "LAST"
                    Dim lastRow = bucketData.OrderBy(Function(r) Convert.ToDateTime(r("v_time"))).Last()
                    Return Convert.ToDouble(lastRow("v_value"))

                Case Else
                    Return Nothing
            End Select

        Catch ex As Exception
            ' Any conversion failure, such as a v_value that cannot become a Double, leaves this
            ' slot empty rather than stopping the load.
            Return Nothing
        End Try
    End Function

    ' Get closest value to target time
    Private Function GetClosestValue(tagData As DataTable, targetTime As DateTime) As Double?
        Try
            If tagData.Rows.Count = 0 Then Return Nothing

            Dim closestRow As DataRow = Nothing
            Dim minDiff As Double = Double.MaxValue

            For Each row As DataRow In tagData.Rows
                If Not IsDBNull(row("v_value")) Then
                    Dim rowTime As DateTime = Convert.ToDateTime(row("v_time"))
                    Dim diff As Double = Math.Abs((rowTime - targetTime).TotalSeconds)

                    If diff < minDiff Then
                        minDiff = diff
                        closestRow = row
                    End If
                End If
            Next

            If closestRow IsNot Nothing Then
                Return Convert.ToDouble(closestRow("v_value"))
            End If

        Catch ex As Exception
            ' Ignore error
        End Try

        Return Nothing
    End Function

    ' Get closest value from a list of rows
    Private Function GetClosestValueFromList(rows As List(Of DataRow), targetTime As DateTime) As Double?
        Try
            ' GetAggregatedValue returns before calling this for an empty slot, so the list it
            ' passes always has rows.
            If rows.Count = 0 Then Return Nothing

            Dim closestRow As DataRow = Nothing
            Dim minDiff As Double = Double.MaxValue

            For Each row As DataRow In rows
                Dim rowTime As DateTime = Convert.ToDateTime(row("v_time"))
                Dim diff As Double = Math.Abs((rowTime - targetTime).TotalSeconds)

                ' Nearness is absolute seconds from targetTime. Strict less-than keeps the
                ' earlier-listed row on a tie.
                If diff < minDiff Then
                    minDiff = diff
                    closestRow = row
                End If
            Next

            If closestRow IsNot Nothing Then
                Return Convert.ToDouble(closestRow("v_value"))
            End If

        Catch ex As Exception
            ' Ignore error
        End Try

        Return Nothing
    End Function

    ' Format DataTable columns with proper formatting
    Private Sub FormatDataTableColumns(resultTable As DataTable, interval As TimeIntervalSetting)

        Try
            With dgvDataTable
                ' Time column formatting
                If .Columns.Contains("Time") Then
                    .Columns("Time").HeaderText = "Date/Time"
                    .Columns("Time").Width = 150
                    .Columns("Time").DefaultCellStyle.Format = interval.DisplayFormat
                    .Columns("Time").DefaultCellStyle.BackColor = Color.LightYellow
                    .Columns("Time").DefaultCellStyle.Font = New Font("Segoe UI", 9, FontStyle.Bold)
                    .Columns("Time").Frozen = True
                End If

                ' Tag columns formatting
                For i As Integer = 1 To .Columns.Count - 1
                    Dim col As DataGridViewColumn = .Columns(i)

                    ' Set header and format
                    col.HeaderText = col.Name
                    col.Width = 120
                    ' Shows at most two decimals without padding: 12.345 shows as 12.35 and 7 as
                    ' 7.
                    col.DefaultCellStyle.Format = "0.##"
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                    ' Highlight cells without data
                    For Each dgvRow As DataGridViewRow In .Rows
                        If dgvRow.Cells(i).Value Is DBNull.Value OrElse dgvRow.Cells(i).Value Is Nothing Then
                            dgvRow.Cells(i).Style.BackColor = Color.LightGray
                            dgvRow.Cells(i).Style.ForeColor = Color.Gray
                        End If
                    Next
                Next

                ' Auto-size columns after data is loaded
                .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
            End With
        Catch ex As Exception
            ' Ignore error
        End Try
    End Sub

    ' Export Data Button Click
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Try
            ' Checks the grid before the save dialog opens; ExportToExcel checks the bound table
            ' again.
            If dgvDataTable.DataSource Is Nothing OrElse dgvDataTable.Rows.Count = 0 Then
                MessageBox.Show("No data to export. Please load data first.", "Warning",
                           MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Save file dialog
            Dim saveDialog As New SaveFileDialog()
            saveDialog.Filter = "CSV Files (Excel Compatible)|*.csv|All Files|*.*"
            saveDialog.Title = "Export Data Table"
            ' The default name carries a yyyyMMdd_HHmmss timestamp, so exports made in different
            ' seconds get different names.
            saveDialog.FileName = $"DataTable_{DateTime.Now:yyyyMMdd_HHmmss}.csv"

            If saveDialog.ShowDialog() = DialogResult.OK Then
                Me.Cursor = Cursors.WaitCursor
                lblInfo.Text = "⏳ Exporting to Excel..."
                ' DoEvents repaints the status label before the synchronous write.
                Application.DoEvents()

                ExportToExcel(saveDialog.FileName)

                Me.Cursor = Cursors.Default

                MessageBox.Show("Data exported successfully!" & vbCrLf & vbCrLf &
                           "File: " & IO.Path.GetFileName(saveDialog.FileName) & vbCrLf &
                           "You can open this file in Excel.",
                           "Success", MessageBoxButtons.OK, MessageBoxIcon.Information)

                lblInfo.Text = $"Exported: {IO.Path.GetFileName(saveDialog.FileName)}"
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("Error exporting data: " & ex.Message, "Error",
                       MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' Export to Excel using CSV format (can open in Excel)
    Private Sub ExportToExcel(filePath As String)
        Try
            ' The export reads the bound DataTable rather than grid cells, so grid formats and
            ' cell colours are not carried over, and rows go out in table order.
            Dim exportTable As DataTable = CType(dgvDataTable.DataSource, DataTable)
            If exportTable Is Nothing OrElse exportTable.Rows.Count = 0 Then
                MessageBox.Show("No data to export.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Export to CSV file (Excel can open this)
            Using writer As New StreamWriter(filePath, False, Encoding.UTF8)
                ' Write header row
                Dim headerLine As New List(Of String)
                For Each column As DataColumn In exportTable.Columns
                    headerLine.Add(column.ColumnName)
                Next
                ' Header cells are the table's column names: Time followed by each tag name.
                writer.WriteLine(String.Join(",", headerLine))

                ' Write data rows
                For Each row As DataRow In exportTable.Rows
                    Dim rowData As New List(Of String)

                    For Each column As DataColumn In exportTable.Columns
                        Dim value As String = ""

                        ' DBNull cells stay as an empty string, so a missing value appears as
                        ' nothing between two commas.
                        If Not IsDBNull(row(column)) Then
                            ' DateTime values are written as dd/MM/yyyy HH:mm:ss whatever the grid
                            ' shows, and Double or Decimal values use 0.##, so 12.345 becomes
                            ' 12.35. Both follow the current culture, so a comma decimal separator
                            ' makes the value get quoted below.
                            If column.DataType Is GetType(DateTime) Then
                                ' Format date columns
                                value = CDate(row(column)).ToString("dd/MM/yyyy HH:mm:ss")
                            ElseIf column.DataType Is GetType(Double) OrElse column.DataType Is GetType(Decimal) Then
                                ' Format numeric columns with up to 2 decimal places
                                value = Convert.ToDouble(row(column)).ToString("0.##")
                            Else
                                value = row(column).ToString()
                            End If
                        End If

                        ' Wrap values containing commas in quotes
                        If value.Contains(",") Then
                            ' Quoting keeps an embedded comma from splitting one value into two
                            ' CSV fields.
                            value = """" & value & """"
                        End If

                        rowData.Add(value)
                    Next

                    writer.WriteLine(String.Join(",", rowData))
                Next
            End Using

            ' Rename .xlsx file to .csv
            If filePath.ToLower().EndsWith(".xlsx") Then
                Dim csvPath As String = Path.ChangeExtension(filePath, ".csv")
                If IO.File.Exists(csvPath) Then
                    IO.File.Delete(csvPath)
                End If
                IO.File.Move(filePath, csvPath)
            End If

        Catch ex As Exception
            ' Errors while writing are reported here and are not rethrown to btnExport_Click.
            MessageBox.Show("Error exporting to Excel: " & ex.Message, "Error",
                       MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
