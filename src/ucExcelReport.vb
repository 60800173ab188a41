''' <summary>
''' Tag manager list of Excel reports (rptable). The fields under the grid hold the selected
''' report; Add saves them as a new report, Update over the selected one. Email Settings and Test
''' Email open pEmailSettings and pTestEmail.
''' </summary>
Public Class ucExcelReport
    Inherits UserControl

    ''' <summary>
    ''' One Rpsql instance serves every read and write of this control.
    ''' </summary>
    Private ReadOnly rp_sql As New Rpsql()
    Private ReadOnly Grid As New DataGridView With {
        .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False,
        .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .BackgroundColor = Color.White}
    ''' <summary>
    ''' With four columns, each row holds two label and field pairs, because the constructor adds
    ''' each label just before its field.
    ''' </summary>
    Private ReadOnly Fields As New TableLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 150, .ColumnCount = 4}
    Private ReadOnly ButtonBar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 36}
    Friend ReadOnly txtName As New TextBox With {.Dock = DockStyle.Fill}
    Friend ReadOnly txtDis As New TextBox With {.Dock = DockStyle.Fill}
    Friend ReadOnly cbType As New cbReportType With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' A stored month, day or hour outside these ranges makes ShowSelected throw, because
    ''' NumericUpDown rejects a Value beyond Minimum or Maximum.
    ''' </summary>
    Friend ReadOnly numMonth As New NumericUpDown With {.Minimum = 1, .Maximum = 12, .Value = 1}
    Friend ReadOnly numDay As New NumericUpDown With {.Minimum = 1, .Maximum = 31, .Value = 1}
    Friend ReadOnly numHour As New NumericUpDown With {.Minimum = 0, .Maximum = 23}
    Friend ReadOnly txtTo As New TextBox With {.Dock = DockStyle.Fill}
    Friend ReadOnly txtCc As New TextBox With {.Dock = DockStyle.Fill}
    Friend ReadOnly txtBcc As New TextBox With {.Dock = DockStyle.Fill}

    Public Sub New()
        cbType.Sub_refresh()
        ' The CType on the first entry sets the array's element type to (String, Control), so text
        ' boxes, the combo and the NumericUpDowns fit in one list.
        Dim labelled = {("Name", CType(txtName, Control)), ("Description", txtDis), ("Type", cbType), ("Month", numMonth),
                        ("Day", numDay), ("Hour", numHour), ("To", txtTo), ("Cc", txtCc), ("Bcc", txtBcc)}
        For Each field In labelled
            Fields.Controls.Add(New Label With {.Text = field.Item1, .AutoSize = True, .Anchor = AnchorStyles.Left})
            Fields.Controls.Add(field.Item2)
        Next
        ' Docking is laid out from the last added control. ButtonBar takes the top, Fields the
        ' bottom, and Grid, added first, fills what is left. Changing this order changes the
        ' layout.
        Controls.Add(Grid)
        Controls.Add(Fields)
        Controls.Add(ButtonBar)
        AddButton("Add", AddressOf AddReport)
        AddButton("Update", AddressOf UpdateReport)
        AddButton("Delete", AddressOf DeleteReport)
        AddButton("Email Settings", Sub()
                                        Using dlg As New pEmailSettings()
                                            dlg.ShowDialog(Me)
                                        End Using
                                    End Sub)
        AddButton("Test Email", Sub()
                                    ' Test Email needs a selected report, whose id is handed to
                                    ' pTestEmail.
                                    If SelectedId = 0 Then Return
                                    Using dlg As New pTestEmail With {.SelectedId = SelectedId}
                                        dlg.ShowDialog(Me)
                                    End Using
                                End Sub)
        ' Each change of the grid's current row refills the fields from the database.
        AddHandler Grid.SelectionChanged, AddressOf ShowSelected
    End Sub

    Private Sub AddButton(text As String, action As Action)
        Dim btn As New Button With {.Text = text, .Width = 120, .Height = 28}
        AddHandler btn.Click, Sub() action()
        ButtonBar.Controls.Add(btn)
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        If Not DesignMode Then Reload()
    End Sub

    Public Sub Reload()
        Grid.DataSource = rp_sql.FetchAll()
    End Sub

    ''' <summary>
    ''' This is 0 when the grid has no current row. Update, Delete and Test Email all treat 0 as
    ''' nothing selected.
    ''' </summary>
    Public ReadOnly Property SelectedId As Integer
        Get
            If Grid.CurrentRow Is Nothing Then Return 0
            Return CInt(Grid.CurrentRow.Cells("rp_id").Value)
        End Get
    End Property

    Private Sub ShowSelected(sender As Object, e As EventArgs)
        ' The row is read again from rptable rather than from the grid. With no selection or no
        ' row found, the fields keep their current text.
        Dim row = If(SelectedId = 0, Nothing, rp_sql.FetchById(SelectedId))
        If row Is Nothing Then Return
        txtName.Text = row("rp_name").ToString()
        txtDis.Text = row("rp_dis").ToString()
        ' The stored type code is trimmed before cbType selects by it.
        cbType.SetReportTypeCode(row("rp_type").ToString().Trim())
        numMonth.Value = CInt(row("rp_month_no"))
        numDay.Value = CInt(row("rp_day_no"))
        numHour.Value = CInt(row("rp_hour_no"))
        txtTo.Text = row("rp_to").ToString()
        txtCc.Text = row("rp_cc").ToString()
        txtBcc.Text = row("rp_bc").ToString()
    End Sub

    ''' <summary>
    ''' A report needs a name, which also names its template, and a type.
    ''' </summary>
    Private Function FieldsValid() As Boolean
        ' SelectedReportTypeCode is Nothing while no type is chosen. The description and mail
        ' addresses may stay empty.
        If txtName.Text.Trim() = "" OrElse cbType.SelectedReportTypeCode Is Nothing Then
            MessageBox.Show("Please enter the report name and choose its type.", "Report", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Return True
    End Function

    Friend Sub AddReport()
        If Not FieldsValid() Then Return
        ' A 0 from Add is reported as a name clash, the only cause this message names. The grid
        ' reloads either way.
        If rp_sql.Add(txtName.Text.Trim(), txtDis.Text.Trim(), txtTo.Text.Trim(), txtCc.Text.Trim(), txtBcc.Text.Trim(), cbType.SelectedReportTypeCode,
                      CInt(numMonth.Value), CInt(numDay.Value), CInt(numHour.Value)) = 0 Then
            MessageBox.Show("Report Cannot Be Added" & vbCrLf & "Same Report Name Already Exist", "Add Request Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Reload()
    End Sub

    Friend Sub UpdateReport()
        Dim id = SelectedId
        ' The selection is checked first, so with no row selected Update does nothing and shows no
        ' warning.
        If id = 0 OrElse Not FieldsValid() Then Return
        ' The fields overwrite every column of the selected report, the name included, and a False
        ' result is reported as a name clash.
        If Not rp_sql.Update(id, txtName.Text.Trim(), txtDis.Text.Trim(), txtTo.Text.Trim(), txtCc.Text.Trim(), txtBcc.Text.Trim(), cbType.SelectedReportTypeCode,
                             CInt(numMonth.Value), CInt(numDay.Value), CInt(numHour.Value)) Then
            MessageBox.Show("Report Cannot Be Updated" & vbCrLf & "Same Report Name Already Exist", "Update Request Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Reload()
    End Sub

    Private Sub DeleteReport()
        Dim id = SelectedId
        If id = 0 Then Return
        If MessageBox.Show("Delete the selected report?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return
        If Not rp_sql.Delete(id) Then MessageBox.Show("The report cannot be deleted.", "Delete Request Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Reload()
    End Sub
End Class
