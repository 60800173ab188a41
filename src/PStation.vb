' A dialog that adds a new station or edits an existing one, depending on the station id set
' before it is shown. On load, a nonzero id fills the fields from the stored row and remembers the
' old name and gateway. With IsCopy, the fields stay filled but the id is cleared, so saving adds
' a new station. Saving validates the inputs, then adds or updates the row. It keeps the in-memory
' device and tag stores in step, requests gateway refreshes and returns OK to the caller.
Imports System.Data.SqlClient

Public Class pStation
    Dim S_sql As New Ssql
    Private _s_id As Integer 'station id

    ''' <summary>
    ''' Captured at load so an update can rename the device and its tags and refresh the gateway the
    ''' station left.
    ''' </summary>
    Private OldStationName As String
    Private oldGatewayId As Integer = 0
    Public IsCopy As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Must be set before the form loads, since Load reads it to choose edit or add mode; zero
    ''' means a new station.
    ''' </summary>
    Public Property s_id As Short
        Get
            Return CShort(_s_id)
        End Get
        Set(value As Short)
            _s_id = value
        End Set
    End Property

    Private Sub PStation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Cb_DeviceType.Sub_refresh()
            Cb_Gateway.Sub_refresh()
            txtDeviceName.CharacterCasing = CharacterCasing.Upper

            If _s_id <> 0 Then
                btnAdd.ButtonText = "Update"

                Dim dr As DataRow = S_sql.FetchById(_s_id)
                If dr IsNot Nothing Then
                    txtDeviceName.Text = dr("d_name").ToString()
                    txtDeviceDis.Text = dr("d_dis").ToString()
                    OldStationName = dr("d_name").ToString.Trim

                    txtAddress.Text = dr("d_add").ToString
                    ' Kept separately from the combo so a later gateway change can still refresh
                    ' the previous gateway.
                    oldGatewayId = Integer.Parse(dr("d_g_id").ToString)
                    Cb_Gateway.Set_g_id = oldGatewayId
                    Cb_DeviceType.Set_dt_id = CInt(dr("d_dt_id").ToString)
                End If
            End If
            ' Runs after the fill, so a copy keeps the source's values but takes the add path on
            ' save.
            If IsCopy Then
                _s_id = 0
                btnAdd.ButtonText = "Add"
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            ' A copy whose load failed is still saved as a new station, never over its source.
            If IsCopy Then _s_id = 0 : btnAdd.ButtonText = "Add"
        End Try
    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Try

            ' If any box is not data_ok or either combo has no positive id, the click does nothing
            ' and shows no message.
            If txtAddress.data_ok And txtDeviceDis.data_ok And txtDeviceName.data_ok And Cb_DeviceType.Get_dt_id > 0 And Cb_Gateway.Get_g_id > 0 Then
                Dim tag_sql As New TagSql

                Dim stationAddress As Integer = CInt(txtAddress.Text)
                ' For example, "0" or "251" is rejected with focus returned to the box, while
                ' "250" passes.
                If stationAddress < 1 OrElse stationAddress > 250 Then
                    MessageBox.Show("Station address must be between 1 and 250.", "Invalid Address", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtAddress.Focus()
                    Exit Sub
                End If
                Dim gateway_id As Integer = Cb_Gateway.Get_g_id
                If _s_id = 0 Then
                    _s_id = S_sql.Add(gateway_id, Cb_DeviceType.Get_dt_id, txtDeviceName.Text.Trim(), txtDeviceDis.Text.Trim(), stationAddress, 0)
                    ' Add returns 0 when no row was inserted, so _s_id stays 0 and a later click
                    ' tries to add again.
                    If _s_id = 0 Then
                        MessageBox.Show("Station Cannot Be Added" & vbCrLf & "Same Device Name Already Exist", "Add Request Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        GlobalTags.DeviceDB.CreateDevice(txtDeviceName.Text.Trim(), _s_id, "Initializing")

                        'here we make table for tag list
                        For Each r As DataRow In tag_sql.FetchDeviceTags(_s_id).Rows
                            ' Each tag listed for the new station is created with an initial value
                            ' of 0.
                            GlobalTags.TagDB.CreateTag(r("sys_tag").ToString.Trim, 0)
                        Next

                        DeviceTaskManager.RequestRefresh(gateway_id)

                        ' The shared tag list is reloaded from the database so other code sees the
                        ' new station's tags.
                        GlobalTags.SysTagList.Clear()
                        GlobalTags.SysTagList = tag_sql.FetchAllTags()

                        Me.DialogResult = DialogResult.OK
                    End If
                Else
                    If S_sql.Update(_s_id, gateway_id, Cb_DeviceType.Get_dt_id, txtDeviceName.Text.Trim, txtDeviceDis.Text.Trim, CInt(txtAddress.Text), 0) Then
                        ' Renaming happens only when the trimmed name changed. Each tag is renamed
                        ' from "OldName.p_key" to its sys_tag, e.g. "ST1.P1" for old name ST1 and
                        ' key P1.
                        If OldStationName.Trim <> txtDeviceName.Text.Trim Then
                            GlobalTags.DeviceDB.UpdateDevice(OldStationName, txtDeviceName.Text.Trim)
                            For Each r As DataRow In tag_sql.FetchDeviceTags(_s_id).Rows
                                Dim pkey As String = r("p_key").ToString.Trim
                                Dim sysTag As String = r("sys_tag").ToString.Trim
                                GlobalTags.TagDB.UpdateTagName(String.Format("{0}.{1}", OldStationName, pkey), sysTag)
                            Next
                        End If

                        ' When the station moved, the old gateway is refreshed as well as the new
                        ' one, which is always refreshed.
                        If gateway_id <> oldGatewayId Then
                            DeviceTaskManager.RequestRefresh(oldGatewayId)
                        End If

                        DeviceTaskManager.RequestRefresh(gateway_id)

                        GlobalTags.SysTagList.Clear()
                        GlobalTags.SysTagList = tag_sql.FetchAllTags()

                        Me.DialogResult = DialogResult.OK
                    Else
                        MessageBox.Show("Station Cannot Be Updateds" & vbCrLf & "Same Device Name Already Exist", "Add Request Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
