<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TagManForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TagManForm))
        Me.MStrip = New System.Windows.Forms.MenuStrip()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbNew = New System.Windows.Forms.ToolStripButton()
        Me.tsbOpen = New System.Windows.Forms.ToolStripButton()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.tsbRun = New System.Windows.Forms.ToolStripButton()
        Me.SStrip = New System.Windows.Forms.StatusStrip()
        Me.TSStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TabControlMain = New System.Windows.Forms.TabControl()
        Me.TPStation = New System.Windows.Forms.TabPage()
        Me.StationList = New Scada.ucStationList()
        Me.TPGateway = New System.Windows.Forms.TabPage()
        Me.GatewayList = New Scada.ucGatewayList()
        Me.TPStationType = New System.Windows.Forms.TabPage()
        Me.DeviceType = New Scada.ucDeviceType()
        Me.TPStationPara = New System.Windows.Forms.TabPage()
        Me.StationPara = New Scada.ucStationPara()
        Me.TPSysParaType = New System.Windows.Forms.TabPage()
        Me.SysParaType = New Scada.ucParaType()
        Me.TPExcelReport = New System.Windows.Forms.TabPage()
        Me.ExcelReport = New Scada.ucExcelReport()
        Me.ToolStrip1.SuspendLayout()
        Me.SStrip.SuspendLayout()
        Me.TabControlMain.SuspendLayout()
        Me.TPStation.SuspendLayout()
        Me.TPGateway.SuspendLayout()
        Me.TPStationType.SuspendLayout()
        Me.TPStationPara.SuspendLayout()
        Me.TPSysParaType.SuspendLayout()
        Me.TPExcelReport.SuspendLayout()
        Me.SuspendLayout()
        '
        'MStrip
        '
        Me.MStrip.Location = New System.Drawing.Point(0, 0)
        Me.MStrip.Name = "MStrip"
        Me.MStrip.Padding = New System.Windows.Forms.Padding(7, 3, 0, 3)
        Me.MStrip.Size = New System.Drawing.Size(933, 31)
        Me.MStrip.TabIndex = 3
        Me.MStrip.Text = "MenuStrip1"
        Me.MStrip.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbNew, Me.tsbOpen, Me.tsbSave, Me.tsbRun})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(933, 51)
        Me.ToolStrip1.TabIndex = 4
        Me.ToolStrip1.Text = "TStrip"
        Me.ToolStrip1.Visible = False
        '
        'tsbNew
        '
        Me.tsbNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNew.Image = My.Resources.Resources.add_file
        Me.tsbNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNew.Name = "tsbNew"
        Me.tsbNew.Size = New System.Drawing.Size(23, 48)
        Me.tsbNew.Text = "ToolStripButton1"
        '
        'tsbOpen
        '
        Me.tsbOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpen.Image = My.Resources.Resources.open_folder
        Me.tsbOpen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpen.Name = "tsbOpen"
        Me.tsbOpen.Size = New System.Drawing.Size(36, 48)
        Me.tsbOpen.Text = "ToolStripButton2"
        '
        'tsbSave
        '
        Me.tsbSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSave.Image = CType(resources.GetObject("tsbSave.Image"), System.Drawing.Image)
        Me.tsbSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSave.Name = "tsbSave"
        Me.tsbSave.Size = New System.Drawing.Size(36, 48)
        Me.tsbSave.Text = "ToolStripButton1"
        Me.tsbSave.ToolTipText = "Save Graphics (Ctrl+S)"
        '
        'tsbRun
        '
        Me.tsbRun.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRun.Image = My.Resources.Resources.runtime
        Me.tsbRun.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRun.Name = "tsbRun"
        Me.tsbRun.Size = New System.Drawing.Size(23, 48)
        Me.tsbRun.Text = "ToolStripButton3"
        '
        'SStrip
        '
        Me.SStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSStatusLabel})
        Me.SStrip.Location = New System.Drawing.Point(0, 429)
        Me.SStrip.Name = "SStrip"
        Me.SStrip.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.SStrip.Size = New System.Drawing.Size(1109, 22)
        Me.SStrip.TabIndex = 5
        Me.SStrip.Text = "StatusStrip1"
        '
        'TSStatusLabel
        '
        Me.TSStatusLabel.Name = "TSStatusLabel"
        Me.TSStatusLabel.Size = New System.Drawing.Size(80, 17)
        Me.TSStatusLabel.Text = "TSStatusLabel"
        '
        'TabControlMain
        '
        Me.TabControlMain.Controls.Add(Me.TPStation)
        Me.TabControlMain.Controls.Add(Me.TPGateway)
        Me.TabControlMain.Controls.Add(Me.TPStationType)
        Me.TabControlMain.Controls.Add(Me.TPStationPara)
        Me.TabControlMain.Controls.Add(Me.TPSysParaType)
        Me.TabControlMain.Controls.Add(Me.TPExcelReport)
        Me.TabControlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlMain.Location = New System.Drawing.Point(0, 0)
        Me.TabControlMain.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabControlMain.Name = "TabControlMain"
        Me.TabControlMain.SelectedIndex = 0
        Me.TabControlMain.Size = New System.Drawing.Size(1109, 429)
        Me.TabControlMain.TabIndex = 6
        '
        'TPStation
        '
        Me.TPStation.Controls.Add(Me.StationList)
        Me.TPStation.Location = New System.Drawing.Point(4, 26)
        Me.TPStation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TPStation.Name = "TPStation"
        Me.TPStation.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TPStation.Size = New System.Drawing.Size(1101, 399)
        Me.TPStation.TabIndex = 0
        Me.TPStation.Text = "Station List"
        Me.TPStation.UseVisualStyleBackColor = True
        '
        'StationList
        '
        Me.StationList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StationList.Location = New System.Drawing.Point(3, 4)
        Me.StationList.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.StationList.Name = "StationList"
        Me.StationList.Size = New System.Drawing.Size(1095, 391)
        Me.StationList.TabIndex = 0
        '
        'TPGateway
        '
        Me.TPGateway.Controls.Add(Me.GatewayList)
        Me.TPGateway.Location = New System.Drawing.Point(4, 26)
        Me.TPGateway.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TPGateway.Name = "TPGateway"
        Me.TPGateway.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TPGateway.Size = New System.Drawing.Size(1101, 399)
        Me.TPGateway.TabIndex = 1
        Me.TPGateway.Text = "GatWayList"
        Me.TPGateway.UseVisualStyleBackColor = True
        '
        'GatewayList
        '
        Me.GatewayList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GatewayList.Location = New System.Drawing.Point(3, 4)
        Me.GatewayList.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GatewayList.Name = "GatewayList"
        Me.GatewayList.Size = New System.Drawing.Size(1095, 391)
        Me.GatewayList.TabIndex = 0
        '
        'TPStationType
        '
        Me.TPStationType.Controls.Add(Me.DeviceType)
        Me.TPStationType.Location = New System.Drawing.Point(4, 26)
        Me.TPStationType.Name = "TPStationType"
        Me.TPStationType.Padding = New System.Windows.Forms.Padding(3)
        Me.TPStationType.Size = New System.Drawing.Size(1101, 399)
        Me.TPStationType.TabIndex = 2
        Me.TPStationType.Text = "Station Type"
        Me.TPStationType.UseVisualStyleBackColor = True
        '
        'DeviceType
        '
        Me.DeviceType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DeviceType.Location = New System.Drawing.Point(3, 3)
        Me.DeviceType.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DeviceType.Name = "DeviceType"
        Me.DeviceType.Size = New System.Drawing.Size(1095, 393)
        Me.DeviceType.TabIndex = 0
        '
        'TPStationPara
        '
        Me.TPStationPara.Controls.Add(Me.StationPara)
        Me.TPStationPara.Location = New System.Drawing.Point(4, 26)
        Me.TPStationPara.Name = "TPStationPara"
        Me.TPStationPara.Padding = New System.Windows.Forms.Padding(3)
        Me.TPStationPara.Size = New System.Drawing.Size(1101, 399)
        Me.TPStationPara.TabIndex = 3
        Me.TPStationPara.Text = "Station Parameter"
        Me.TPStationPara.UseVisualStyleBackColor = True
        '
        'StationPara
        '
        Me.StationPara.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StationPara.Location = New System.Drawing.Point(3, 3)
        Me.StationPara.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.StationPara.Name = "StationPara"
        Me.StationPara.Size = New System.Drawing.Size(1095, 393)
        Me.StationPara.TabIndex = 0
        '
        'TPSysParaType
        '
        Me.TPSysParaType.Controls.Add(Me.SysParaType)
        Me.TPSysParaType.Location = New System.Drawing.Point(4, 26)
        Me.TPSysParaType.Name = "TPSysParaType"
        Me.TPSysParaType.Padding = New System.Windows.Forms.Padding(3)
        Me.TPSysParaType.Size = New System.Drawing.Size(1101, 399)
        Me.TPSysParaType.TabIndex = 4
        Me.TPSysParaType.Text = "System Parameter Type"
        Me.TPSysParaType.UseVisualStyleBackColor = True
        '
        'SysParaType
        '
        Me.SysParaType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SysParaType.Location = New System.Drawing.Point(3, 3)
        Me.SysParaType.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SysParaType.Name = "SysParaType"
        Me.SysParaType.Size = New System.Drawing.Size(1095, 393)
        Me.SysParaType.TabIndex = 0
        '
        'TPExcelReport
        '
        Me.TPExcelReport.Controls.Add(Me.ExcelReport)
        Me.TPExcelReport.Location = New System.Drawing.Point(4, 26)
        Me.TPExcelReport.Name = "TPExcelReport"
        Me.TPExcelReport.Padding = New System.Windows.Forms.Padding(3)
        Me.TPExcelReport.Size = New System.Drawing.Size(1101, 399)
        Me.TPExcelReport.TabIndex = 5
        Me.TPExcelReport.Text = "Email Excel Report"
        Me.TPExcelReport.UseVisualStyleBackColor = True
        '
        'ExcelReport
        '
        Me.ExcelReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExcelReport.Location = New System.Drawing.Point(3, 3)
        Me.ExcelReport.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ExcelReport.Name = "ExcelReport"
        Me.ExcelReport.Size = New System.Drawing.Size(1095, 393)
        Me.ExcelReport.TabIndex = 0
        '
        'TagManForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1109, 451)
        Me.Controls.Add(Me.TabControlMain)
        Me.Controls.Add(Me.SStrip)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MStrip)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "TagManForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TagManForm"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SStrip.ResumeLayout(False)
        Me.SStrip.PerformLayout()
        Me.TabControlMain.ResumeLayout(False)
        Me.TPStation.ResumeLayout(False)
        Me.TPGateway.ResumeLayout(False)
        Me.TPStationType.ResumeLayout(False)
        Me.TPStationPara.ResumeLayout(False)
        Me.TPSysParaType.ResumeLayout(False)
        Me.TPExcelReport.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MStrip As MenuStrip
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents tsbNew As ToolStripButton
    Friend WithEvents tsbOpen As ToolStripButton
    Friend WithEvents tsbSave As ToolStripButton
    Friend WithEvents tsbRun As ToolStripButton
    Friend WithEvents SStrip As StatusStrip
    Friend WithEvents TSStatusLabel As ToolStripStatusLabel
    Friend WithEvents TabControlMain As TabControl
    Friend WithEvents TPStation As TabPage
    Friend WithEvents TPGateway As TabPage
    Friend WithEvents TPStationType As TabPage
    Friend WithEvents TPStationPara As TabPage
    Friend WithEvents StationList As ucStationList
    Friend WithEvents GatewayList As ucGatewayList
    Friend WithEvents DeviceType As ucDeviceType
    Friend WithEvents StationPara As ucStationPara
    Friend WithEvents TPSysParaType As TabPage
    Friend WithEvents SysParaType As ucParaType
    Friend WithEvents TPExcelReport As TabPage
    Friend WithEvents ExcelReport As ucExcelReport
End Class
