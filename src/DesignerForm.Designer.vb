<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DesignerForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DesignerForm))
        Me.SStrip = New System.Windows.Forms.StatusStrip()
        Me.TSStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MStrip = New System.Windows.Forms.MenuStrip()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbNew = New System.Windows.Forms.ToolStripButton()
        Me.tsbOpen = New System.Windows.Forms.ToolStripButton()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.tsbRun = New System.Windows.Forms.ToolStripButton()
        Me.tsbZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.tscbZoom = New System.Windows.Forms.ToolStripComboBox()
        Me.tsbZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.SContainer_Main = New System.Windows.Forms.SplitContainer()
        Me.lstScreens = New System.Windows.Forms.ListBox()
        Me.cmsScreens = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SetAsHomeScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SContainer_Sub = New System.Windows.Forms.SplitContainer()
        Me.SContainer_Designer = New System.Windows.Forms.SplitContainer()
        Me.DCanvas = New Scada.DesignerCanvas()
        Me.SContainer_Tool = New System.Windows.Forms.SplitContainer()
        Me.TControl_Tools = New System.Windows.Forms.TabControl()
        Me.TP_Objects = New System.Windows.Forms.TabPage()
        Me.lstToolbox = New System.Windows.Forms.ListBox()
        Me.TP_Symbols = New System.Windows.Forms.TabPage()
        Me.propShape = New System.Windows.Forms.PropertyGrid()
        Me.SStrip.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.SContainer_Main, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SContainer_Main.Panel1.SuspendLayout()
        Me.SContainer_Main.Panel2.SuspendLayout()
        Me.SContainer_Main.SuspendLayout()
        Me.cmsScreens.SuspendLayout()
        CType(Me.SContainer_Sub, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SContainer_Sub.Panel1.SuspendLayout()
        Me.SContainer_Sub.Panel2.SuspendLayout()
        Me.SContainer_Sub.SuspendLayout()
        CType(Me.SContainer_Designer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SContainer_Designer.Panel1.SuspendLayout()
        Me.SContainer_Designer.SuspendLayout()
        CType(Me.SContainer_Tool, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SContainer_Tool.Panel1.SuspendLayout()
        Me.SContainer_Tool.Panel2.SuspendLayout()
        Me.SContainer_Tool.SuspendLayout()
        Me.TControl_Tools.SuspendLayout()
        Me.TP_Objects.SuspendLayout()
        Me.SuspendLayout()
        '
        'SStrip
        '
        Me.SStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSStatusLabel})
        Me.SStrip.Location = New System.Drawing.Point(0, 481)
        Me.SStrip.Name = "SStrip"
        Me.SStrip.Size = New System.Drawing.Size(1099, 22)
        Me.SStrip.TabIndex = 1
        Me.SStrip.Text = "StatusStrip1"
        '
        'TSStatusLabel
        '
        Me.TSStatusLabel.Name = "TSStatusLabel"
        Me.TSStatusLabel.Size = New System.Drawing.Size(80, 17)
        Me.TSStatusLabel.Text = "TSStatusLabel"
        '
        'MStrip
        '
        Me.MStrip.Location = New System.Drawing.Point(0, 0)
        Me.MStrip.Name = "MStrip"
        Me.MStrip.Size = New System.Drawing.Size(1099, 24)
        Me.MStrip.TabIndex = 2
        Me.MStrip.Text = "MenuStrip1"
        Me.MStrip.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbNew, Me.tsbOpen, Me.tsbSave, Me.tsbRun, Me.tsbZoomOut, Me.tscbZoom, Me.tsbZoomIn})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1099, 39)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "TStrip"
        '
        'tsbNew
        '
        Me.tsbNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNew.Image = My.Resources.Resources.add_file
        Me.tsbNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNew.Name = "tsbNew"
        Me.tsbNew.Size = New System.Drawing.Size(23, 36)
        Me.tsbNew.Text = "ToolStripButton1"
        '
        'tsbOpen
        '
        Me.tsbOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpen.Image = My.Resources.Resources.open_folder
        Me.tsbOpen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpen.Name = "tsbOpen"
        Me.tsbOpen.Size = New System.Drawing.Size(36, 36)
        Me.tsbOpen.Text = "ToolStripButton2"
        '
        'tsbSave
        '
        Me.tsbSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSave.Image = CType(resources.GetObject("tsbSave.Image"), System.Drawing.Image)
        Me.tsbSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSave.Name = "tsbSave"
        Me.tsbSave.Size = New System.Drawing.Size(36, 36)
        Me.tsbSave.Text = "ToolStripButton1"
        Me.tsbSave.ToolTipText = "Save Graphics (Ctrl+S)"
        '
        'tsbRun
        '
        Me.tsbRun.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRun.Image = My.Resources.Resources.runtime
        Me.tsbRun.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRun.Name = "tsbRun"
        Me.tsbRun.Size = New System.Drawing.Size(23, 36)
        Me.tsbRun.Text = "ToolStripButton3"
        '
        'tsbZoomOut
        '
        Me.tsbZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbZoomOut.Image = My.Resources.Resources.zoom_out
        Me.tsbZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbZoomOut.Name = "tsbZoomOut"
        Me.tsbZoomOut.Size = New System.Drawing.Size(23, 36)
        Me.tsbZoomOut.Text = "tsbZoomOut"
        '
        'tscbZoom
        '
        Me.tscbZoom.Name = "tscbZoom"
        Me.tscbZoom.Size = New System.Drawing.Size(121, 39)
        '
        'tsbZoomIn
        '
        Me.tsbZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbZoomIn.Image = My.Resources.Resources.zoom_in
        Me.tsbZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbZoomIn.Name = "tsbZoomIn"
        Me.tsbZoomIn.Size = New System.Drawing.Size(23, 36)
        Me.tsbZoomIn.Text = "tsbZoomIn"
        '
        'SContainer_Main
        '
        Me.SContainer_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SContainer_Main.Location = New System.Drawing.Point(0, 39)
        Me.SContainer_Main.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SContainer_Main.Name = "SContainer_Main"
        '
        'SContainer_Main.Panel1
        '
        Me.SContainer_Main.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.SContainer_Main.Panel1.Controls.Add(Me.lstScreens)
        '
        'SContainer_Main.Panel2
        '
        Me.SContainer_Main.Panel2.Controls.Add(Me.SContainer_Sub)
        Me.SContainer_Main.Size = New System.Drawing.Size(1099, 442)
        Me.SContainer_Main.SplitterDistance = 111
        Me.SContainer_Main.SplitterWidth = 5
        Me.SContainer_Main.TabIndex = 4
        '
        'lstScreens
        '
        Me.lstScreens.ContextMenuStrip = Me.cmsScreens
        Me.lstScreens.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstScreens.FormattingEnabled = True
        Me.lstScreens.ItemHeight = 17
        Me.lstScreens.Location = New System.Drawing.Point(0, 0)
        Me.lstScreens.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstScreens.Name = "lstScreens"
        Me.lstScreens.Size = New System.Drawing.Size(111, 442)
        Me.lstScreens.TabIndex = 0
        '
        'cmsScreens
        '
        Me.cmsScreens.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetAsHomeScreenToolStripMenuItem, Me.OpenToolStripMenuItem, Me.RenameToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.cmsScreens.Name = "cmsScreens"
        Me.cmsScreens.Size = New System.Drawing.Size(181, 92)
        '
        'SetAsHomeScreenToolStripMenuItem
        '
        Me.SetAsHomeScreenToolStripMenuItem.Name = "SetAsHomeScreenToolStripMenuItem"
        Me.SetAsHomeScreenToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.SetAsHomeScreenToolStripMenuItem.Text = "Set As Home Screen"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'RenameToolStripMenuItem
        '
        Me.RenameToolStripMenuItem.Name = "RenameToolStripMenuItem"
        Me.RenameToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.RenameToolStripMenuItem.Text = "Rename"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'SContainer_Sub
        '
        Me.SContainer_Sub.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SContainer_Sub.Location = New System.Drawing.Point(0, 0)
        Me.SContainer_Sub.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SContainer_Sub.Name = "SContainer_Sub"
        '
        'SContainer_Sub.Panel1
        '
        Me.SContainer_Sub.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.SContainer_Sub.Panel1.Controls.Add(Me.SContainer_Designer)
        '
        'SContainer_Sub.Panel2
        '
        Me.SContainer_Sub.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.SContainer_Sub.Panel2.Controls.Add(Me.SContainer_Tool)
        Me.SContainer_Sub.Size = New System.Drawing.Size(983, 442)
        Me.SContainer_Sub.SplitterDistance = 815
        Me.SContainer_Sub.SplitterWidth = 5
        Me.SContainer_Sub.TabIndex = 0
        '
        'SContainer_Designer
        '
        Me.SContainer_Designer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SContainer_Designer.Location = New System.Drawing.Point(0, 0)
        Me.SContainer_Designer.Name = "SContainer_Designer"
        Me.SContainer_Designer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SContainer_Designer.Panel1
        '
        Me.SContainer_Designer.Panel1.AutoScroll = True
        Me.SContainer_Designer.Panel1.Controls.Add(Me.DCanvas)
        Me.SContainer_Designer.Size = New System.Drawing.Size(815, 442)
        Me.SContainer_Designer.SplitterDistance = 411
        Me.SContainer_Designer.TabIndex = 1
        '
        'DCanvas
        '
        Me.DCanvas.BackColor = System.Drawing.Color.White
        Me.DCanvas.Location = New System.Drawing.Point(3, 3)
        Me.DCanvas.Name = "DCanvas"
        Me.DCanvas.PendingControlType = Nothing
        Me.DCanvas.Size = New System.Drawing.Size(800, 600)
        Me.DCanvas.TabIndex = 0
        Me.DCanvas.ZoomFactor = 1.0!
        '
        'SContainer_Tool
        '
        Me.SContainer_Tool.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SContainer_Tool.Location = New System.Drawing.Point(0, 0)
        Me.SContainer_Tool.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SContainer_Tool.Name = "SContainer_Tool"
        Me.SContainer_Tool.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SContainer_Tool.Panel1
        '
        Me.SContainer_Tool.Panel1.Controls.Add(Me.TControl_Tools)
        '
        'SContainer_Tool.Panel2
        '
        Me.SContainer_Tool.Panel2.Controls.Add(Me.propShape)
        Me.SContainer_Tool.Size = New System.Drawing.Size(163, 442)
        Me.SContainer_Tool.SplitterDistance = 227
        Me.SContainer_Tool.SplitterWidth = 5
        Me.SContainer_Tool.TabIndex = 0
        '
        'TControl_Tools
        '
        Me.TControl_Tools.Controls.Add(Me.TP_Objects)
        Me.TControl_Tools.Controls.Add(Me.TP_Symbols)
        Me.TControl_Tools.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TControl_Tools.Location = New System.Drawing.Point(0, 0)
        Me.TControl_Tools.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TControl_Tools.Name = "TControl_Tools"
        Me.TControl_Tools.SelectedIndex = 0
        Me.TControl_Tools.Size = New System.Drawing.Size(163, 227)
        Me.TControl_Tools.TabIndex = 0
        '
        'TP_Objects
        '
        Me.TP_Objects.Controls.Add(Me.lstToolbox)
        Me.TP_Objects.Location = New System.Drawing.Point(4, 26)
        Me.TP_Objects.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TP_Objects.Name = "TP_Objects"
        Me.TP_Objects.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TP_Objects.Size = New System.Drawing.Size(155, 197)
        Me.TP_Objects.TabIndex = 0
        Me.TP_Objects.Text = "Objects"
        Me.TP_Objects.UseVisualStyleBackColor = True
        '
        'lstToolbox
        '
        Me.lstToolbox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstToolbox.FormattingEnabled = True
        Me.lstToolbox.ItemHeight = 17
        Me.lstToolbox.Location = New System.Drawing.Point(3, 4)
        Me.lstToolbox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstToolbox.Name = "lstToolbox"
        Me.lstToolbox.Size = New System.Drawing.Size(149, 189)
        Me.lstToolbox.TabIndex = 0
        '
        'TP_Symbols
        '
        Me.TP_Symbols.Location = New System.Drawing.Point(4, 22)
        Me.TP_Symbols.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TP_Symbols.Name = "TP_Symbols"
        Me.TP_Symbols.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TP_Symbols.Size = New System.Drawing.Size(155, 201)
        Me.TP_Symbols.TabIndex = 1
        Me.TP_Symbols.Text = "Symbols"
        Me.TP_Symbols.UseVisualStyleBackColor = True
        '
        'propShape
        '
        Me.propShape.Dock = System.Windows.Forms.DockStyle.Fill
        Me.propShape.Location = New System.Drawing.Point(0, 0)
        Me.propShape.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.propShape.Name = "propShape"
        Me.propShape.Size = New System.Drawing.Size(163, 210)
        Me.propShape.TabIndex = 0
        '
        'DesignerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.ClientSize = New System.Drawing.Size(1099, 503)
        Me.Controls.Add(Me.SContainer_Main)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.SStrip)
        Me.Controls.Add(Me.MStrip)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "DesignerForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DesignerForm"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.SStrip.ResumeLayout(False)
        Me.SStrip.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SContainer_Main.Panel1.ResumeLayout(False)
        Me.SContainer_Main.Panel2.ResumeLayout(False)
        CType(Me.SContainer_Main, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SContainer_Main.ResumeLayout(False)
        Me.cmsScreens.ResumeLayout(False)
        Me.SContainer_Sub.Panel1.ResumeLayout(False)
        Me.SContainer_Sub.Panel2.ResumeLayout(False)
        CType(Me.SContainer_Sub, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SContainer_Sub.ResumeLayout(False)
        Me.SContainer_Designer.Panel1.ResumeLayout(False)
        CType(Me.SContainer_Designer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SContainer_Designer.ResumeLayout(False)
        Me.SContainer_Tool.Panel1.ResumeLayout(False)
        Me.SContainer_Tool.Panel2.ResumeLayout(False)
        CType(Me.SContainer_Tool, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SContainer_Tool.ResumeLayout(False)
        Me.TControl_Tools.ResumeLayout(False)
        Me.TP_Objects.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SStrip As StatusStrip
    Friend WithEvents TSStatusLabel As ToolStripStatusLabel
    Friend WithEvents MStrip As MenuStrip
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents SContainer_Main As SplitContainer
    Friend WithEvents lstScreens As ListBox
    Friend WithEvents SContainer_Sub As SplitContainer
    Friend WithEvents DCanvas As DesignerCanvas
    Friend WithEvents SContainer_Tool As SplitContainer
    Friend WithEvents TControl_Tools As TabControl
    Friend WithEvents TP_Objects As TabPage
    Friend WithEvents lstToolbox As ListBox
    Friend WithEvents TP_Symbols As TabPage
    Friend WithEvents propShape As PropertyGrid
    Friend WithEvents tsbSave As ToolStripButton
    Friend WithEvents tsbNew As ToolStripButton
    Friend WithEvents tsbOpen As ToolStripButton
    Friend WithEvents tsbRun As ToolStripButton
    Friend WithEvents cmsScreens As ContextMenuStrip
    Friend WithEvents OpenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RenameToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetAsHomeScreenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SContainer_Designer As SplitContainer
    Friend WithEvents tsbZoomOut As ToolStripButton
    Friend WithEvents tsbZoomIn As ToolStripButton
    Friend WithEvents tscbZoom As ToolStripComboBox
End Class
