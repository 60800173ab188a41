<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pDeviceType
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
        Me.txtDeviceName = New Scada.txt_box()
        Me.btnCancel = New Scada.ScadaButton()
        Me.btnAdd = New Scada.ScadaButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label1.Location = New System.Drawing.Point(5, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(167, 25)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Device Type Name"
        '
        'txtDeviceName
        '
        Me.txtDeviceName.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDeviceName.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtDeviceName.IsValidationEnabled = True
        Me.txtDeviceName.Location = New System.Drawing.Point(22, 35)
        Me.txtDeviceName.MaxLength = 8
        Me.txtDeviceName.Name = "txtDeviceName"
        Me.txtDeviceName.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtDeviceName.Size = New System.Drawing.Size(229, 33)
        Me.txtDeviceName.TabIndex = 1
        Me.txtDeviceName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtDeviceName.txt_type = Scada.txt_box.txttype.UserName
        Me.txtDeviceName.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'btnCancel
        '
        Me.btnCancel.ButtonText = "CANCEL"
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Location = New System.Drawing.Point(152, 88)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 34)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.TargetScreen = Nothing
        '
        'btnAdd
        '
        Me.btnAdd.ButtonText = "ADD"
        Me.btnAdd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAdd.Location = New System.Drawing.Point(15, 88)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(112, 34)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.TargetScreen = Nothing
        '
        'pDeviceType
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(276, 140)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtDeviceName)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAdd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "pDeviceType"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Device Type"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents txtDeviceName As txt_box
    Friend WithEvents btnCancel As ScadaButton
    Friend WithEvents btnAdd As ScadaButton
End Class
