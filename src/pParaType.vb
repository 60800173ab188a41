Imports System.Windows.Forms
Public Class pParaType
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Pt_sql As New Ptsql
    Dim _pt_id As Integer
    Public Property pt_id() As Int16
        Get
            Return _pt_id
        End Get
        Set(ByVal value As Int16)
            _pt_id = value
        End Set
    End Property
    Private Sub PParaType_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.txtParaKey.CharacterCasing = CharacterCasing.Upper
            If _pt_id <> 0 Then
                btnAdd.ButtonText = "Update"
                Dim dr As DataRow = Pt_sql.FetchById(_pt_id)
                If dr IsNot Nothing Then
                    txtParaName.Text = dr("pt_name").ToString()
                    OldParaKey = dr("pt_key").ToString().Trim()
                    txtParaKey.Text = dr("pt_key").ToString()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Dim OldParaKey As String
    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Try
            ' Nothing happens and no message is shown unless both text boxes report data_ok.
            If Me.txtParaName.data_ok And Me.txtParaKey.data_ok Then
                If _pt_id = 0 Then
                    ' Add returns the new id, and 0 means the insert was refused. _pt_id then
                    ' stays 0, so the form stays in add mode and another click retries the add.
                    _pt_id = Pt_sql.Add(Me.txtParaName.Text.Trim(), Me.txtParaKey.Text.Trim())
                    If _pt_id = 0 Then
                        MessageBox.Show("Parameter Type Cannot Be Added" + vbCrLf + "Same Parameter Name Or Key Already Exist", "Add Request Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        Me.DialogResult = DialogResult.OK
                    End If
                Else
                    ' A False result is reported as a duplicate name or key, and the dialog stays
                    ' open.
                    If Pt_sql.Update(_pt_id, Me.txtParaName.Text.Trim(), Me.txtParaKey.Text.Trim()) Then
                        Dim p_sql As New Psql
                        Dim tag_sql As New TagSql
                        ' This copies the new name and key into the parameter rows built from this
                        ' type. If it fails, the type row is already changed but the dialog stays
                        ' open.
                        If p_sql.UpdateByPtid(_pt_id, Me.txtParaName.Text.Trim(), Me.txtParaKey.Text.Trim()) Then
                            ' Tags, the tag list and device refreshes are touched only when the
                            ' key really changed. A name-only edit skips them.
                            If OldParaKey.Trim() <> Me.txtParaKey.Text.Trim() Then
                                For Each r As DataRow In tag_sql.FetchSysParaTags(_pt_id).Rows
                                    Dim d_name As String = r("d_name").ToString().Trim
                                    Dim new_name As String = r("sys_tag").ToString.Trim
                                    ' Each tag is found by its old name, device name plus "." plus
                                    ' the old key (for example "D1.TEMP"), and is renamed to the
                                    ' sys_tag value returned for that row.
                                    GlobalTags.TagDB.UpdateTagName($"{d_name}.{OldParaKey}", new_name)
                                Next
                                GlobalTags.SysTagList.Clear()
                                ' The global tag list is reloaded from the table after the renames
                                ' so that it shows the new names.
                                GlobalTags.SysTagList = tag_sql.FetchAllTags
                                Dim s_sql As New Ssql
                                ' For each parameter that uses this type, its device type is
                                ' looked up, and every row in Ssql with that device type has a
                                ' refresh requested by its d_g_id.
                                For Each rx As DataRow In p_sql.FetchBySystemPara(_pt_id).Rows
                                    Dim dtid As Integer = Integer.Parse(rx("p_dt_id").ToString())
                                    For Each dr As DataRow In s_sql.FetchByDeviceTypeId(dtid).Rows
                                        Dim dgid As Integer = Integer.Parse(dr("d_g_id").ToString())
                                        DeviceTaskManager.RequestRefresh(dgid)
                                    Next
                                Next
                            End If
                            Me.DialogResult = DialogResult.OK
                        Else
                            MessageBox.Show("Parameter Updated " + vbCrLf + "Need to Update the Station Parameter Manualy", "Update Request Partially Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Else
                        MessageBox.Show("Parameter Type Cannot Be Updateds" + vbCrLf + "Same Parameter Name Or Key Already Exist", "Update Request Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Closing with Cancel makes no change in the database.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

End Class
