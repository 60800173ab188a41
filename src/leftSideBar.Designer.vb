<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class leftSideBar
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.LeftPanel = New Scada.GradientPanel()
        Me.BtnTag = New System.Windows.Forms.Button()
        Me.BtnRefresh = New System.Windows.Forms.Button()
        Me.BtnGraphics = New System.Windows.Forms.Button()
        Me.LeftPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'LeftPanel
        '
        Me.LeftPanel.Controls.Add(Me.BtnTag)
        Me.LeftPanel.Controls.Add(Me.BtnRefresh)
        Me.LeftPanel.Controls.Add(Me.BtnGraphics)
        Me.LeftPanel.Direction = Scada.GradientPanel.GradientDirection.Vertical
        Me.LeftPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LeftPanel.EndColor = System.Drawing.Color.FromArgb(CType(CType(143, Byte), Integer), CType(CType(182, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.LeftPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftPanel.Name = "LeftPanel"
        Me.LeftPanel.Size = New System.Drawing.Size(50, 498)
        Me.LeftPanel.StartColor = System.Drawing.Color.FromArgb(CType(CType(94, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.LeftPanel.TabIndex = 0
        '
        'BtnTag
        '
        Me.BtnTag.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnTag.BackColor = System.Drawing.Color.Transparent
        Me.BtnTag.BackgroundImage = My.Resources.Resources.product_development
        Me.BtnTag.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BtnTag.Location = New System.Drawing.Point(8, 454)
        Me.BtnTag.Name = "BtnTag"
        Me.BtnTag.Size = New System.Drawing.Size(35, 35)
        Me.BtnTag.TabIndex = 2
        Me.BtnTag.UseVisualStyleBackColor = False
        '
        'BtnRefresh
        '
        Me.BtnRefresh.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnRefresh.BackColor = System.Drawing.Color.Transparent
        Me.BtnRefresh.BackgroundImage = My.Resources.Resources.loading_arrow
        Me.BtnRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BtnRefresh.Location = New System.Drawing.Point(8, 382)
        Me.BtnRefresh.Name = "BtnRefresh"
        Me.BtnRefresh.Size = New System.Drawing.Size(35, 35)
        Me.BtnRefresh.TabIndex = 1
        Me.BtnRefresh.UseVisualStyleBackColor = False
        '
        'BtnGraphics
        '
        Me.BtnGraphics.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnGraphics.BackColor = System.Drawing.Color.Transparent
        Me.BtnGraphics.BackgroundImage = My.Resources.Resources.image_editing
        Me.BtnGraphics.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BtnGraphics.Location = New System.Drawing.Point(8, 418)
        Me.BtnGraphics.Name = "BtnGraphics"
        Me.BtnGraphics.Size = New System.Drawing.Size(35, 35)
        Me.BtnGraphics.TabIndex = 0
        Me.BtnGraphics.UseVisualStyleBackColor = False
        '
        'leftSideBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LeftPanel)
        Me.Name = "leftSideBar"
        Me.Size = New System.Drawing.Size(50, 498)
        Me.LeftPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LeftPanel As GradientPanel
    Friend WithEvents BtnGraphics As Button
    Friend WithEvents BtnRefresh As Button
    Friend WithEvents BtnTag As Button
End Class
