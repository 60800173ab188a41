''' <summary>
''' Dialog for adding or editing one gateway; a g_id of zero saves a new gateway, and any other
''' value edits that gateway's row.
''' </summary>
Public Class Pgateway
    Dim G_sql As New Gsql
    ''' <summary>
    ''' Zero means no database row yet; it is set before the form loads to edit a row, and replaced
    ''' by the id that Add returns.
    ''' </summary>
    Dim _g_id As Short
    ''' <summary>
    ''' Name as loaded from the row, compared on save to decide whether the gate in
    ''' GlobalTags.GatewayDB must be renamed.
    ''' </summary>
    Dim OldGatewayName As String
    ''' <summary>
    ''' With a nonzero g_id, the form fills in that row's fields but saves them as a new gateway.
    ''' </summary>
    Public IsCopy As Boolean =  False

Public Property g_id As Short
    Get
        Return _g_id
    End Get

    Set(value As Short)
        _g_id = value
    End Set
End Property

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        Try
            ' If any input is not data_ok, the click does nothing and the dialog stays open.
            If (txtRefresh.data_ok And txtPort.data_ok And txtIp.data_ok And txtGateway.data_ok) Then


                ' CInt throws on text it cannot convert, and the Catch below shows that error.
                Dim portNumberInt As Integer = CInt(txtPort.Text.Trim())
                ' 65535 is the largest TCP port.
                If portNumberInt < 1 OrElse portNumberInt > 65535 Then
                    MessageBox.Show("Port Number must be between 1 and 65535.", "Invalid Port Number", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtPort.Focus()
                    Exit Sub
                End If


                Dim RefreshTime As Integer = CInt(txtRefresh.Text.Trim())
                ' For example, 0 and 100000 are both rejected here, while 1 and 99999 pass.
                If RefreshTime < 1 OrElse RefreshTime > 99999 Then
                    MessageBox.Show("Refresh Time must be between 1 and 99999.", "Invalid Refresh Time", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtRefresh.Focus()
                    Exit Sub
                End If

                If _g_id = 0 Then
                    ' Add returns the new id; zero means the insert failed, and the message
                    ' reports that as a duplicate name or IP.
                    _g_id = G_sql.Add(txtGateway.Text.Trim(), txtIp.Text.Trim(), portNumberInt, RefreshTime)
                    If _g_id = 0 Then
                        MessageBox.Show("GateWay Cannot Be Added" & vbCrLf & "Same GateWay Name OR IP Already Exist", "Add Request Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        ' The gate and its device task are created only after the row exists; on
                        ' failure _g_id stays zero, so another click retries Add.
                        GlobalTags.GatewayDB.CreateGate(txtGateway.Text.Trim(), _g_id, Nothing)
                        DeviceTaskManager.StartDeviceTask(_g_id)
                        Me.DialogResult = DialogResult.OK
                    End If
                Else
                    If G_sql.Update(_g_id, txtGateway.Text.Trim(), txtIp.Text.Trim(), portNumberInt, RefreshTime) Then
                        ' UpdateGate receives the old name exactly as loaded, but the comparison
                        ' here uses trimmed names.
                        If OldGatewayName.Trim() <> txtGateway.Text.Trim() Then
                            GlobalTags.GatewayDB.UpdateGate(OldGatewayName, txtGateway.Text.Trim())
                        End If
                        ' Asks the running device task to reconnect, so it uses the saved IP, port
                        ' and refresh time.
                        DeviceTaskManager.RequestReconnect(_g_id)
                        Me.DialogResult = DialogResult.OK
                    Else
                        MessageBox.Show("GateWay Cannot Be Updated" & vbCrLf & "Same GateWay Name OR IP Already Exist", "Add Request Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try


    End Sub

    Private Sub Pgateway_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If _g_id <> 0 Then
                btnAdd.ButtonText = "Update"
                ' Fields stay blank if no row matches the id.
                Dim dr As DataRow = G_sql.FetchById(_g_id)
                If dr IsNot Nothing Then
                    txtGateway.Text = dr("g_name").ToString()
                    OldGatewayName = dr("g_name").ToString()
                    txtIp.Text = dr("g_ip").ToString()
                    txtPort.Text = dr("g_port").ToString()
                    txtRefresh.Text = dr("g_reftime").ToString()
                End If
            End If
            If IsCopy Then
                ' This is cleared after the fetch because the fetch needs the source id, and
                ' BtnAdd_Click then takes the Add path.
                _g_id = 0
                btnAdd.ButtonText = "Add"
            End If


        Catch ex As Exception
            MsgBox(ex.ToString)
            ' A copy whose load failed is still saved as a new gateway, never over its source.
            If IsCopy Then _g_id = 0 : btnAdd.ButtonText = "Add"
        End Try
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub


End Class
