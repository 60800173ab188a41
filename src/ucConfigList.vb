''' <summary>
''' The layout that the tag manager's lists share: a grid of one table's rows under a bar of
''' Add, Edit, Copy and Delete buttons. Add and Edit open the list's dialog, Copy opens it with
''' IsCopy set, and Delete asks first and shows a refusal; the grid reloads after each.
''' </summary>
Public MustInherit Class ucConfigList
    Inherits UserControl

    Protected ReadOnly Grid As New DataGridView With {
        .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False,
        .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .BackgroundColor = Color.White}
    Protected ReadOnly ButtonBar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 36}

    ''' <summary>
    ''' The grid column holding the row id.
    ''' </summary>
    Protected MustOverride ReadOnly Property IdColumn As String
    Protected MustOverride Function FetchAll() As DataTable
    ''' <summary>
    ''' The list's dialog for the row id (0 for a new row); isCopy is only asked for where the
    ''' dialog has IsCopy.
    ''' </summary>
    Protected MustOverride Function CreateDialog(id As Integer, isCopy As Boolean) As Form
    Protected MustOverride Function DeleteRow(id As Integer) As Boolean

    Protected Sub New(canCopy As Boolean)
        Controls.Add(Grid)
        Controls.Add(ButtonBar)
        AddButton("Add", Sub() OpenDialog(0, False))
        AddButton("Edit", Sub() If SelectedId > 0 Then OpenDialog(SelectedId, False))
        If canCopy Then AddButton("Copy", Sub() If SelectedId > 0 Then OpenDialog(SelectedId, True))
        AddButton("Delete", AddressOf DeleteSelected)
    End Sub

    Private Sub AddButton(text As String, action As Action)
        Dim btn As New Button With {.Text = text, .Width = 110, .Height = 28}
        AddHandler btn.Click, Sub() action()
        ButtonBar.Controls.Add(btn)
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        If Not DesignMode Then Reload()
    End Sub

    Public Sub Reload()
        Grid.DataSource = FetchAll()
    End Sub

    Public ReadOnly Property SelectedId As Integer
        Get
            If Grid.CurrentRow Is Nothing Then Return 0
            Return CInt(Grid.CurrentRow.Cells(IdColumn).Value)
        End Get
    End Property

    Private Sub OpenDialog(id As Integer, isCopy As Boolean)
        Using dlg = CreateDialog(id, isCopy)
            dlg.StartPosition = FormStartPosition.CenterParent
            If dlg.ShowDialog(Me) = DialogResult.OK Then Reload()
        End Using
    End Sub

    Private Sub DeleteSelected()
        Dim id = SelectedId
        If id = 0 Then Return
        If MessageBox.Show("Delete the selected row?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return
        If Not DeleteRow(id) Then
            MessageBox.Show("The row cannot be deleted." & vbCrLf & "Other rows may still refer to it.", "Delete Request Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Reload()
    End Sub
End Class
