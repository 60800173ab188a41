' Defines drop-down-only ComboBox controls for picking device types, gateways, parameter types,
' Modbus data formats and report types. The three database-backed boxes follow one pattern.
' Sub_refresh, or setting txt_refresh to True, reloads a DataTable through the matching sql helper
' and binds trimmed display strings. A SelectedIndexChanged handler then looks the chosen text
' back up in that same table and caches its id and name for the read-only getters. The Set_..._id
' setters go the other way, from id to row to display text to SelectedIndex, so they only work
' after a refresh has loaded the table. The format and report boxes use in-memory lists instead.
Imports System.ComponentModel
Imports System.Data
Imports System.Data.OleDb
Imports Scada.Ptsql

Public Class cbDeviceType
    Inherits ComboBox

    Private get_name_list As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Holds the last fetch; SelectValue and Set_dt_id both search it, so it has to describe the
    ''' same rows that are currently displayed.
    ''' </summary>
    Private get_datatable As DataTable
    Private dt_db As Dtsql = New Dtsql()

    ''' <summary>
    ''' Cache of the row matched by the last selection; it is reset to an empty string and 0
    ''' whenever the lookup fails.
    ''' </summary>
    Private DeviceName As String = ""
    Private get_id As Integer = 0

    ''' <summary>
    ''' Write-only trigger so a caller or designer can request a reload by assigning True; assigning
    ''' False does nothing.
    ''' </summary>
    Public WriteOnly Property txt_refresh As Boolean
        Set(value As Boolean)
            If value Then Sub_refresh()
        End Set
    End Property

    Public ReadOnly Property Get_device_name As String
        Get
            Return DeviceName
        End Get
    End Property
    Public ReadOnly Property Get_dt_id As Integer
        Get
            Return get_id
        End Get
    End Property
    ''' <summary>
    ''' Maps an id to its row and then to its displayed text. Setting SelectedIndex raises
    ''' SelectedIndexChanged, so SelectValue runs and refreshes the cached name and id. An unknown
    ''' id, or a call before any refresh, leaves the selection unchanged.
    ''' </summary>
    Public WriteOnly Property Set_dt_id As Integer
        Set(value As Integer)
            If get_datatable Is Nothing Then Return

            Dim matchRow = get_datatable.AsEnumerable().FirstOrDefault(Function(r) Convert.ToInt32(r("dt_id")) = value)
            If matchRow IsNot Nothing Then
                Dim nameText As String = matchRow("dt_name").ToString().Trim()
                ' IndexOf compares the trimmed name with the bound strings; when two rows share a
                ' name, the first item wins.
                Dim index = Me.Items.IndexOf(nameText)
                If index >= 0 Then Me.SelectedIndex = index
            End If
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        ' DropDownList blocks free typing, so the selected text can only come from the bound
        ' items.
        DropDownStyle = ComboBoxStyle.DropDownList
        AddHandler Me.SelectedIndexChanged, AddressOf SelectValue
    End Sub

    Public Sub Sub_refresh()
        get_name_list.Clear()

        ' Fetch the data
        Call Fill_list()
    End Sub

    'fetch values to fill combobox
    Private Function Fill_list() As Boolean
        get_name_list.Clear()
        get_datatable = dt_db.FetchAll()

        ' On a missing or empty table the previous DataSource stays bound, so old names can still
        ' show while get_datatable no longer holds them. A lookup then finds no row, or hits
        ' Nothing and is caught, and the cache is cleared.
        If get_datatable Is Nothing OrElse get_datatable.Rows.Count = 0 Then
            Return False
        End If

        For Each row As DataRow In get_datatable.Rows
            Dim device_name As String = row("dt_name").ToString().Trim()
            get_name_list.Add(device_name)
        Next

        ' Empty members make the box display each string itself, which is what SelectValue and
        ' Set_dt_id compare against.
        Me.DisplayMember = ""
        Me.ValueMember = ""
        DataSource = New BindingList(Of String)(get_name_list)

        Return True
    End Function

    'Column value selection from combobox
    Private Sub SelectValue(sender As Object, e As EventArgs)
        Try
            If SelectedItem Is Nothing Then Return

            ' The lookup compares trimmed names ignoring case, so "pump" matches a stored "PUMP ";
            ' the first such row supplies the id.
            Dim selected As String = SelectedItem.ToString().Trim()

            'Find the matching row
            Dim matchRow = get_datatable.AsEnumerable().
                        FirstOrDefault(Function(r) String.Equals(r("dt_name").ToString().Trim(), selected, StringComparison.OrdinalIgnoreCase))

            If matchRow IsNot Nothing Then
                DeviceName = matchRow("dt_name").ToString().Trim()
                get_id = Convert.ToInt32(matchRow("dt_id"))
            Else
                DeviceName = ""
                get_id = 0
            End If

        Catch ex As Exception
            ' Any failure, such as no table loaded yet or an id that will not convert, clears the
            ' cache instead of keeping stale values.
            DeviceName = ""
            get_id = 0
        End Try
    End Sub

End Class

''' <summary>
''' Same pattern as cbDeviceType, but each item joins name and IP as "name - ip", and a row must
''' match on both parts.
''' </summary>
Public Class cbGateway
    Inherits ComboBox

    Private get_name_list As List(Of String) = New List(Of String)
    Private get_datatable As DataTable

    Private g_db As Gsql = New Gsql()

    Private gatewayName As String = ""
    Private gatewayIp As String = ""
    Private get_id As Integer = 0

    Public WriteOnly Property txt_refresh As Boolean
        Set(value As Boolean)
            If value Then Sub_refresh()
        End Set
    End Property
    Public ReadOnly Property Get_ip As String
        Get
            Return gatewayIp
        End Get
    End Property
    Public ReadOnly Property Get_gateway_name As String
        Get
            Return gatewayName
        End Get
    End Property
    Public ReadOnly Property Get_g_id As Integer
        Get
            Return get_id
        End Get
    End Property
    Public WriteOnly Property Set_g_id As Integer
        Set(value As Integer)
            If get_datatable Is Nothing Then Return

            Dim matchRow = get_datatable.AsEnumerable().FirstOrDefault(Function(r) Convert.ToInt32(r("g_id")) = value)
            If matchRow IsNot Nothing Then
                Dim combo_text As String = matchRow("g_name").ToString().Trim() & " - " & matchRow("g_ip").ToString().Trim()
                Dim index = Me.Items.IndexOf(combo_text)
                If index >= 0 Then Me.SelectedIndex = index
            End If
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        DropDownStyle = ComboBoxStyle.DropDownList
        AddHandler Me.SelectedIndexChanged, AddressOf SelectValue
    End Sub


    Public Sub Sub_refresh()
        get_name_list.Clear()

        ' Fetch the data
        Call Fill_list()
    End Sub

    'fetch values to fill combobox
    Private Function Fill_list() As Boolean
        get_name_list.Clear()

        get_datatable = g_db.FetchAll()

        If get_datatable Is Nothing OrElse get_datatable.Rows.Count = 0 Then
            Return False
        End If

        For Each row As DataRow In get_datatable.Rows
            Dim gateway_name As String = row("g_name").ToString().Trim()
            Dim ip_address As String = row("g_ip").ToString().Trim()
            get_name_list.Add(gateway_name & " - " & ip_address)

        Next

        Me.DisplayMember = ""
        Me.ValueMember = ""
        DataSource = New BindingList(Of String)(get_name_list)

        Return True
    End Function

    'Column value selection from combobox
    Private Sub SelectValue(sender As Object, e As EventArgs)
        Try
            If SelectedItem Is Nothing Then Return

            Dim selected As String = SelectedItem.ToString().Trim()

            Dim parts = selected.Split(New String() {" - "}, 2, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length < 2 Then Exit Sub

            Dim name As String = parts(0).Trim()
            Dim ip As String = parts(1).Trim()

            Dim matchRow = get_datatable.AsEnumerable().
                FirstOrDefault(Function(r) String.Equals(r("g_name").ToString().Trim(), name, StringComparison.OrdinalIgnoreCase) AndAlso
                                           String.Equals(r("g_ip").ToString().Trim(), ip, StringComparison.OrdinalIgnoreCase))

            If matchRow IsNot Nothing Then
                gatewayName = matchRow("g_name").ToString().Trim()
                gatewayIp = matchRow("g_ip").ToString().Trim()
                get_id = Convert.ToInt32(matchRow("g_id"))
            Else
                gatewayName = ""
                gatewayIp = ""
                get_id = 0
            End If

        Catch ex As Exception
            gatewayName = ""
            gatewayIp = ""
            get_id = 0
        End Try
    End Sub

End Class

''' <summary>
''' Lists the formats from StaticModbusDataFormats as objects, each shown and valued by its Code,
''' and caches the chosen Code and Id.
''' </summary>
Public Class cbModbusDataFormat
    Inherits ComboBox

    Private formatCode As String = ""
    Private formatId As Integer = 0

    Public WriteOnly Property txt_refresh As Boolean
        Set(value As Boolean)
            If value Then LoadFormats()
        End Set
    End Property

    Public ReadOnly Property Get_format_code As String
        Get
            Return formatCode
        End Get
    End Property

    Public ReadOnly Property Get_format_id As Integer
        Get
            Return formatId
        End Get
    End Property

    Public ReadOnly Property SelectedFormat As ModbusDataFormat
        Get
            ' CType throws if a bound item is not a ModbusDataFormat.
            If SelectedItem IsNot Nothing Then Return CType(SelectedItem, ModbusDataFormat) Else Return Nothing
        End Get
    End Property

    Public WriteOnly Property Set_format_id As Integer
        Set(value As Integer)
            ' Works only when the bound source is a List(Of ModbusDataFormat); any other source,
            ' or no load yet, makes the setter a no-op. An unknown id also leaves the selection
            ' alone.
            Dim formats = TryCast(DataSource, List(Of ModbusDataFormat))
            If formats Is Nothing Then Return

            Dim match = formats.FirstOrDefault(Function(f) f.Id = value)
            If match IsNot Nothing Then
                SelectedItem = match
            End If
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        DropDownStyle = ComboBoxStyle.DropDownList
        AddHandler SelectedIndexChanged, AddressOf SelectValue
    End Sub

    Public Sub Sub_refresh()
        LoadFormats()
    End Sub

    Private Function LoadFormats() As Boolean
        Dim formats = StaticModbusDataFormats.GetFormats

        ' Setting Nothing first drops the old binding before the new list is attached.
        DataSource = Nothing
        DataSource = formats
        DisplayMember = "Code"
        ValueMember = "Code"

        ' Selecting the first format runs SelectValue, so Get_format_code and Get_format_id are
        ' filled right after a load; an empty list leaves them as they were.
        If formats.Count > 0 Then SelectedIndex = 0
        Return True
    End Function

    Private Sub SelectValue(sender As Object, e As EventArgs)
        Try
            ' TryCast turns an unexpected item type into Nothing, which clears the cache instead
            ' of throwing.
            Dim selected As ModbusDataFormat = TryCast(SelectedItem, ModbusDataFormat)
            If selected IsNot Nothing Then
                formatCode = selected.Code
                formatId = selected.Id
            Else
                formatCode = ""
                formatId = 0
            End If
        Catch ex As Exception
            formatCode = ""
            formatId = 0
        End Try
    End Sub
End Class

''' <summary>
''' Same pattern as cbDeviceType for parameter types, but a selection also caches the row's pt_key.
''' </summary>
Public Class cbParaType
    Inherits ComboBox

    Private parameter_name_list As List(Of String) = New List(Of String)
    Private parameter_datatable As DataTable
    Private pt_db As Ptsql = New Ptsql()

    Private parameterName As String = ""
    Private parameterKey As String = ""
    Private pt_id As Integer = 0

    Public WriteOnly Property txt_refresh As Boolean
        Set(value As Boolean)
            If value Then Sub_refresh()
        End Set
    End Property

    Public ReadOnly Property GetParameterName As String
        Get
            Return parameterName
        End Get
    End Property

    Public ReadOnly Property GetParameterKey As String
        Get
            Return parameterKey
        End Get
    End Property

    Public ReadOnly Property GetPtId As Integer
        Get
            Return pt_id
        End Get
    End Property

    Public WriteOnly Property Set_pt_id As Integer
        Set(value As Integer)
            If parameter_datatable Is Nothing Then Return

            Dim matchRow = parameter_datatable.AsEnumerable().FirstOrDefault(Function(r) Convert.ToInt32(r("pt_id")) = value)
            If matchRow IsNot Nothing Then
                Dim nameText As String = matchRow("pt_name").ToString().Trim()
                Dim index = Me.Items.IndexOf(nameText)
                If index >= 0 Then Me.SelectedIndex = index
            End If
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        DropDownStyle = ComboBoxStyle.DropDownList
        AddHandler Me.SelectedIndexChanged, AddressOf SelectValue
    End Sub

    Public Sub Sub_refresh()
        parameter_name_list.Clear()
        Call Fill_list()
    End Sub


    Private Function Fill_list() As Boolean
        parameter_name_list.Clear()
        parameter_datatable = pt_db.FetchAll()
        If parameter_datatable Is Nothing OrElse parameter_datatable.Rows.Count = 0 Then
            Return False
        End If

        For Each row As DataRow In parameter_datatable.Rows
            Dim param_name As String = row("pt_name").ToString().Trim()

            parameter_name_list.Add(param_name)
        Next

        Me.DisplayMember = ""
        Me.ValueMember = ""
        DataSource = New BindingList(Of String)(parameter_name_list)

        Return True
    End Function

    Private Sub SelectValue(sender As Object, e As EventArgs)
        Try
            If SelectedItem Is Nothing Then Return

            Dim selected As String = SelectedItem.ToString().Trim()

            ' The match uses the name only, ignoring case, so with duplicate names both the key
            ' and the id come from the first row.
            Dim matchRow = parameter_datatable.AsEnumerable().
                       FirstOrDefault(Function(r) String.Equals(r("pt_name").ToString().Trim(), selected, StringComparison.OrdinalIgnoreCase))

            If matchRow IsNot Nothing Then
                parameterName = matchRow("pt_name").ToString().Trim()
                parameterKey = matchRow("pt_key").ToString().Trim()
                pt_id = Convert.ToInt32(matchRow("pt_id"))
            Else
                parameterName = ""
                parameterKey = ""
                pt_id = 0
            End If
        Catch ex As Exception
            parameterName = ""
            parameterKey = ""
            pt_id = 0
        End Try
    End Sub
