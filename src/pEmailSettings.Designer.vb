<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pEmailSettings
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
        Me.txtEmailID = New Scada.txt_box()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtEmailPassword = New Scada.txt_box()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSmtpServer = New Scada.txt_box()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtSmtpPort = New Scada.txt_box()
        Me.cbEmailSmtpSSL = New System.Windows.Forms.CheckBox()
        Me.btnCancel = New Scada.ScadaButton()
        Me.btnAdd = New Scada.ScadaButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 25)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Email ID"
        '
        'txtEmailID
        '
        Me.txtEmailID.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmailID.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtEmailID.IsValidationEnabled = True
        Me.txtEmailID.Location = New System.Drawing.Point(29, 37)
        Me.txtEmailID.MaxLength = 100
        Me.txtEmailID.Name = "txtEmailID"
        Me.txtEmailID.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtEmailID.Size = New System.Drawing.Size(616, 33)
        Me.txtEmailID.TabIndex = 25
        Me.txtEmailID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtEmailID.txt_type = Scada.txt_box.txttype.Alphabate
        Me.txtEmailID.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label2.Location = New System.Drawing.Point(12, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(277, 25)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Email Password / App Password"
        '
        'txtEmailPassword
        '
        Me.txtEmailPassword.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmailPassword.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtEmailPassword.IsValidationEnabled = True
        Me.txtEmailPassword.Location = New System.Drawing.Point(29, 105)
        Me.txtEmailPassword.MaxLength = 50
        Me.txtEmailPassword.Name = "txtEmailPassword"
        Me.txtEmailPassword.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtEmailPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtEmailPassword.Size = New System.Drawing.Size(616, 33)
        Me.txtEmailPassword.TabIndex = 27
        Me.txtEmailPassword.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtEmailPassword.txt_type = Scada.txt_box.txttype.Alphabate
        Me.txtEmailPassword.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label3.Location = New System.Drawing.Point(12, 146)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(169, 25)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "Email SMTP Server"
        '
        'txtSmtpServer
        '
        Me.txtSmtpServer.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSmtpServer.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtSmtpServer.IsValidationEnabled = True
        Me.txtSmtpServer.Location = New System.Drawing.Point(29, 174)
        Me.txtSmtpServer.MaxLength = 50
        Me.txtSmtpServer.Name = "txtSmtpServer"
        Me.txtSmtpServer.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtSmtpServer.Size = New System.Drawing.Size(616, 33)
        Me.txtSmtpServer.TabIndex = 29
        Me.txtSmtpServer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtSmtpServer.txt_type = Scada.txt_box.txttype.Alphabate
        Me.txtSmtpServer.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label4.Location = New System.Drawing.Point(12, 214)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 25)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Email SMTP Port"
        '
        'txtSmtpPort
        '
        Me.txtSmtpPort.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSmtpPort.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtSmtpPort.IsValidationEnabled = True
        Me.txtSmtpPort.Location = New System.Drawing.Point(29, 242)
        Me.txtSmtpPort.MaxLength = 5
        Me.txtSmtpPort.Name = "txtSmtpPort"
        Me.txtSmtpPort.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtSmtpPort.Size = New System.Drawing.Size(133, 33)
        Me.txtSmtpPort.TabIndex = 31
        Me.txtSmtpPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtSmtpPort.txt_type = Scada.txt_box.txttype.Numeric
        Me.txtSmtpPort.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'cbEmailSmtpSSL
        '
        Me.cbEmailSmtpSSL.AutoSize = True
        Me.cbEmailSmtpSSL.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.cbEmailSmtpSSL.Location = New System.Drawing.Point(203, 244)
        Me.cbEmailSmtpSSL.Name = "cbEmailSmtpSSL"
        Me.cbEmailSmtpSSL.Size = New System.Drawing.Size(164, 29)
        Me.cbEmailSmtpSSL.TabIndex = 33
        Me.cbEmailSmtpSSL.Text = "Email SMTP SSL"
        Me.cbEmailSmtpSSL.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.ButtonText = "Done"
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Location = New System.Drawing.Point(338, 290)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 34)
        Me.btnCancel.TabIndex = 35
        Me.btnCancel.TargetScreen = Nothing
        '
        'btnAdd
        '
        Me.btnAdd.ButtonText = "Update"
        Me.btnAdd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAdd.Location = New System.Drawing.Point(208, 290)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(112, 34)
        Me.btnAdd.TabIndex = 34
        Me.btnAdd.TargetScreen = Nothing
        '
        'pEmailSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(671, 333)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.cbEmailSmtpSSL)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtSmtpPort)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtSmtpServer)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtEmailPassword)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtEmailID)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "pEmailSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Email SMTP Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtEmailID As txt_box
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtEmailPassword As txt_box
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSmtpServer As txt_box
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSmtpPort As txt_box
    Friend WithEvents cbEmailSmtpSSL As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As ScadaButton
    Friend WithEvents btnAdd As ScadaButton
End Class
