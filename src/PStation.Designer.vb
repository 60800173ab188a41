<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pStation
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtAddress = New Scada.txt_box()
        Me.btnCancel = New Scada.ScadaButton()
        Me.btnAdd = New Scada.ScadaButton()
        Me.txtDeviceName = New Scada.txt_box()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Cb_Gateway = New Scada.cbGateway()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Cb_DeviceType = New Scada.cbDeviceType()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDeviceDis = New Scada.txt_box()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label2.Location = New System.Drawing.Point(6, 277)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(140, 25)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Device Address"
        '
        'txtAddress
        '
        Me.txtAddress.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAddress.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtAddress.IsValidationEnabled = True
        Me.txtAddress.Location = New System.Drawing.Point(23, 306)
        Me.txtAddress.MaxLength = 3
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtAddress.Size = New System.Drawing.Size(341, 33)
        Me.txtAddress.TabIndex = 5
        Me.txtAddress.Text = "0"
        Me.txtAddress.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtAddress.txt_type = Scada.txt_box.txttype.Numeric
        Me.txtAddress.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'btnCancel
        '
        Me.btnCancel.ButtonText = "CANCEL"
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Location = New System.Drawing.Point(194, 363)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 34)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.TargetScreen = Nothing
        '
        'btnAdd
        '
        Me.btnAdd.ButtonText = "ADD"
        Me.btnAdd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAdd.Location = New System.Drawing.Point(57, 363)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(112, 34)
        Me.btnAdd.TabIndex = 6
        Me.btnAdd.TargetScreen = Nothing
        '
        'txtDeviceName
        '
        Me.txtDeviceName.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDeviceName.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtDeviceName.IsValidationEnabled = True
        Me.txtDeviceName.Location = New System.Drawing.Point(23, 167)
        Me.txtDeviceName.MaxLength = 10
        Me.txtDeviceName.Name = "txtDeviceName"
        Me.txtDeviceName.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtDeviceName.Size = New System.Drawing.Size(341, 33)
        Me.txtDeviceName.TabIndex = 3
        Me.txtDeviceName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtDeviceName.txt_type = Scada.txt_box.txttype.UserName
        Me.txtDeviceName.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label1.Location = New System.Drawing.Point(6, 139)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(123, 25)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Device Name"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label5.Location = New System.Drawing.Point(6, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(142, 25)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "GateWay Name"
        '
        'Cb_Gateway
        '
        Me.Cb_Gateway.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cb_Gateway.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Cb_Gateway.FormattingEnabled = True
        Me.Cb_Gateway.Location = New System.Drawing.Point(23, 33)
        Me.Cb_Gateway.Name = "Cb_Gateway"
        Me.Cb_Gateway.Size = New System.Drawing.Size(341, 33)
        Me.Cb_Gateway.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label6.Location = New System.Drawing.Point(6, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 25)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Device Type"
        '
        'Cb_DeviceType
        '
        Me.Cb_DeviceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cb_DeviceType.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Cb_DeviceType.FormattingEnabled = True
        Me.Cb_DeviceType.Location = New System.Drawing.Point(23, 100)
        Me.Cb_DeviceType.Name = "Cb_DeviceType"
        Me.Cb_DeviceType.Size = New System.Drawing.Size(341, 33)
        Me.Cb_DeviceType.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label3.Location = New System.Drawing.Point(14, 209)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(169, 25)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Device Description"
        '
        'txtDeviceDis
        '
        Me.txtDeviceDis.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDeviceDis.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtDeviceDis.IsValidationEnabled = True
        Me.txtDeviceDis.Location = New System.Drawing.Point(23, 237)
        Me.txtDeviceDis.MaxLength = 50
        Me.txtDeviceDis.Name = "txtDeviceDis"
        Me.txtDeviceDis.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtDeviceDis.Size = New System.Drawing.Size(341, 33)
        Me.txtDeviceDis.TabIndex = 4
        Me.txtDeviceDis.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtDeviceDis.txt_type = Scada.txt_box.txttype.Alphabate
        Me.txtDeviceDis.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'pStation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(414, 418)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDeviceDis)
        Me.Controls.Add(Me.Cb_DeviceType)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Cb_Gateway)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtAddress)
        Me.Controls.Add(Me.txtDeviceName)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAdd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "pStation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Station"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As Label
    Friend WithEvents txtAddress As txt_box
    Friend WithEvents btnCancel As ScadaButton
    Friend WithEvents btnAdd As ScadaButton
    Friend WithEvents txtDeviceName As txt_box
    Friend WithEvents Label1 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Cb_Gateway As cbGateway
    Friend WithEvents Label6 As Label
    Friend WithEvents Cb_DeviceType As cbDeviceType
    Friend WithEvents Label3 As Label
    Friend WithEvents txtDeviceDis As txt_box
End Class
