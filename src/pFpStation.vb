''' <summary>
''' A user control that shows one device's connection state as the colour of its name label, with a
''' grid of that device's tags and their current values. Calling MyBase.OnLoad raises Load, so the
''' grid is styled and filled before the 500 ms timer starts. DeviceId must therefore be set before
''' the control loads. Each tick recolours the label from the device's current and previous status
''' and refreshes the value column from GlobalTags.TagDB. The timer never starts in the designer,
''' and it is stopped and disposed when the handle is destroyed.
''' </summary>
Public Class pFpStation
    Private updateTimer As New Timer() With {.Interval = 500}
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        If Not DesignMode Then
            updateTimer.Start()
        End If
    End Sub

    Protected Overrides Sub OnHandleDestroyed(e As EventArgs)
        ' Stopping before disposing means no further Tick reaches lblName or the grid after the
        ' handle is gone.
        updateTimer.Stop()
        updateTimer.Dispose()
        MyBase.OnHandleDestroyed(e)
    End Sub

    Private _deviceName As String
    Public Property DeviceName As String
        Get
            Return _deviceName
        End Get
        Set(value As String)
            _deviceName = value
            lblName.Text = value
        End Set
    End Property

    Private _deviceId As Integer
    Public Property DeviceId As Integer
        Get
            Return _deviceId
        End Get
        Set(value As Integer)
            _deviceId = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        AddHandler updateTimer.Tick, AddressOf TimerTick
    End Sub

    Private Sub TimerTick(sender As Object, e As EventArgs)
        Try
            ' With no name, the whole tick is skipped, so both the label colour and the grid
            ' values stay as they were.
            If String.IsNullOrEmpty(_deviceName) Then Exit Sub
            Dim currentStatus As String = CStr(GlobalTags.DeviceDB.GetDeviceValue(_deviceName.Trim))
            Dim previousStatus As String = CStr(GlobalTags.DeviceDB.GetDevicePrvValue(_deviceName.Trim))

            ' A status of READING that directly follows CONNECTED shows a darker green, and any
            ' other READING shows IndianRed. Any unrecognised or missing status falls through to
            ' Purple.
            If currentStatus = "CONNECTED" Then
                lblName.ForeColor = Color.Green
            ElseIf currentStatus = "READING" And previousStatus = "CONNECTED" Then
                lblName.ForeColor = Color.DarkOliveGreen
            ElseIf currentStatus = "READING" Then
                lblName.ForeColor = Color.IndianRed
            ElseIf currentStatus = "DISCONNECTED" Then
                lblName.ForeColor = Color.Red
            Else
                lblName.ForeColor = Color.Purple
            End If

            For Each row As DataGridViewRow In datagrid_data.Rows
                If row.IsNewRow Then Continue For

                ' Column 0 holds the sys_tag written by the load handler, and it is the key used
                ' to look up the value in TagDB.
                Dim stationTag As String = row.Cells(0).Value.ToString()
                Dim formattedValue As String = FormatValue(GlobalTags.TagDB.GetTagValue(stationTag))

                ' The cell is written only when its text differs, so unchanged values are not
                ' reassigned every 500 ms.
                If row.Cells(2).Value Is Nothing OrElse row.Cells(2).Value.ToString() <> formattedValue Then
                    row.Cells(2).Value = formattedValue
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Any value that parses as a Double is shown with two decimals, so "3.14159" becomes "3.14".
    ''' Nothing, DBNull, non-numeric text and any exception all give "N/A".
    ''' </summary>
    Private Function FormatValue(value As Object) As String
        Try
            If value Is Nothing OrElse IsDBNull(value) Then Return "N/A"

            Dim numValue As Double
            If Double.TryParse(value.ToString(), numValue) Then
                Return numValue.ToString("0.00")
            End If
        Catch ex As Exception
        End Try
        Return "N/A"
    End Function

    Private Sub pFpStation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            datagrid_data.Rows.Clear()
            With datagrid_data
                .DefaultCellStyle.Font = New Font("Segoe UI", 12)
                ' Each row is the font's height plus 8 pixels of padding.
                .RowTemplate.Height = .DefaultCellStyle.Font.Height + 8
                .ColumnHeadersDefaultCellStyle.Font = New Font("Segoe UI", 12, FontStyle.Bold)
                .DefaultCellStyle.ForeColor = Color.Black
                .DefaultCellStyle.BackColor = Color.White
                .ColumnHeadersDefaultCellStyle.BackColor = Color.LightGray
                .DefaultCellStyle.SelectionBackColor = Color.LightBlue
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = False
            End With
            For Each col As DataGridViewColumn In datagrid_data.Columns
                ' Sorting is disabled so that clicking a header cannot reorder the rows.
                col.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            For Each dataRow As DataRow In New TagSql().FetchDeviceTags(_deviceId).Rows
                Dim pointName As String = dataRow("p_name").ToString.Trim
                Dim sysTag As String = dataRow("sys_tag").ToString.Trim
                Dim formattedValue As String = FormatValue(GlobalTags.TagDB.GetTagValue(sysTag))
                ' The cell order sys_tag, p_name, value must stay in step with the tick, which
                ' reads index 0 and writes index 2.
                datagrid_data.Rows.Add({sysTag, pointName, formattedValue})
            Next
        Catch ex As Exception
            ' On failure, only the rows added before the error remain in the grid.
            Console.WriteLine("Station values failed to load: " & ex.Message)
        End Try
    End Sub
End Class