End Class

''' <summary>
''' Offers eight report types as KeyValuePair items: the two-letter Key is the code callers use, and
''' the Value is the text shown.
''' </summary>
Public Class cbReportType
    Inherits ComboBox
    Public Sub New()
        MyBase.New()
        DropDownStyle = ComboBoxStyle.DropDownList
        ' Items are added directly rather than through DataSource, and these members name the
        ' KeyValuePair properties used for display and value.
        DisplayMember = "Value"
        ValueMember = "Key"
    End Sub

    Public Sub Sub_refresh()
        Items.Clear()
        Items.Add(New KeyValuePair(Of String, String)("HR", "Hourly Run Report"))
        Items.Add(New KeyValuePair(Of String, String)("HE", "Hourly End Report"))
        Items.Add(New KeyValuePair(Of String, String)("DR", "Daily Run Report"))
        Items.Add(New KeyValuePair(Of String, String)("DE", "Daily End Report"))
        Items.Add(New KeyValuePair(Of String, String)("MR", "Monthly Run Report"))
        Items.Add(New KeyValuePair(Of String, String)("ME", "Monthly End Report"))
        Items.Add(New KeyValuePair(Of String, String)("YR", "Yearly Run Report"))
        Items.Add(New KeyValuePair(Of String, String)("YE", "Yearly End Report"))
        ' No entry is preselected, so SelectedReportTypeCode is Nothing until the user or
        ' SetReportTypeCode picks one.
        SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' A linear scan selects the first item whose Key equals code, so "DR" selects index 2. An
    ''' unknown code, or a call before Sub_refresh, leaves the current selection unchanged.
    ''' </summary>
    Public Sub SetReportTypeCode(ByVal code As String)
        For i As Integer = 0 To Items.Count - 1
            ' CType unboxes each item, which relies on Items holding only the KeyValuePair entries
            ' added by Sub_refresh.
            Dim item As KeyValuePair(Of String, String) = CType(Items(i), KeyValuePair(Of String, String))
            If item.Key = code Then
                SelectedIndex = i
                Exit For
            End If
        Next
    End Sub
    Public ReadOnly Property SelectedReportTypeCode As String
        Get
            ' Nothing is returned while nothing is selected; otherwise the result is the Key, such
            ' as "ME".
            If SelectedItem Is Nothing Then Return Nothing
            Dim kvp As KeyValuePair(Of String, String) = CType(SelectedItem, KeyValuePair(Of String, String))
            Return kvp.Key
        End Get
    End Property
End Class
