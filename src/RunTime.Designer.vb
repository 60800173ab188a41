<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RunTime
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RunTime))
        Me.MainTabControl = New System.Windows.Forms.TabControl()
        Me.TPGraphics = New System.Windows.Forms.TabPage()
        Me.rc = New Scada.RuntimeCanvas()
        Me.TPReport = New System.Windows.Forms.TabPage()
        Me.ReportDataTable = New Scada.ucDataTableView()
        Me.TPTrend = New System.Windows.Forms.TabPage()
        Me.UcTrendAdaptive1 = New Scada.ucTrendAdaptive()
        Me.TPTagDisplay = New System.Windows.Forms.TabPage()
        Me.TagDisplay = New Scada.ucTagDisplay()
        Me.LeftSider = New Scada.leftSideBar()
        Me.TopBannerHeader = New Scada.topBanner()
        Me.MainTabControl.SuspendLayout()
        Me.TPGraphics.SuspendLayout()
        Me.TPReport.SuspendLayout()
        Me.TPTrend.SuspendLayout()
        Me.TPTagDisplay.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.TPGraphics)
        Me.MainTabControl.Controls.Add(Me.TPReport)
        Me.MainTabControl.Controls.Add(Me.TPTrend)
        Me.MainTabControl.Controls.Add(Me.TPTagDisplay)
        Me.MainTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTabControl.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainTabControl.ItemSize = New System.Drawing.Size(150, 22)
        Me.MainTabControl.Location = New System.Drawing.Point(50, 80)
        Me.MainTabControl.Name = "MainTabControl"
        Me.MainTabControl.SelectedIndex = 0
        Me.MainTabControl.Size = New System.Drawing.Size(1189, 508)
        Me.MainTabControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.MainTabControl.TabIndex = 5
        '
        'TPGraphics
        '
        Me.TPGraphics.BackColor = System.Drawing.Color.Transparent
        Me.TPGraphics.Controls.Add(Me.rc)
        Me.TPGraphics.Location = New System.Drawing.Point(4, 26)
        Me.TPGraphics.Name = "TPGraphics"
        Me.TPGraphics.Padding = New System.Windows.Forms.Padding(3)
        Me.TPGraphics.Size = New System.Drawing.Size(1181, 478)
        Me.TPGraphics.TabIndex = 0
        Me.TPGraphics.Text = "Graphics"
        '
        'rc
        '
        Me.rc.BackColor = System.Drawing.Color.WhiteSmoke
        Me.rc.CurrentScreen = Nothing
        Me.rc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rc.Location = New System.Drawing.Point(3, 3)
        Me.rc.Name = "rc"
        Me.rc.Size = New System.Drawing.Size(1175, 472)
        Me.rc.TabIndex = 0
        '
        'TPReport
        '
        Me.TPReport.Controls.Add(Me.ReportDataTable)
        Me.TPReport.Location = New System.Drawing.Point(4, 26)
        Me.TPReport.Name = "TPReport"
        Me.TPReport.Padding = New System.Windows.Forms.Padding(3)
        Me.TPReport.Size = New System.Drawing.Size(1181, 478)
        Me.TPReport.TabIndex = 1
        Me.TPReport.Text = "Report"
        Me.TPReport.UseVisualStyleBackColor = True
        '
        'ReportDataTable
        '
        Me.ReportDataTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReportDataTable.Location = New System.Drawing.Point(3, 3)
        Me.ReportDataTable.Margin = New System.Windows.Forms.Padding(4)
        Me.ReportDataTable.Name = "ReportDataTable"
        Me.ReportDataTable.Size = New System.Drawing.Size(1175, 472)
        Me.ReportDataTable.TabIndex = 0
        '
        'TPTrend
        '
        Me.TPTrend.Controls.Add(Me.UcTrendAdaptive1)
        Me.TPTrend.Location = New System.Drawing.Point(4, 26)
        Me.TPTrend.Name = "TPTrend"
        Me.TPTrend.Padding = New System.Windows.Forms.Padding(3)
        Me.TPTrend.Size = New System.Drawing.Size(1181, 478)
        Me.TPTrend.TabIndex = 2
        Me.TPTrend.Text = "Trend"
        Me.TPTrend.UseVisualStyleBackColor = True
        '
        'UcTrendAdaptive1
        '
        Me.UcTrendAdaptive1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcTrendAdaptive1.Location = New System.Drawing.Point(3, 3)
        Me.UcTrendAdaptive1.Margin = New System.Windows.Forms.Padding(4)
        Me.UcTrendAdaptive1.Name = "UcTrendAdaptive1"
        Me.UcTrendAdaptive1.Size = New System.Drawing.Size(1175, 472)
        Me.UcTrendAdaptive1.TabIndex = 0
        '
        'TPTagDisplay
        '
        Me.TPTagDisplay.Controls.Add(Me.TagDisplay)
        Me.TPTagDisplay.Location = New System.Drawing.Point(4, 26)
        Me.TPTagDisplay.Name = "TPTagDisplay"
        Me.TPTagDisplay.Padding = New System.Windows.Forms.Padding(3)
        Me.TPTagDisplay.Size = New System.Drawing.Size(1181, 478)
        Me.TPTagDisplay.TabIndex = 6
        Me.TPTagDisplay.Text = "TagList"
        Me.TPTagDisplay.UseVisualStyleBackColor = True
        '
        'TagDisplay
        '
        Me.TagDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TagDisplay.Location = New System.Drawing.Point(3, 3)
        Me.TagDisplay.Margin = New System.Windows.Forms.Padding(4)
        Me.TagDisplay.Name = "TagDisplay"
        Me.TagDisplay.Size = New System.Drawing.Size(1175, 472)
        Me.TagDisplay.TabIndex = 0
        '
        'LeftSider
        '
        Me.LeftSider.Dock = System.Windows.Forms.DockStyle.Left
        Me.LeftSider.Location = New System.Drawing.Point(0, 80)
        Me.LeftSider.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LeftSider.Name = "LeftSider"
        Me.LeftSider.Size = New System.Drawing.Size(50, 508)
        Me.LeftSider.TabIndex = 4
        '
        'TopBannerHeader
        '
        Me.TopBannerHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopBannerHeader.Location = New System.Drawing.Point(0, 0)
        Me.TopBannerHeader.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TopBannerHeader.Name = "TopBannerHeader"
        Me.TopBannerHeader.Size = New System.Drawing.Size(1239, 80)
        Me.TopBannerHeader.TabIndex = 3
        '
        'RunTime
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1239, 588)
        Me.Controls.Add(Me.MainTabControl)
        Me.Controls.Add(Me.LeftSider)
        Me.Controls.Add(Me.TopBannerHeader)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "RunTime"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GetScada Runtime"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MainTabControl.ResumeLayout(False)
        Me.TPGraphics.ResumeLayout(False)
        Me.TPReport.ResumeLayout(False)
        Me.TPTrend.ResumeLayout(False)
        Me.TPTagDisplay.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TopBannerHeader As topBanner
    Friend WithEvents LeftSider As leftSideBar
    Friend WithEvents MainTabControl As TabControl
    Friend WithEvents TPGraphics As TabPage
    Friend WithEvents TPReport As TabPage
    Friend WithEvents TPTrend As TabPage
    Friend WithEvents rc As RuntimeCanvas
    Friend WithEvents TPTagDisplay As TabPage
    Friend WithEvents TagDisplay As ucTagDisplay
    Friend WithEvents UcTrendAdaptive1 As ucTrendAdaptive
    Friend WithEvents ReportDataTable As ucDataTableView
End Class
