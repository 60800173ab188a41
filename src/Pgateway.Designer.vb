<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Pgateway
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtRefresh = New Scada.txt_box()
        Me.txtPort = New Scada.txt_box()
        Me.txtIp = New Scada.txt_box()
        Me.txtGateway = New Scada.txt_box()
        Me.btnCancel = New Scada.ScadaButton()
        Me.btnAdd = New Scada.ScadaButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label1.Location = New System.Drawing.Point(6, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(142, 25)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "GateWay Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label2.Location = New System.Drawing.Point(6, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 25)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "IP Address"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label3.Location = New System.Drawing.Point(6, 133)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 25)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Port Number"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label4.Location = New System.Drawing.Point(6, 197)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 25)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Refresh Time"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label5.Location = New System.Drawing.Point(239, 232)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 25)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Sec"
        '
        'txtRefresh
        '
        Me.txtRefresh.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRefresh.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtRefresh.IsValidationEnabled = True
        Me.txtRefresh.Location = New System.Drawing.Point(48, 228)
        Me.txtRefresh.MaxLength = 6
        Me.txtRefresh.Name = "txtRefresh"
        Me.txtRefresh.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtRefresh.Size = New System.Drawing.Size(185, 33)
        Me.txtRefresh.TabIndex = 9
        Me.txtRefresh.Text = "5"
        Me.txtRefresh.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtRefresh.txt_type = Scada.txt_box.txttype.Numeric
        Me.txtRefresh.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'txtPort
        '
        Me.txtPort.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPort.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtPort.IsValidationEnabled = True
        Me.txtPort.Location = New System.Drawing.Point(48, 163)
        Me.txtPort.MaxLength = 5
        Me.txtPort.Name = "txtPort"
        Me.txtPort.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtPort.Size = New System.Drawing.Size(185, 33)
        Me.txtPort.TabIndex = 8
        Me.txtPort.Text = "502"
        Me.txtPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtPort.txt_type = Scada.txt_box.txttype.Numeric
        Me.txtPort.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'txtIp
        '
        Me.txtIp.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIp.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtIp.IsValidationEnabled = True
        Me.txtIp.Location = New System.Drawing.Point(48, 98)
        Me.txtIp.MaxLength = 15
        Me.txtIp.Name = "txtIp"
        Me.txtIp.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtIp.Size = New System.Drawing.Size(185, 33)
        Me.txtIp.TabIndex = 7
        Me.txtIp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtIp.txt_type = Scada.txt_box.txttype.IPAddress
        Me.txtIp.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'txtGateway
        '
        Me.txtGateway.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGateway.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtGateway.IsValidationEnabled = True
        Me.txtGateway.Location = New System.Drawing.Point(48, 33)
        Me.txtGateway.MaxLength = 10
        Me.txtGateway.Name = "txtGateway"
        Me.txtGateway.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtGateway.Size = New System.Drawing.Size(185, 33)
        Me.txtGateway.TabIndex = 6
        Me.txtGateway.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtGateway.txt_type = Scada.txt_box.txttype.Alphabate
        Me.txtGateway.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'btnCancel
        '
        Me.btnCancel.ButtonText = "CANCEL"
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Location = New System.Drawing.Point(149, 274)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 34)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.TargetScreen = Nothing
        '
        'btnAdd
        '
        Me.btnAdd.ButtonText = "ADD"
        Me.btnAdd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAdd.Location = New System.Drawing.Point(12, 274)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(112, 34)
        Me.btnAdd.TabIndex = 4
        Me.btnAdd.TargetScreen = Nothing
        '
        'Pgateway
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(296, 317)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtRefresh)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.txtIp)
        Me.Controls.Add(Me.txtGateway)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAdd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Pgateway"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GateWay Control"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnAdd As ScadaButton
    Friend WithEvents btnCancel As ScadaButton
    Friend WithEvents txtGateway As txt_box
    Friend WithEvents txtIp As txt_box
    Friend WithEvents txtPort As txt_box
    Friend WithEvents txtRefresh As txt_box
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
End Class
