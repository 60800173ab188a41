<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pParaType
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
        Me.txtParaName = New Scada.txt_box()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtParaKey = New Scada.txt_box()
        Me.btnCancel = New Scada.ScadaButton()
        Me.btnAdd = New Scada.ScadaButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label1.Location = New System.Drawing.Point(12, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(199, 25)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Parameter Description"
        '
        'txtParaName
        '
        Me.txtParaName.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtParaName.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtParaName.IsValidationEnabled = True
        Me.txtParaName.Location = New System.Drawing.Point(29, 100)
        Me.txtParaName.MaxLength = 25
        Me.txtParaName.Name = "txtParaName"
        Me.txtParaName.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtParaName.Size = New System.Drawing.Size(293, 33)
        Me.txtParaName.TabIndex = 2
        Me.txtParaName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtParaName.txt_type = Scada.txt_box.txttype.Alphabate
        Me.txtParaName.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.Label2.Location = New System.Drawing.Point(12, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(153, 25)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Parameter Name"
        '
        'txtParaKey
        '
        Me.txtParaKey.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtParaKey.InvalidBorderColor = System.Drawing.Color.Red
        Me.txtParaKey.IsValidationEnabled = True
        Me.txtParaKey.Location = New System.Drawing.Point(29, 36)
        Me.txtParaKey.MaxLength = 10
        Me.txtParaKey.Name = "txtParaKey"
        Me.txtParaKey.NormalBorderColor = System.Drawing.SystemColors.WindowFrame
        Me.txtParaKey.Size = New System.Drawing.Size(293, 33)
        Me.txtParaKey.TabIndex = 1
        Me.txtParaKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtParaKey.txt_type = Scada.txt_box.txttype.UserName
        Me.txtParaKey.ValidBorderColor = System.Drawing.Color.LimeGreen
        '
        'btnCancel
        '
        Me.btnCancel.ButtonText = "CANCEL"
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Location = New System.Drawing.Point(190, 141)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 34)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.TargetScreen = Nothing
        '
        'btnAdd
        '
        Me.btnAdd.ButtonText = "ADD"
        Me.btnAdd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAdd.Location = New System.Drawing.Point(53, 141)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(112, 34)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.TargetScreen = Nothing
        '
        'pParaType
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(335, 187)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtParaKey)
        Me.Controls.Add(Me.txtParaName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "pParaType"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "pParaType"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents txtParaName As txt_box
    Friend WithEvents Label2 As Label
    Friend WithEvents txtParaKey As txt_box
    Friend WithEvents btnCancel As ScadaButton
    Friend WithEvents btnAdd As ScadaButton
End Class
