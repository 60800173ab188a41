''' <summary>
''' Dialog form that either adds a new device type or renames an existing one, using the Dtsql
''' helper for storage. Before showing the form, the caller sets dt_id: zero means add, and non-zero
''' means edit that record. On load in edit mode, the button reads Update and the name box is filled
''' from FetchById. Clicking the button calls Add or Update and closes the form with OK on success.
''' Names are typed in upper case.
''' </summary>
Public Class pDeviceType
    Private dt_sql As New Dtsql
    Private _dt_id As Short
    Public Property dt_id As Short
        Get
            Return _dt_id
        End Get
        Set(value As Short)
            _dt_id = value
        End Set
    End Property
    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Try
            ' If data_ok is false, nothing happens and the dialog stays open for correction.
            If txtDeviceName.data_ok Then
                If _dt_id = 0 Then
                    ' After a successful add, _dt_id holds the new id, so the caller can read
                    ' dt_id once the dialog returns OK.
                    _dt_id = CShort(dt_sql.Add(txtDeviceName.Text))
                    ' A zero result is treated as a duplicate name, and _dt_id stays 0 so another
                    ' attempt still takes the add path.
                    If _dt_id = 0 Then
                        MessageBox.Show("DeviceType Cannot Be Added" + vbCrLf + "Same DeviceType Already Exist", "Add Request Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        DialogResult = DialogResult.OK
                    End If
                Else
                    If dt_sql.Update(_dt_id, txtDeviceName.Text) Then
                        DialogResult = DialogResult.OK
                    Else
                        MessageBox.Show("DeviceType Cannot Be Updated" + vbCrLf + "Same DeviceType Already Exist", "Add Request Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub
    Private Sub PDeviceType_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            txtDeviceName.CharacterCasing = CharacterCasing.Upper
            If _dt_id <> 0 Then
                btnAdd.ButtonText = "Update"
                Dim row = dt_sql.FetchById(_dt_id)
                If row IsNot Nothing Then
                    txtDeviceName.Text = row("dt_name").ToString
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
End Class
