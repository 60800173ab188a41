''' <summary>
''' Shows a grid of tag rows that the user checks off, and returns the checked rows as a new table.
''' The constructor copies the caller's table and adds a Boolean "Select" column to the copy. It
''' then marks rows whose sys_tag matches a pre-selected row and binds the grid. Search rebinds the
''' grid to a DataView over that copy, so clicks and Select All or Deselect All still write into
''' _sourceDataTable, which holds every check mark. OK gathers the checked rows into
''' SelectedDataTable without the Select column and accepts 0 (after confirmation) to 16 rows;
''' Cancel leaves the property as Nothing.
''' </summary>
Public Class pTagSelection
    ' Data properties
    Private _sourceDataTable As DataTable
    Private _filteredDataTable As DataTable
    Private _selectedDataTable As DataTable
    Private _preSelectedDataTable As DataTable
    Public Sub New(sourceDataTable As DataTable, Optional preSelectedDataTable As DataTable = Nothing)
        InitializeComponent()

        Try
            ' The copy takes the added Select column and the check marks, so the caller's table is
            ' left unchanged. InitializeData must run before ApplyPreSelection because the latter
            ' writes to Select.
            _sourceDataTable = sourceDataTable.Copy()
            _preSelectedDataTable = preSelectedDataTable
            InitializeData()
            ApplyPreSelection()
            ' Unfiltered state: the filtered reference is the source table itself, not a copy.
            _filteredDataTable = _sourceDataTable
            LoadData()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub InitializeData()
        Try
            ' Add the "Select" column if it doesn't exist
            If Not _sourceDataTable.Columns.Contains("Select") Then
                ' DefaultValue False means rows added to the table before or after get False
                ' rather than DBNull, so CBool in the click handler does not meet DBNull on them.
                Dim selectColumn As New DataColumn("Select", GetType(Boolean))
                selectColumn.DefaultValue = False
                _sourceDataTable.Columns.Add(selectColumn)
                ' Ordinal 0 puts the column first in the table; ConfigureColumns also sets its
                ' DisplayIndex for the grid.
                selectColumn.SetOrdinal(0) ' Make it the first column
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ApplyPreSelection()
        Try
            ' Apply pre-selection
            If _preSelectedDataTable IsNot Nothing AndAlso _preSelectedDataTable.Rows.Count > 0 Then
                Try
                    ' Matches by sys_tag text only; both tables must have that column or the inner
                    ' Catch logs the error.
                    For Each preRow As DataRow In _preSelectedDataTable.Rows
                        Dim sysTag = preRow("sys_tag").ToString()
                        For Each sourceRow As DataRow In _sourceDataTable.Rows
                            If sourceRow("sys_tag").ToString() = sysTag Then
                                sourceRow("Select") = True
                                ' Only the first source row with the matching sys_tag is checked,
                                ' so later duplicates stay unchecked.
                                Exit For
                            End If
                        Next
                    Next
                Catch ex As Exception
                    Console.WriteLine("Error matching by sys_tag: " & ex.Message)
                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub LoadData()
        Try
            ' Clear existing data source
            dgvData.DataSource = Nothing

            ' Set the data source
            dgvData.DataSource = _filteredDataTable

            ' Configure the DataGridView
            dgvData.AutoGenerateColumns = True

            ' Adjust column settings after data is loaded
            ConfigureColumns()

            ' Update row count
            UpdateRowCount()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Also wired to DataBindingComplete, so the layout is reapplied after every rebind as well as
    ''' in the direct calls.
    ''' </summary>
    Private Sub ConfigureColumns() Handles dgvData.DataBindingComplete
        Try
            ' Make all columns read-only, Select too: CellClick flips the checkbox, so the grid
            ' must not flip it as well.
            For Each column As DataGridViewColumn In dgvData.Columns
                column.ReadOnly = True
            Next

            ' Hide columns not needed for display
            Dim columnsToShow As New List(Of String) From {"Select", "sys_tag", "d_dis", "p_name"}

            For Each column As DataGridViewColumn In dgvData.Columns
                If Not columnsToShow.Contains(column.Name) Then
                    column.Visible = False
                End If
            Next

            ' Configure Select column
            If dgvData.Columns.Contains("Select") Then
                dgvData.Columns("Select").DisplayIndex = 0
                dgvData.Columns("Select").HeaderText = "Select"
                dgvData.Columns("Select").Width = 60
            End If

            ' Configure sys_tag column (Tag Name)
            If dgvData.Columns.Contains("sys_tag") Then
                dgvData.Columns("sys_tag").DisplayIndex = 1
                dgvData.Columns("sys_tag").HeaderText = "Tag Name"
                dgvData.Columns("sys_tag").Width = 250
                dgvData.Columns("sys_tag").DefaultCellStyle.Font = New Font(dgvData.Font, FontStyle.Bold)
            End If

            ' Configure d_dis column (Description)
            If dgvData.Columns.Contains("d_dis") Then
                dgvData.Columns("d_dis").DisplayIndex = 2
                dgvData.Columns("d_dis").HeaderText = "Description"
                dgvData.Columns("d_dis").Width = 300
                dgvData.Columns("d_dis").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If

            ' Configure p_name column (Parameter Name)
            If dgvData.Columns.Contains("p_name") Then
                dgvData.Columns("p_name").DisplayIndex = 3
                dgvData.Columns("p_name").HeaderText = "Parameter Name"
                dgvData.Columns("p_name").Width = 200
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UpdateRowCount()
        Try
            ' Counts checked rows across the whole source, including rows hidden by a search. For
            ' example, 100 rows, a search matching 5, and 3 checked rows elsewhere give "Showing:
            ' 5 | Selected: 3".
            Dim selectedCount = 0

            ' Count how many rows are selected (by checking DataTable)
            For Each row As DataRow In _sourceDataTable.Rows
                If Not IsDBNull(row("Select")) AndAlso CBool(row("Select")) Then
                    selectedCount += 1
                End If
            Next

            ' Update the count label
            lblRowCount.Text = String.Format("Showing: {0} | Selected: {1}", _filteredDataTable.Rows.Count, selectedCount)
        Catch ex As Exception

        End Try
    End Sub

    ' Search functionality
    Private Sub txtSearch_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearch.KeyPress
        Try
            ' Chr(13) is Enter; Handled stops the TextBox from processing the key any further.
            If e.KeyChar = Chr(13) Then ' Enter key
                e.Handled = True
                btnSearch_Click(sender, EventArgs.Empty)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Try
            Dim searchText = txtSearch.Text.Trim()
            ' An empty or whitespace-only search restores the full table through LoadData at the
            ' end.
            If String.IsNullOrEmpty(searchText) Then
                _filteredDataTable = _sourceDataTable
            Else
                If Not _sourceDataTable.Columns.Contains("sys_tag") Then
                    MessageBox.Show("Column 'sys_tag' not found in the data.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                ' Create filtered view based on search text - using sys_tag column
                Dim filteredView As DataView = New DataView(_sourceDataTable)
                ' Doubling single quotes keeps the text inside the filter literal. For example,
                ' O'Brien becomes 'O''Brien', and the pattern matches sys_tag values that contain
                ' it anywhere.
                filteredView.RowFilter = String.Format("sys_tag LIKE '%{0}%'", searchText.Replace("'", "''"))

                ' Convert to DataTable to maintain references
                _filteredDataTable = filteredView.ToTable()
                ' Rebind DataGridView to the filtered DataView
                dgvData.DataSource = Nothing
                dgvData.DataSource = filteredView

                ' Reconfigure display settings
                ConfigureColumns()

                ' Update row count
                UpdateRowCount()

                ' Show message if no results
                If filteredView.Count = 0 Then
                    MessageBox.Show("No tags found matching the search criteria.", "Search Result", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' Returns early so that LoadData does not rebind the grid to _filteredDataTable.
                Exit Sub
            End If

            ' Refresh the grid data
            LoadData()
        Catch ex As Exception
            MessageBox.Show("Error during search: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnClearSearch_Click(sender As Object, e As EventArgs) Handles btnClearSearch.Click
        Try
            txtSearch.Text = ""
            _filteredDataTable = _sourceDataTable
            LoadData()
            txtSearch.Focus()
        Catch ex As Exception

        End Try
    End Sub

    ' Grid event handlers
    Private Sub dgvData_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvData.CellClick
        ' A header click has RowIndex -1 and no bound row.
        If e.RowIndex < 0 Then Return

        Try
            Dim row = dgvData.Rows(e.RowIndex)
            ' Toggle checkbox when clicking anywhere in the row
            Dim rowView = DirectCast(row.DataBoundItem, DataRowView)
            Dim currentValue = CBool(rowView("Select"))
            rowView("Select") = Not currentValue

            ' Refresh the grid to show the updated state
            dgvData.Refresh()

            ' Update the row count
            UpdateRowCount()
        Catch ex As Exception
            Console.WriteLine("Error toggling checkbox: " & ex.Message)
        End Try
    End Sub

    Private Sub dgvData_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvData.CurrentCellDirtyStateChanged
        Try
            ' End edit mode immediately when checkbox value changes
            If dgvData.IsCurrentCellDirty Then
                ' Committing at once pushes a changed cell value into the DataRow, so the count
                ' that follows sees it.
                dgvData.CommitEdit(DataGridViewDataErrorContexts.Commit)

                ' Update selected count
                UpdateRowCount()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click
        Try
            ' During a search the grid is bound to a DataView, and only the rows it shows are
            ' changed.
            If TypeOf dgvData.DataSource Is DataView Then
                Dim view = DirectCast(dgvData.DataSource, DataView)
                For Each rowView As DataRowView In view
                    rowView("Select") = True
                Next
            Else
                ' Without a search, _filteredDataTable is the source table, so every row is
                ' changed.
                For Each row As DataRow In _filteredDataTable.Rows
                    row("Select") = True
                Next
            End If

            dgvData.Refresh()
            UpdateRowCount()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnDeselectAll_Click(sender As Object, e As EventArgs) Handles btnDeselectAll.Click
        Try
            If TypeOf dgvData.DataSource Is DataView Then
                Dim view = DirectCast(dgvData.DataSource, DataView)
                For Each rowView As DataRowView In view
                    rowView("Select") = False
                Next
            Else
                For Each row As DataRow In _filteredDataTable.Rows
                    row("Select") = False
                Next
            End If

            dgvData.Refresh()
            UpdateRowCount()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try
            ' Validate the selection
            Dim isValid As Boolean = True

            ' Create a DataTable to hold the selected rows
            _selectedDataTable = _sourceDataTable.Clone()
            _selectedDataTable.Columns.Remove("Select")
            Dim selectCount As Integer = 0
            For Each row As DataRow In _sourceDataTable.Rows
                If Not IsDBNull(row("Select")) AndAlso CBool(row("Select")) Then
                    Dim newRow As DataRow = _selectedDataTable.NewRow()

                    For Each column As DataColumn In _selectedDataTable.Columns
                        ' Values are copied by column name, including hidden columns.
                        newRow(column.ColumnName) = row(column.ColumnName)
                    Next

                    _selectedDataTable.Rows.Add(newRow)
                    selectCount += 1
                End If
            Next

            ' With no rows checked, Yes still closes the dialog with OK and an empty table; No
            ' keeps it open.
            If selectCount = 0 Then
                Dim result = MessageBox.Show("No tags selected. Do you want to continue?", "No Selection",
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

                If result = DialogResult.No Then
                    isValid = False
                End If
            End If
            ' A count of 17 or more keeps the dialog open; exactly 16 is accepted.
            If selectCount > 16 Then
                MessageBox.Show("You have selected more than the allowed 16 tags" & vbNewLine & "Please reduce your selection accordingly",
                                "Exceed Selection Limit",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
                isValid = False
            End If
            If isValid Then
                ' Setting DialogResult before Close makes a caller using ShowDialog receive OK.
                DialogResult = DialogResult.OK
                Me.Close()
            End If

        Catch ex As Exception
            MessageBox.Show("Error while processing selection: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public ReadOnly Property SelectedDataTable As DataTable
        Get
            ' Nothing until OK builds it, and set back to Nothing by Cancel.
            Return _selectedDataTable
        End Get
    End Property


    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Try
            ' Setting Nothing means a result built by an earlier OK press is not returned after
            ' Cancel.
            _selectedDataTable = Nothing
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

        Catch ex As Exception

        End Try


    End Sub




End Class
