<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pTestEmail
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pTestEmail))
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.picWait = New System.Windows.Forms.PictureBox()
        Me.btnCancel = New Scada.ScadaButton()
        Me.btnSend = New Scada.ScadaButton()
        CType(Me.picWait, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(12, 95)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(376, 54)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "Ready to send"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picWait
        '
        Me.picWait.Image = CType(resources.GetObject("picWait.Image"), System.Drawing.Image)
        Me.picWait.Location = New System.Drawing.Point(175, 25)
        Me.picWait.Name = "picWait"
        Me.picWait.Size = New System.Drawing.Size(50, 50)
        Me.picWait.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picWait.TabIndex = 2
        Me.picWait.TabStop = False
        Me.picWait.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.ButtonText = "Done"
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Location = New System.Drawing.Point(217, 176)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(129, 34)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.TargetScreen = Nothing
        '
        'btnSend
        '
        Me.btnSend.ButtonText = "Send Email"
        Me.btnSend.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSend.Location = New System.Drawing.Point(66, 176)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(126, 34)
        Me.btnSend.TabIndex = 8
        Me.btnSend.TargetScreen = Nothing
        '
        'pTestEmail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(400, 233)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.picWait)
        Me.Controls.Add(Me.lblStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "pTestEmail"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Send Test Email"
        CType(Me.picWait, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents picWait As PictureBox
    Friend WithEvents btnCancel As ScadaButton
    Friend WithEvents btnSend As ScadaButton
End Class
