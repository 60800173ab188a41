<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DebugScreen
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DebugScreen))
        Me.RC = New Scada.RuntimeCanvas()
        Me.SuspendLayout()
        '
        'RC
        '
        Me.RC.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RC.CurrentScreen = Nothing
        Me.RC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RC.Location = New System.Drawing.Point(0, 0)
        Me.RC.Name = "RC"
        Me.RC.Size = New System.Drawing.Size(965, 401)
        Me.RC.TabIndex = 0
        '
        'DebugScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(965, 401)
        Me.Controls.Add(Me.RC)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "DebugScreen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Debug Screen"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RC As RuntimeCanvas
End Class
