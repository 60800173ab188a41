''' <summary>
''' A dialog that adds, edits or copies one Modbus parameter definition for a device type. The
''' caller sets p_id and IsCopy before the form loads. On load the form fills its fields from the
''' stored row, and a copy then clears the id so that saving inserts rather than updates. Saving
''' checks the inputs, then calls Add or Update on the same Psql object. A new parameter also gets a
''' tag for each station of the device type and reloads the system tag list, and both paths ask each
''' station's device task to refresh. DialogResult becomes OK only after a successful save.
''' </summary>
Public Class pParameter
    Private p_sql As New Psql
    ''' <summary>
    ''' Zero means a new parameter and any other value selects the stored row. A successful Add
    ''' replaces it with the returned id.
    ''' </summary>
    Private _p_id As Short
    ''' <summary>
    ''' Must be set before Load runs, because Load is where it is read.
    ''' </summary>
    Public IsCopy As Boolean = False
    Public Property p_id() As Short
        Get
            Return _p_id
        End Get
        Set(ByVal Value As Short)
            _p_id = Value
        End Set
    End Property


    Private Sub PParameter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' All four lists are refreshed before any value from the stored row is assigned to
            ' them below.
            Cb_DeviceType.Sub_refresh()
            Cb_ParaName.Sub_refresh()
            Cb_ModbusDataFormat.Sub_refresh()
            Cb_ModbusRegType.Sub_refresh()

            ' The Short converts to Boolean, so any nonzero id counts as an existing parameter;
            ' for example, 0 skips the fetch and 7 fetches row 7.
            If (_p_id) Then
                ' Existing Parameter
                btnAdd.ButtonText = "Update"
                Dim res_dr As DataRow = p_sql.FetchById(_p_id)

                If res_dr IsNot Nothing Then

                    txtRegAddress.Text = res_dr.Item("p_add").ToString
                    txtMulFactor.Text = res_dr.Item("p_m").ToString
                    txtAdditionFactor.Text = res_dr.Item("p_c").ToString
                    Cb_DeviceType.Set_dt_id = res_dr.Item("p_dt_id").ToString

                    Cb_ModbusRegType.SetRegisterCode(res_dr.Item("p_mr_t"))
                    Cb_ParaName.Text = res_dr.Item("p_name").ToString.Trim
                    Cb_ModbusDataFormat.Text = res_dr.Item("p_type").ToString

                Else
                    ' Default to Holding Register
                    Cb_ModbusRegType.SetRegisterCode(4)
                End If

            End If

            ' This runs after the fields are filled, so a copy keeps the source's values but is
            ' saved as a new row.
            If IsCopy Then
                ' This is a copy operation, reset p_id to 0 for new insertion
                _p_id = 0
                btnAdd.ButtonText = "Add"
            End If


        Catch ex As Exception
            MsgBox(ex.ToString)
            ' A copy whose load failed is still saved as a new parameter, never over its source.
            If IsCopy Then _p_id = 0 : btnAdd.ButtonText = "Add"
        End Try
    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Try
            

            ' An Integer compared with Nothing is compared with 0, so every selected id must be
            ' positive. When any check fails, the click does nothing and shows no message.
            If (txtAdditionFactor.data_ok And txtMulFactor.data_ok And txtRegAddress.data_ok _
                And Cb_ModbusDataFormat.Get_format_id > Nothing And Cb_ParaName.GetPtId > Nothing) _
                And Cb_DeviceType.Get_dt_id > Nothing Then
                ' validate that all data element have valid data


                Dim regAddress As Integer = CInt(txtRegAddress.Text)
                ' For example, 100000 is refused here. Non-numeric text already made CInt throw,
                ' and the outer handler shows that exception.
                If regAddress < 0 OrElse regAddress > 99999 Then
                    MessageBox.Show("Register address must be between 0 and 99,999.",
                        "Invalid Address", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtRegAddress.Focus()
                    txtRegAddress.SelectAll()
                    Exit Sub
                End If

                ' Validate multiply count
                Dim mulFactor As Double
                ' Invariant culture means a dot is the decimal separator whatever the system
                ' locale is, so "0.1" parses and "0,1" fails.
                If Not Double.TryParse(txtMulFactor.Text, Globalization.NumberStyles.Float,
                           Globalization.CultureInfo.InvariantCulture, mulFactor) Then
                    MessageBox.Show("Invalid Multiplication input", "Error",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtMulFactor.Focus()
                    txtMulFactor.SelectAll()
                    Exit Sub
                End If

                ' Validate addition factor
                Dim addFactor As Double
                If Not Double.TryParse(txtAdditionFactor.Text, Globalization.NumberStyles.Float,
                           Globalization.CultureInfo.InvariantCulture, addFactor) Then
                    MessageBox.Show("Invalid Addition Factor input", "Error",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtAdditionFactor.Focus()
                    txtAdditionFactor.SelectAll()
                    Exit Sub
                End If

                ' Validate register type
                Dim modbusRegCode As Integer = Cb_ModbusRegType.SelectedRegisterCode
                ' A negative code means no valid register type is selected.
                If modbusRegCode < 0 Then
                    MessageBox.Show("Modbus Register Selection type is not valid",
                        "Invalid Modbus Selection Type", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                ' Get parameter key
                Dim paraKey As String = Cb_ParaName.GetParameterKey()
                Dim s_dt_id As Integer = Cb_DeviceType.Get_dt_id()
                Dim s_sql As New Ssql
                ' The stations are fetched before saving because both the add and the update
                ' branch loop over them.
                Dim stations As DataTable = s_sql.FetchByDeviceTypeId(s_dt_id)

                If _p_id = Nothing Then


                    ' Add returns the new id, or 0 when it fails. On failure _p_id stays 0, so the
                    ' next click tries to insert again.
                    _p_id = p_sql.Add(s_dt_id, modbusRegCode, Cb_ParaName.GetPtId, Cb_ParaName.GetParameterName, Cb_ParaName.GetParameterKey, Cb_ModbusDataFormat.Get_format_code,
                    regAddress, mulFactor, addFactor)

                    If _p_id = Nothing Then

                        MessageBox.Show("Parameter Cannot Be Added" & vbCrLf &
                                        "Same Parameter for this DeviceType Already Exist", "Add Request Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else

                        ' Each station gets the tag "station.key" with value 0; for example,
                        ' station "S1" and key "VOLT" give "S1.VOLT".
                        For Each row As DataRow In stations.Rows

                            Dim d_g_id As Integer = Integer.Parse(row("d_g_id").ToString)
                            Dim s_name As String = row("d_name").ToString

                            GlobalTags.TagDB.CreateTag(s_name & "." & paraKey, 0)
                            DeviceTaskManager.RequestRefresh(d_g_id)

                        Next
                        Dim tag_sql As New TagSql
                        ' The cached tag list is replaced from the database so that it includes
                        ' the tags just created.
                        GlobalTags.SysTagList.Clear()
                        GlobalTags.SysTagList = tag_sql.FetchAllTags

                        Me.DialogResult = DialogResult.OK
                    End If

                Else

                    ' Update returns False on failure. This branch creates no tags, so the
                    ' parameter key's tags are left as they are.
                    If Not p_sql.Update(_p_id, s_dt_id, modbusRegCode, Cb_ParaName.GetPtId, Cb_ParaName.GetParameterName, Cb_ParaName.GetParameterKey, Cb_ModbusDataFormat.Get_format_code,
                    regAddress, mulFactor, addFactor) Then

                        MessageBox.Show("Parameter Cannot Be Updated" & vbCrLf &
                                        "Same Parameter for this DeviceType Already Exist", "Add Request Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        ' Each station whose device type owns this parameter is asked to refresh
                        ' so that it picks up the changed definition.
                        For Each row As DataRow In stations.Rows
                            Dim d_g_id As Integer = Integer.Parse(row("d_g_id").ToString)

                            DeviceTaskManager.RequestRefresh(d_g_id)
                        Next
                        Me.DialogResult = DialogResult.OK
                    End If

                End If


            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel

    End Sub


End Class
