' Shows station names from Ssql.FetchAll in a drop-down list and keeps the selected station's
' d_name and d_id. Fill_list binds the trimmed names. SelectValue maps the selected name back to
' its row with a case-insensitive match, while Set_s_id maps an id to a name and then to an index.
' Both lookups read the same station_datatable.
Imports System.ComponentModel
''' <summary>
''' Drop-down list of station names loaded through Ssql.FetchAll, which reports the chosen row's
''' d_name and d_id. Call Sub_refresh (or set txt_refresh to True) before using it; until then
''' Set_s_id does nothing.
''' </summary>
Public Class cbStation
    Inherits ComboBox
    Dim station_name_list As New List(Of String)
    Dim station_datatable As DataTable
    Dim s_db As New Ssql
    Dim stationName As String = ""
    ''' <summary>
    ''' Stays 0 until a selection is matched to a row, and goes back to 0 when no match is found.
    ''' </summary>
    Dim s_id As Integer = 0
   
    Public WriteOnly Property txt_refresh() As Boolean
        Set(value As Boolean)
            If (value = True) Then
                Sub_refresh()
            End If
        End Set
    End Property
    Public ReadOnly Property Get_station_name() As String
        Get
            Return stationName
        End Get
    End Property
    Public ReadOnly Property Get_s_id() As Integer
        Get
            Return s_id
        End Get
    End Property
    Public WriteOnly Property Set_s_id() As Integer
        Set(value As Integer)
            If station_datatable Is Nothing Then Return
            ' The first row whose d_id equals value wins, so a duplicate id selects the earlier
            ' row.
            Dim row As DataRow = station_datatable.AsEnumerable().FirstOrDefault(Function(r) Convert.ToInt32(r("d_id")) = value)
            If (row IsNot Nothing) Then
                Dim v As String = row("d_name").ToString().Trim()
                ' IndexOf needs the exact trimmed name, and with duplicate names it picks the
                ' first occurrence.
                Dim idx As Integer = MyBase.Items.IndexOf(v)
                If (idx >= 0) Then
                    ' Changing SelectedIndex raises SelectedIndexChanged, so SelectValue updates
                    ' stationName and s_id.
                    MyBase.SelectedIndex = idx
                End If
            End If
        End Set
    End Property
    Public Sub New()
        ' Set the combobox style to dropdown list
        Me.DropDownStyle = ComboBoxStyle.DropDownList

        ' Add event handler for selection changes
        AddHandler Me.SelectedIndexChanged, AddressOf SelectValue
    End Sub
    Public Sub Sub_refresh()
        station_name_list.Clear()
        Fill_list()

    End Sub
    
    Private Function Fill_list() As Boolean
        station_name_list.Clear()
        station_datatable = s_db.FetchAll()
        ' Returns before rebinding, so the names already shown stay in the list.
        If station_datatable Is Nothing OrElse station_datatable.Rows.Count = 0 Then
            Return False
        End If
        For Each Row As DataRow In station_datatable.Rows
            station_name_list.Add(Row("d_name").ToString().Trim())
        Next
        ' Empty member names make each string item display as itself.
        Me.DisplayMember = ""
        Me.ValueMember = ""
        Me.DataSource = New BindingList(Of String)(station_name_list)
        Return True
    End Function
    Private Sub SelectValue(sender As Object, e As EventArgs)
        Try
            If (SelectedItem Is Nothing) Then Return
            Dim s As String = SelectedItem.ToString().Trim()
            ' Find station with matching name
            Dim row As DataRow = station_datatable.AsEnumerable().FirstOrDefault(Function(r) String.Equals(r("d_name").ToString().Trim(), s, StringComparison.OrdinalIgnoreCase))
            ' Returning "" and 0 signals that no station is selected.
            If (row IsNot Nothing) Then
                stationName = row("d_name").ToString().Trim()
                s_id = Convert.ToInt32(row("d_id"))
            Else
                stationName = ""
                s_id = 0
            End If
        Catch ex As Exception
            ' Any failure, such as a d_id that Convert.ToInt32 cannot read, resets to the same
            ' empty state.
            stationName = ""
            s_id = 0
        End Try
    End Sub

End Class
