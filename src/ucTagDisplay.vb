''' <summary>
''' RunTime's Tag list tab: every live tag with its value, quality and time, refreshed each
''' second while the tab is shown.
''' </summary>
Public Class ucTagDisplay
    Inherits UserControl

    Private ReadOnly Grid As New DataGridView With {
        .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
        .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .BackgroundColor = Color.White}
    ''' <summary>
    ''' This timer only runs while the control is visible, because OnVisibleChanged switches it on
    ''' and off.
    ''' </summary>
    Private WithEvents RefreshTimer As New Timer With {.Interval = 1000}

    Public Sub New()
        Grid.Columns.Add("Tag", "Tag")
        Grid.Columns.Add("Value", "Value")
        Grid.Columns.Add("Quality", "Quality")
        Grid.Columns.Add("Time", "Time")
        Controls.Add(Grid)
    End Sub

    Protected Overrides Sub OnVisibleChanged(e As EventArgs)
        MyBase.OnVisibleChanged(e)
        ' When hidden or in the designer the timer stops, so nothing refreshes off-screen. Showing
        ' the tab refreshes at once rather than a second later.
        RefreshTimer.Enabled = Visible AndAlso Not DesignMode
        If RefreshTimer.Enabled Then RefreshTags()
    End Sub

    Private Sub RefreshTimer_Tick(sender As Object, e As EventArgs) Handles RefreshTimer.Tick
        RefreshTags()
    End Sub

    Public Sub RefreshTags()
        ' Sorting by name keeps each tag on the same row from one tick to the next.
        Dim tags = GlobalTags.TagDB.GetAllTags().OrderBy(Function(t) t.Key).ToList()
        ' Rows are rebuilt only when the tag count changes. Otherwise each row's cells are
        ' overwritten in place.
        If Grid.Rows.Count <> tags.Count Then
            Grid.Rows.Clear()
            ' The guard is needed because Rows.Add with a count rejects a count below one.
            If tags.Count > 0 Then Grid.Rows.Add(tags.Count)
        End If
        For i = 0 To tags.Count - 1
            Dim cells = Grid.Rows(i).Cells
            cells(0).Value = tags(i).Key
            cells(1).Value = tags(i).Value.Value
            cells(2).Value = tags(i).Value.Quality
            cells(3).Value = tags(i).Value.Timestamp.ToString("yyyy-MM-dd HH:mm:ss")
        Next
    End Sub
End Class
