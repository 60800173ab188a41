<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucTrendAdaptive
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
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlChart = New System.Windows.Forms.Panel()
        Me.pnlControls = New System.Windows.Forms.Panel()
        Me.gbDisplayOptions = New System.Windows.Forms.GroupBox()
        Me.btnApplyYAxis = New System.Windows.Forms.Button()
        Me.txtYMax = New System.Windows.Forms.TextBox()
        Me.txtYMin = New System.Windows.Forms.TextBox()
        Me.lblYMax = New System.Windows.Forms.Label()
        Me.lblYMin = New System.Windows.Forms.Label()
        Me.chkCrosshair = New System.Windows.Forms.CheckBox()
        Me.chkMinorGrid = New System.Windows.Forms.CheckBox()
        Me.chkMajorGrid = New System.Windows.Forms.CheckBox()
        Me.lblScalingInfo = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.pnlZoomButtons = New System.Windows.Forms.Panel()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.gbTimeRange = New System.Windows.Forms.GroupBox()
        Me.btnZoomPreset4 = New System.Windows.Forms.Button()
        Me.btnZoomPreset3 = New System.Windows.Forms.Button()
        Me.btnZoomPreset2 = New System.Windows.Forms.Button()
        Me.dtTo = New System.Windows.Forms.DateTimePicker()
        Me.btnZoomPreset1 = New System.Windows.Forms.Button()
        Me.btnPlotTrend = New System.Windows.Forms.Button()
        Me.dtFrom = New System.Windows.Forms.DateTimePicker()
        Me.ttTo = New System.Windows.Forms.DateTimePicker()
        Me.ttFrom = New System.Windows.Forms.DateTimePicker()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.gbDevice = New System.Windows.Forms.GroupBox()
        Me.dgvData = New System.Windows.Forms.DataGridView()
        Me.btnSelectTags = New System.Windows.Forms.Button()
        Me.pnlStatus = New System.Windows.Forms.Panel()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.pnlMain.SuspendLayout()
        Me.pnlControls.SuspendLayout()
        Me.gbDisplayOptions.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.gbTimeRange.SuspendLayout()
        Me.gbDevice.SuspendLayout()
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlChart)
        Me.pnlMain.Controls.Add(Me.pnlControls)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(1200, 670)
        Me.pnlMain.TabIndex = 0
        '
        'pnlChart
        '
        Me.pnlChart.BackColor = System.Drawing.Color.White
        Me.pnlChart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlChart.Location = New System.Drawing.Point(230, 0)
        Me.pnlChart.Name = "pnlChart"
        Me.pnlChart.Size = New System.Drawing.Size(970, 670)
        Me.pnlChart.TabIndex = 1
        '
        'pnlControls
        '
        Me.pnlControls.AutoScroll = True
        Me.pnlControls.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlControls.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlControls.Controls.Add(Me.gbDisplayOptions)
        Me.pnlControls.Controls.Add(Me.pnlButtons)
        Me.pnlControls.Controls.Add(Me.gbTimeRange)
        Me.pnlControls.Controls.Add(Me.gbDevice)
        Me.pnlControls.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlControls.Location = New System.Drawing.Point(0, 0)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(230, 670)
        Me.pnlControls.TabIndex = 0
        '
        'gbDisplayOptions
        '
        Me.gbDisplayOptions.Controls.Add(Me.btnApplyYAxis)
        Me.gbDisplayOptions.Controls.Add(Me.txtYMax)
        Me.gbDisplayOptions.Controls.Add(Me.txtYMin)
        Me.gbDisplayOptions.Controls.Add(Me.lblYMax)
        Me.gbDisplayOptions.Controls.Add(Me.lblYMin)
        Me.gbDisplayOptions.Controls.Add(Me.chkCrosshair)
        Me.gbDisplayOptions.Controls.Add(Me.chkMinorGrid)
        Me.gbDisplayOptions.Controls.Add(Me.chkMajorGrid)
        Me.gbDisplayOptions.Controls.Add(Me.lblScalingInfo)
        Me.gbDisplayOptions.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.gbDisplayOptions.Location = New System.Drawing.Point(2, 406)
        Me.gbDisplayOptions.Name = "gbDisplayOptions"
        Me.gbDisplayOptions.Size = New System.Drawing.Size(218, 108)
        Me.gbDisplayOptions.TabIndex = 4
        Me.gbDisplayOptions.TabStop = False
        Me.gbDisplayOptions.Text = "Display Options"
        '
        'btnApplyYAxis
        '
        Me.btnApplyYAxis.BackColor = System.Drawing.Color.Firebrick
        Me.btnApplyYAxis.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnApplyYAxis.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.btnApplyYAxis.ForeColor = System.Drawing.Color.White
        Me.btnApplyYAxis.Location = New System.Drawing.Point(140, 80)
        Me.btnApplyYAxis.Name = "btnApplyYAxis"
        Me.btnApplyYAxis.Size = New System.Drawing.Size(75, 23)
        Me.btnApplyYAxis.TabIndex = 8
        Me.btnApplyYAxis.Text = "Apply"
        Me.btnApplyYAxis.UseVisualStyleBackColor = False
        '
        'txtYMax
        '
        Me.txtYMax.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtYMax.Location = New System.Drawing.Point(135, 21)
        Me.txtYMax.Name = "txtYMax"
        Me.txtYMax.Size = New System.Drawing.Size(80, 25)
        Me.txtYMax.TabIndex = 7
        Me.txtYMax.Text = "100.00"
        Me.txtYMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtYMin
        '
        Me.txtYMin.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtYMin.Location = New System.Drawing.Point(135, 50)
        Me.txtYMin.Name = "txtYMin"
        Me.txtYMin.Size = New System.Drawing.Size(80, 25)
        Me.txtYMin.TabIndex = 6
        Me.txtYMin.Text = "0.00"
        Me.txtYMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblYMax
        '
        Me.lblYMax.AutoSize = True
        Me.lblYMax.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblYMax.Location = New System.Drawing.Point(87, 25)
        Me.lblYMax.Name = "lblYMax"
        Me.lblYMax.Size = New System.Drawing.Size(42, 15)
        Me.lblYMax.TabIndex = 5
        Me.lblYMax.Text = "Y Max:"
        '
        'lblYMin
        '
        Me.lblYMin.AutoSize = True
        Me.lblYMin.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblYMin.Location = New System.Drawing.Point(87, 53)
        Me.lblYMin.Name = "lblYMin"
        Me.lblYMin.Size = New System.Drawing.Size(41, 15)
        Me.lblYMin.TabIndex = 4
        Me.lblYMin.Text = "Y Min:"
        '
        'chkCrosshair
        '
        Me.chkCrosshair.AutoSize = True
        Me.chkCrosshair.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.chkCrosshair.Location = New System.Drawing.Point(6, 62)
        Me.chkCrosshair.Name = "chkCrosshair"
        Me.chkCrosshair.Size = New System.Drawing.Size(75, 19)
        Me.chkCrosshair.TabIndex = 3
        Me.chkCrosshair.Text = "Crosshair"
        Me.chkCrosshair.UseVisualStyleBackColor = True
        '
        'chkMinorGrid
        '
        Me.chkMinorGrid.AutoSize = True
        Me.chkMinorGrid.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.chkMinorGrid.Location = New System.Drawing.Point(6, 42)
        Me.chkMinorGrid.Name = "chkMinorGrid"
        Me.chkMinorGrid.Size = New System.Drawing.Size(83, 19)
        Me.chkMinorGrid.TabIndex = 2
        Me.chkMinorGrid.Text = "Minor Grid"
        Me.chkMinorGrid.UseVisualStyleBackColor = True
        '
        'chkMajorGrid
        '
        Me.chkMajorGrid.AutoSize = True
        Me.chkMajorGrid.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.chkMajorGrid.Location = New System.Drawing.Point(6, 22)
        Me.chkMajorGrid.Name = "chkMajorGrid"
        Me.chkMajorGrid.Size = New System.Drawing.Size(82, 19)
        Me.chkMajorGrid.TabIndex = 1
        Me.chkMajorGrid.Text = "Major Grid"
        Me.chkMajorGrid.UseVisualStyleBackColor = True
        '
        'lblScalingInfo
        '
        Me.lblScalingInfo.Font = New System.Drawing.Font("Consolas", 8.0!)
        Me.lblScalingInfo.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblScalingInfo.Location = New System.Drawing.Point(10, 170)
        Me.lblScalingInfo.Name = "lblScalingInfo"
        Me.lblScalingInfo.Size = New System.Drawing.Size(260, 20)
        Me.lblScalingInfo.TabIndex = 0
        Me.lblScalingInfo.Text = "Y: 0 to 100 | X: 24h"
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.pnlZoomButtons)
        Me.pnlButtons.Controls.Add(Me.btnReset)
        Me.pnlButtons.Controls.Add(Me.btnExport)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 636)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(228, 32)
        Me.pnlButtons.TabIndex = 5
        '
        'pnlZoomButtons
        '
        Me.pnlZoomButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlZoomButtons.Location = New System.Drawing.Point(99, 0)
        Me.pnlZoomButtons.Name = "pnlZoomButtons"
        Me.pnlZoomButtons.Size = New System.Drawing.Size(15, 30)
        Me.pnlZoomButtons.TabIndex = 3
        '
        'btnReset
        '
        Me.btnReset.BackColor = System.Drawing.Color.Orange
        Me.btnReset.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnReset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReset.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnReset.ForeColor = System.Drawing.Color.White
        Me.btnReset.Location = New System.Drawing.Point(0, 0)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(99, 32)
        Me.btnReset.TabIndex = 1
        Me.btnReset.Text = "Reset Zoom"
        Me.btnReset.UseVisualStyleBackColor = False
        '
        'btnExport
        '
        Me.btnExport.BackColor = System.Drawing.Color.DarkCyan
        Me.btnExport.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExport.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnExport.ForeColor = System.Drawing.Color.White
        Me.btnExport.Location = New System.Drawing.Point(114, 0)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(114, 32)
        Me.btnExport.TabIndex = 2
        Me.btnExport.Text = "Export Image"
        Me.btnExport.UseVisualStyleBackColor = False
        '
        'gbTimeRange
        '
        Me.gbTimeRange.Controls.Add(Me.btnZoomPreset4)
        Me.gbTimeRange.Controls.Add(Me.btnZoomPreset3)
        Me.gbTimeRange.Controls.Add(Me.btnZoomPreset2)
        Me.gbTimeRange.Controls.Add(Me.dtTo)
        Me.gbTimeRange.Controls.Add(Me.btnZoomPreset1)
        Me.gbTimeRange.Controls.Add(Me.btnPlotTrend)
        Me.gbTimeRange.Controls.Add(Me.dtFrom)
        Me.gbTimeRange.Controls.Add(Me.ttTo)
        Me.gbTimeRange.Controls.Add(Me.ttFrom)
        Me.gbTimeRange.Controls.Add(Me.lblTo)
        Me.gbTimeRange.Controls.Add(Me.lblFrom)
        Me.gbTimeRange.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.gbTimeRange.Location = New System.Drawing.Point(2, 256)
        Me.gbTimeRange.Name = "gbTimeRange"
        Me.gbTimeRange.Size = New System.Drawing.Size(218, 149)
        Me.gbTimeRange.TabIndex = 2
        Me.gbTimeRange.TabStop = False
        Me.gbTimeRange.Text = "Time Range"
        '
        'btnZoomPreset4
        '
        Me.btnZoomPreset4.BackColor = System.Drawing.Color.Peru
        Me.btnZoomPreset4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZoomPreset4.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.btnZoomPreset4.ForeColor = System.Drawing.Color.White
        Me.btnZoomPreset4.Location = New System.Drawing.Point(150, 19)
        Me.btnZoomPreset4.Name = "btnZoomPreset4"
        Me.btnZoomPreset4.Size = New System.Drawing.Size(59, 25)
        Me.btnZoomPreset4.TabIndex = 7
        Me.btnZoomPreset4.Text = "LH 12"
        Me.btnZoomPreset4.UseVisualStyleBackColor = False
        '
        'btnZoomPreset3
        '
        Me.btnZoomPreset3.BackColor = System.Drawing.Color.Peru
        Me.btnZoomPreset3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZoomPreset3.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.btnZoomPreset3.ForeColor = System.Drawing.Color.White
        Me.btnZoomPreset3.Location = New System.Drawing.Point(103, 19)
        Me.btnZoomPreset3.Name = "btnZoomPreset3"
        Me.btnZoomPreset3.Size = New System.Drawing.Size(41, 25)
        Me.btnZoomPreset3.TabIndex = 6
        Me.btnZoomPreset3.Text = "LH 8"
        Me.btnZoomPreset3.UseVisualStyleBackColor = False
        '
        'btnZoomPreset2
        '
        Me.btnZoomPreset2.BackColor = System.Drawing.Color.Peru
        Me.btnZoomPreset2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZoomPreset2.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.btnZoomPreset2.ForeColor = System.Drawing.Color.White
        Me.btnZoomPreset2.Location = New System.Drawing.Point(56, 19)
        Me.btnZoomPreset2.Name = "btnZoomPreset2"
        Me.btnZoomPreset2.Size = New System.Drawing.Size(41, 25)
        Me.btnZoomPreset2.TabIndex = 1
        Me.btnZoomPreset2.Text = "LH 4"
        Me.btnZoomPreset2.UseVisualStyleBackColor = False
        '
        'dtTo
        '
        Me.dtTo.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtTo.Location = New System.Drawing.Point(123, 78)
        Me.dtTo.Name = "dtTo"
        Me.dtTo.Size = New System.Drawing.Size(80, 25)
        Me.dtTo.TabIndex = 5
        '
        'btnZoomPreset1
        '
        Me.btnZoomPreset1.BackColor = System.Drawing.Color.Peru
        Me.btnZoomPreset1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZoomPreset1.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.btnZoomPreset1.ForeColor = System.Drawing.Color.White
        Me.btnZoomPreset1.Location = New System.Drawing.Point(9, 19)
        Me.btnZoomPreset1.Name = "btnZoomPreset1"
        Me.btnZoomPreset1.Size = New System.Drawing.Size(41, 25)
        Me.btnZoomPreset1.TabIndex = 0
        Me.btnZoomPreset1.Text = "LH 1"
        Me.btnZoomPreset1.UseVisualStyleBackColor = False
        '
        'btnPlotTrend
        '
        Me.btnPlotTrend.BackColor = System.Drawing.Color.Green
        Me.btnPlotTrend.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPlotTrend.ForeColor = System.Drawing.Color.White
        Me.btnPlotTrend.Location = New System.Drawing.Point(24, 109)
        Me.btnPlotTrend.Name = "btnPlotTrend"
        Me.btnPlotTrend.Size = New System.Drawing.Size(170, 35)
        Me.btnPlotTrend.TabIndex = 0
        Me.btnPlotTrend.Text = "Plot Trend"
        Me.btnPlotTrend.UseVisualStyleBackColor = False
        '
        'dtFrom
        '
        Me.dtFrom.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtFrom.Location = New System.Drawing.Point(123, 48)
        Me.dtFrom.Name = "dtFrom"
        Me.dtFrom.Size = New System.Drawing.Size(80, 25)
        Me.dtFrom.TabIndex = 4
        '
        'ttTo
        '
        Me.ttTo.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ttTo.Location = New System.Drawing.Point(57, 78)
        Me.ttTo.Name = "ttTo"
        Me.ttTo.ShowUpDown = True
        Me.ttTo.Size = New System.Drawing.Size(60, 25)
        Me.ttTo.TabIndex = 3
        '
        'ttFrom
        '
        Me.ttFrom.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ttFrom.Location = New System.Drawing.Point(57, 48)
        Me.ttFrom.Name = "ttFrom"
        Me.ttFrom.ShowUpDown = True
        Me.ttFrom.Size = New System.Drawing.Size(60, 25)
        Me.ttFrom.TabIndex = 2
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblTo.Location = New System.Drawing.Point(13, 84)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(23, 15)
        Me.lblTo.TabIndex = 1
        Me.lblTo.Text = "To:"
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblFrom.Location = New System.Drawing.Point(13, 53)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(38, 15)
        Me.lblFrom.TabIndex = 0
        Me.lblFrom.Text = "From:"
        '
        'gbDevice
        '
        Me.gbDevice.Controls.Add(Me.dgvData)
        Me.gbDevice.Controls.Add(Me.btnSelectTags)
        Me.gbDevice.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbDevice.Location = New System.Drawing.Point(3, 5)
        Me.gbDevice.Name = "gbDevice"
        Me.gbDevice.Size = New System.Drawing.Size(220, 250)
        Me.gbDevice.TabIndex = 1
        Me.gbDevice.TabStop = False
        Me.gbDevice.Text = "Select Tags:"
        '
        'dgvData
        '
        Me.dgvData.AllowUserToAddRows = False
        Me.dgvData.AllowUserToDeleteRows = False
        Me.dgvData.AllowUserToResizeRows = False
        Me.dgvData.BackgroundColor = System.Drawing.Color.White
        Me.dgvData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvData.Location = New System.Drawing.Point(7, 60)
        Me.dgvData.MultiSelect = False
        Me.dgvData.Name = "dgvData"
        Me.dgvData.RowHeadersVisible = False
        Me.dgvData.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightBlue
        Me.dgvData.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvData.Size = New System.Drawing.Size(205, 185)
        Me.dgvData.TabIndex = 5
        '
        'btnSelectTags
        '
        Me.btnSelectTags.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnSelectTags.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelectTags.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectTags.ForeColor = System.Drawing.Color.White
        Me.btnSelectTags.Location = New System.Drawing.Point(24, 19)
        Me.btnSelectTags.Name = "btnSelectTags"
        Me.btnSelectTags.Size = New System.Drawing.Size(170, 35)
        Me.btnSelectTags.TabIndex = 3
        Me.btnSelectTags.Text = "Load Tags"
        Me.btnSelectTags.UseVisualStyleBackColor = False
        '
        'pnlStatus
        '
        Me.pnlStatus.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pnlStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlStatus.Controls.Add(Me.lblInfo)
        Me.pnlStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlStatus.Location = New System.Drawing.Point(0, 670)
        Me.pnlStatus.Name = "pnlStatus"
        Me.pnlStatus.Size = New System.Drawing.Size(1200, 30)
        Me.pnlStatus.TabIndex = 1
        '
        'lblInfo
        '
        Me.lblInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblInfo.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblInfo.Location = New System.Drawing.Point(0, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Padding = New System.Windows.Forms.Padding(5)
        Me.lblInfo.Size = New System.Drawing.Size(1198, 28)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "Ready - Select device and load tags to start adaptive trending"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ucTrendAdaptive
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlStatus)
        Me.Name = "ucTrendAdaptive"
        Me.Size = New System.Drawing.Size(1200, 700)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlControls.ResumeLayout(False)
        Me.gbDisplayOptions.ResumeLayout(False)
        Me.gbDisplayOptions.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.gbTimeRange.ResumeLayout(False)
        Me.gbTimeRange.PerformLayout()
        Me.gbDevice.ResumeLayout(False)
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStatus.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As Panel
    Friend WithEvents pnlChart As Panel
    Friend WithEvents pnlControls As Panel
    Friend WithEvents gbDevice As GroupBox
    Friend WithEvents gbTimeRange As GroupBox
    Friend WithEvents dtFrom As DateTimePicker
    Friend WithEvents ttFrom As DateTimePicker
    Friend WithEvents lblFrom As Label
    Friend WithEvents lblTo As Label
    Friend WithEvents dtTo As DateTimePicker
    Friend WithEvents ttTo As DateTimePicker
    Friend WithEvents gbDisplayOptions As GroupBox
    Friend WithEvents chkMajorGrid As CheckBox
    Friend WithEvents chkMinorGrid As CheckBox
    Friend WithEvents chkCrosshair As CheckBox
    Friend WithEvents lblScalingInfo As Label
    Friend WithEvents pnlButtons As Panel
    Friend WithEvents btnPlotTrend As Button
    Friend WithEvents btnReset As Button
    Friend WithEvents btnExport As Button
    Friend WithEvents btnZoomPreset1 As Button
    Friend WithEvents btnZoomPreset2 As Button
    Friend WithEvents pnlZoomButtons As Panel
    Friend WithEvents pnlStatus As Panel
    Friend WithEvents lblInfo As Label
    Friend WithEvents lblYMin As Label
    Friend WithEvents lblYMax As Label
    Friend WithEvents txtYMin As TextBox
    Friend WithEvents txtYMax As TextBox
    Friend WithEvents btnApplyYAxis As Button
    Friend WithEvents btnSelectTags As Button
    Friend WithEvents dgvData As DataGridView
    Friend WithEvents btnZoomPreset4 As Button
    Friend WithEvents btnZoomPreset3 As Button
End Class
