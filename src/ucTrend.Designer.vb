<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucTrend
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlChart = New System.Windows.Forms.Panel()
        Me.pnlControls = New System.Windows.Forms.Panel()
        Me.gbTagSelection = New System.Windows.Forms.GroupBox()
        Me.clbTags = New System.Windows.Forms.CheckedListBox()
        Me.lblTagCount = New System.Windows.Forms.Label()
        Me.btnLoadTags = New System.Windows.Forms.Button()
        Me.gbTimeRange = New System.Windows.Forms.GroupBox()
        Me.dtTo = New System.Windows.Forms.DateTimePicker()
        Me.dtFrom = New System.Windows.Forms.DateTimePicker()
        Me.ttTo = New System.Windows.Forms.DateTimePicker()
        Me.ttFrom = New System.Windows.Forms.DateTimePicker()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.gbDevice = New System.Windows.Forms.GroupBox()
        Me.CbStation = New Scada.cbStation()
        Me.lblStation = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnPlotTrend = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.pnlStatus = New System.Windows.Forms.Panel()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.pnlMain.SuspendLayout()
        Me.pnlControls.SuspendLayout()
        Me.gbTagSelection.SuspendLayout()
        Me.gbTimeRange.SuspendLayout()
        Me.gbDevice.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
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
        Me.pnlMain.Size = New System.Drawing.Size(1200, 700)
        Me.pnlMain.TabIndex = 0
        '
        'pnlChart
        '
        Me.pnlChart.BackColor = System.Drawing.Color.White
        Me.pnlChart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlChart.Location = New System.Drawing.Point(280, 0)
        Me.pnlChart.Name = "pnlChart"
        Me.pnlChart.Size = New System.Drawing.Size(920, 670)
        Me.pnlChart.TabIndex = 1
        '
        'pnlControls
        '
        Me.pnlControls.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlControls.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlControls.Controls.Add(Me.gbTagSelection)
        Me.pnlControls.Controls.Add(Me.pnlButtons)
        Me.pnlControls.Controls.Add(Me.gbTimeRange)
        Me.pnlControls.Controls.Add(Me.gbDevice)
        Me.pnlControls.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlControls.Location = New System.Drawing.Point(0, 0)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(280, 670)
        Me.pnlControls.TabIndex = 0
        '
        'gbTagSelection
        '
        Me.gbTagSelection.Controls.Add(Me.clbTags)
        Me.gbTagSelection.Controls.Add(Me.lblTagCount)
        Me.gbTagSelection.Controls.Add(Me.btnLoadTags)
        Me.gbTagSelection.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.gbTagSelection.Location = New System.Drawing.Point(10, 300)
        Me.gbTagSelection.Name = "gbTagSelection"
        Me.gbTagSelection.Size = New System.Drawing.Size(260, 250)
        Me.gbTagSelection.TabIndex = 3
        Me.gbTagSelection.TabStop = False
        Me.gbTagSelection.Text = "Tag Selection"
        '
        'clbTags
        '
        Me.clbTags.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.clbTags.FormattingEnabled = True
        Me.clbTags.Location = New System.Drawing.Point(10, 60)
        Me.clbTags.Name = "clbTags"
        Me.clbTags.Size = New System.Drawing.Size(240, 140)
        Me.clbTags.TabIndex = 2
        '
        'lblTagCount
        '
        Me.lblTagCount.AutoSize = True
        Me.lblTagCount.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblTagCount.Location = New System.Drawing.Point(10, 210)
        Me.lblTagCount.Name = "lblTagCount"
        Me.lblTagCount.Size = New System.Drawing.Size(100, 15)
        Me.lblTagCount.TabIndex = 1
        Me.lblTagCount.Text = "Available Tags: 0"
        '
        'btnLoadTags
        '
        Me.btnLoadTags.Location = New System.Drawing.Point(10, 25)
        Me.btnLoadTags.Name = "btnLoadTags"
        Me.btnLoadTags.Size = New System.Drawing.Size(240, 30)
        Me.btnLoadTags.TabIndex = 0
        Me.btnLoadTags.Text = "Load Tags"
        Me.btnLoadTags.UseVisualStyleBackColor = True
        '
        'gbTimeRange
        '
        Me.gbTimeRange.Controls.Add(Me.dtTo)
        Me.gbTimeRange.Controls.Add(Me.dtFrom)
        Me.gbTimeRange.Controls.Add(Me.ttTo)
        Me.gbTimeRange.Controls.Add(Me.ttFrom)
        Me.gbTimeRange.Controls.Add(Me.lblTo)
        Me.gbTimeRange.Controls.Add(Me.lblFrom)
        Me.gbTimeRange.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.gbTimeRange.Location = New System.Drawing.Point(10, 120)
        Me.gbTimeRange.Name = "gbTimeRange"
        Me.gbTimeRange.Size = New System.Drawing.Size(260, 170)
        Me.gbTimeRange.TabIndex = 2
        Me.gbTimeRange.TabStop = False
        Me.gbTimeRange.Text = "Time Range"
        '
        'dtTo
        '
        Me.dtTo.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.dtTo.Location = New System.Drawing.Point(10, 115)
        Me.dtTo.Name = "dtTo"
        Me.dtTo.Size = New System.Drawing.Size(150, 23)
        Me.dtTo.TabIndex = 5
        '
        'dtFrom
        '
        Me.dtFrom.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.dtFrom.Location = New System.Drawing.Point(10, 50)
        Me.dtFrom.Name = "dtFrom"
        Me.dtFrom.Size = New System.Drawing.Size(150, 23)
        Me.dtFrom.TabIndex = 4
        '
        'ttTo
        '
        Me.ttTo.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ttTo.Location = New System.Drawing.Point(10, 140)
        Me.ttTo.Name = "ttTo"
        Me.ttTo.ShowUpDown = True
        Me.ttTo.Size = New System.Drawing.Size(100, 23)
        Me.ttTo.TabIndex = 3
        '
        'ttFrom
        '
        Me.ttFrom.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ttFrom.Location = New System.Drawing.Point(10, 75)
        Me.ttFrom.Name = "ttFrom"
        Me.ttFrom.ShowUpDown = True
        Me.ttFrom.Size = New System.Drawing.Size(100, 23)
        Me.ttFrom.TabIndex = 2
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblTo.Location = New System.Drawing.Point(10, 100)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(22, 15)
        Me.lblTo.TabIndex = 1
        Me.lblTo.Text = "To:"
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblFrom.Location = New System.Drawing.Point(10, 30)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(38, 15)
        Me.lblFrom.TabIndex = 0
        Me.lblFrom.Text = "From:"
        '
        'gbDevice
        '
        Me.gbDevice.Controls.Add(Me.CbStation)
        Me.gbDevice.Controls.Add(Me.lblStation)
        Me.gbDevice.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.gbDevice.Location = New System.Drawing.Point(10, 10)
        Me.gbDevice.Name = "gbDevice"
        Me.gbDevice.Size = New System.Drawing.Size(260, 100)
        Me.gbDevice.TabIndex = 1
        Me.gbDevice.TabStop = False
        Me.gbDevice.Text = "Device / Station"
        '
        'CbStation
        '
        Me.CbStation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbStation.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.CbStation.FormattingEnabled = True
        Me.CbStation.Location = New System.Drawing.Point(10, 55)
        Me.CbStation.Name = "CbStation"
        Me.CbStation.Size = New System.Drawing.Size(240, 23)
        Me.CbStation.TabIndex = 1
        '
        'lblStation
        '
        Me.lblStation.AutoSize = True
        Me.lblStation.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblStation.Location = New System.Drawing.Point(10, 30)
        Me.lblStation.Name = "lblStation"
        Me.lblStation.Size = New System.Drawing.Size(86, 15)
        Me.lblStation.TabIndex = 0
        Me.lblStation.Text = "Select Station:"
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnPlotTrend)
        Me.pnlButtons.Controls.Add(Me.btnReset)
        Me.pnlButtons.Controls.Add(Me.btnExport)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 560)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(278, 108)
        Me.pnlButtons.TabIndex = 4
        '
        'btnPlotTrend
        '
        Me.btnPlotTrend.Location = New System.Drawing.Point(10, 10)
        Me.btnPlotTrend.Name = "btnPlotTrend"
        Me.btnPlotTrend.Size = New System.Drawing.Size(260, 35)
        Me.btnPlotTrend.TabIndex = 0
        Me.btnPlotTrend.Text = "Plot Trend"
        Me.btnPlotTrend.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(10, 50)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(125, 30)
        Me.btnReset.TabIndex = 1
        Me.btnReset.Text = "Reset Zoom"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(145, 50)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(125, 30)
        Me.btnExport.TabIndex = 2
        Me.btnExport.Text = "Export Image"
        Me.btnExport.UseVisualStyleBackColor = True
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
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblInfo.Location = New System.Drawing.Point(5, 7)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(223, 15)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "Ready - Select device and load tags to start"
        '
        'ucTrend
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlStatus)
        Me.Name = "ucTrend"
        Me.Size = New System.Drawing.Size(1200, 700)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlControls.ResumeLayout(False)
        Me.gbTagSelection.ResumeLayout(False)
        Me.gbTagSelection.PerformLayout()
        Me.gbTimeRange.ResumeLayout(False)
        Me.gbTimeRange.PerformLayout()
        Me.gbDevice.ResumeLayout(False)
        Me.gbDevice.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlStatus.ResumeLayout(False)
        Me.pnlStatus.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlMain As Panel
    Friend WithEvents pnlChart As Panel
    Friend WithEvents pnlControls As Panel
    Friend WithEvents gbDevice As GroupBox
    Friend WithEvents CbStation As cbStation
    Friend WithEvents lblStation As Label
    Friend WithEvents gbTimeRange As GroupBox
    Friend WithEvents dtFrom As DateTimePicker
    Friend WithEvents ttFrom As DateTimePicker
    Friend WithEvents lblFrom As Label
    Friend WithEvents lblTo As Label
    Friend WithEvents dtTo As DateTimePicker
    Friend WithEvents ttTo As DateTimePicker
    Friend WithEvents gbTagSelection As GroupBox
    Friend WithEvents btnLoadTags As Button
    Friend WithEvents clbTags As CheckedListBox
    Friend WithEvents lblTagCount As Label
    Friend WithEvents pnlButtons As Panel
    Friend WithEvents btnPlotTrend As Button
    Friend WithEvents btnReset As Button
    Friend WithEvents btnExport As Button
    Friend WithEvents pnlStatus As Panel
    Friend WithEvents lblInfo As Label
End Class
