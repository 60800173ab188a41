<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class topBanner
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(topBanner))
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.HeaderPanel = New Scada.GradientPanel()
        Me.MainTableLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.LeftSectionPanel = New System.Windows.Forms.Panel()
        Me.LeftLogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.CenterSectionPanel = New System.Windows.Forms.Panel()
        Me.SubHeadingLabel = New System.Windows.Forms.Label()
        Me.MainHeadingLabel = New System.Windows.Forms.Label()
        Me.RightSectionPanel = New System.Windows.Forms.Panel()
        Me.RightLogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.DateTimeTableLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.DayLabel = New System.Windows.Forms.Label()
        Me.TimeLabel = New System.Windows.Forms.Label()
        Me.DateLabel = New System.Windows.Forms.Label()
        Me.HeaderPanel.SuspendLayout()
        Me.MainTableLayout.SuspendLayout()
        Me.LeftSectionPanel.SuspendLayout()
        CType(Me.LeftLogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CenterSectionPanel.SuspendLayout()
        Me.RightSectionPanel.SuspendLayout()
        CType(Me.RightLogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DateTimeTableLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Enabled = True
        Me.RefreshTimer.Interval = 1000
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.MainTableLayout)
        Me.HeaderPanel.Direction = Scada.GradientPanel.GradientDirection.Vertical
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeaderPanel.EndColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanel.Name = "HeaderPanel"
        Me.HeaderPanel.Size = New System.Drawing.Size(1115, 75)
        Me.HeaderPanel.StartColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(99, Byte), Integer))
        Me.HeaderPanel.TabIndex = 0
        '
        'MainTableLayout
        '
        Me.MainTableLayout.BackColor = System.Drawing.Color.Transparent
        Me.MainTableLayout.ColumnCount = 3
        Me.MainTableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.MainTableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.MainTableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.MainTableLayout.Controls.Add(Me.LeftSectionPanel, 0, 0)
        Me.MainTableLayout.Controls.Add(Me.CenterSectionPanel, 1, 0)
        Me.MainTableLayout.Controls.Add(Me.RightSectionPanel, 2, 0)
        Me.MainTableLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTableLayout.Location = New System.Drawing.Point(0, 0)
        Me.MainTableLayout.Name = "MainTableLayout"
        Me.MainTableLayout.RowCount = 1
        Me.MainTableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainTableLayout.Size = New System.Drawing.Size(1115, 75)
        Me.MainTableLayout.TabIndex = 0
        '
        'LeftSectionPanel
        '
        Me.LeftSectionPanel.BackColor = System.Drawing.Color.Transparent
        Me.LeftSectionPanel.Controls.Add(Me.LeftLogoPictureBox)
        Me.LeftSectionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LeftSectionPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftSectionPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.LeftSectionPanel.Name = "LeftSectionPanel"
        Me.LeftSectionPanel.Padding = New System.Windows.Forms.Padding(10, 10, 5, 10)
        Me.LeftSectionPanel.Size = New System.Drawing.Size(223, 75)
        Me.LeftSectionPanel.TabIndex = 0
        '
        'LeftLogoPictureBox
        '
        Me.LeftLogoPictureBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LeftLogoPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.LeftLogoPictureBox.Location = New System.Drawing.Point(10, 10)
        Me.LeftLogoPictureBox.Name = "LeftLogoPictureBox"
        Me.LeftLogoPictureBox.Size = New System.Drawing.Size(100, 50)
        Me.LeftLogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.LeftLogoPictureBox.TabIndex = 0
        Me.LeftLogoPictureBox.TabStop = False
        '
        'CenterSectionPanel
        '
        Me.CenterSectionPanel.BackColor = System.Drawing.Color.Transparent
        Me.CenterSectionPanel.Controls.Add(Me.SubHeadingLabel)
        Me.CenterSectionPanel.Controls.Add(Me.MainHeadingLabel)
        Me.CenterSectionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CenterSectionPanel.Location = New System.Drawing.Point(223, 0)
        Me.CenterSectionPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.CenterSectionPanel.Name = "CenterSectionPanel"
        Me.CenterSectionPanel.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.CenterSectionPanel.Size = New System.Drawing.Size(669, 75)
        Me.CenterSectionPanel.TabIndex = 1
        '
        'SubHeadingLabel
        '
        Me.SubHeadingLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SubHeadingLabel.Font = New System.Drawing.Font("Segoe UI", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubHeadingLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.SubHeadingLabel.Location = New System.Drawing.Point(57, 48)
        Me.SubHeadingLabel.Name = "SubHeadingLabel"
        Me.SubHeadingLabel.Size = New System.Drawing.Size(555, 20)
        Me.SubHeadingLabel.TabIndex = 1
        Me.SubHeadingLabel.Text = "Plant Name - Location"
        Me.SubHeadingLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'MainHeadingLabel
        '
        Me.MainHeadingLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MainHeadingLabel.Font = New System.Drawing.Font("Segoe UI", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainHeadingLabel.ForeColor = System.Drawing.Color.White
        Me.MainHeadingLabel.Location = New System.Drawing.Point(57, 0)
        Me.MainHeadingLabel.Name = "MainHeadingLabel"
        Me.MainHeadingLabel.Size = New System.Drawing.Size(555, 37)
        Me.MainHeadingLabel.TabIndex = 0
        Me.MainHeadingLabel.Text = "ENERGY MONITORING SYSTEM"
        Me.MainHeadingLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'RightSectionPanel
        '
        Me.RightSectionPanel.BackColor = System.Drawing.Color.Transparent
        Me.RightSectionPanel.Controls.Add(Me.RightLogoPictureBox)
        Me.RightSectionPanel.Controls.Add(Me.DateTimeTableLayout)
        Me.RightSectionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RightSectionPanel.Location = New System.Drawing.Point(892, 0)
        Me.RightSectionPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.RightSectionPanel.Name = "RightSectionPanel"
        Me.RightSectionPanel.Padding = New System.Windows.Forms.Padding(5, 10, 10, 10)
        Me.RightSectionPanel.Size = New System.Drawing.Size(223, 75)
        Me.RightSectionPanel.TabIndex = 2
        '
        'RightLogoPictureBox
        '
        Me.RightLogoPictureBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.RightLogoPictureBox.BackColor = System.Drawing.Color.White
        Me.RightLogoPictureBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RightLogoPictureBox.Image = CType(resources.GetObject("RightLogoPictureBox.Image"), System.Drawing.Image)
        Me.RightLogoPictureBox.Location = New System.Drawing.Point(113, 10)
        Me.RightLogoPictureBox.Name = "RightLogoPictureBox"
        Me.RightLogoPictureBox.Size = New System.Drawing.Size(100, 50)
        Me.RightLogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.RightLogoPictureBox.TabIndex = 0
        Me.RightLogoPictureBox.TabStop = False
        '
        'DateTimeTableLayout
        '
        Me.DateTimeTableLayout.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.DateTimeTableLayout.BackColor = System.Drawing.Color.Transparent
        Me.DateTimeTableLayout.ColumnCount = 1
        Me.DateTimeTableLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DateTimeTableLayout.Controls.Add(Me.DayLabel, 0, 0)
        Me.DateTimeTableLayout.Controls.Add(Me.TimeLabel, 0, 1)
        Me.DateTimeTableLayout.Controls.Add(Me.DateLabel, 0, 2)
        Me.DateTimeTableLayout.Location = New System.Drawing.Point(5, 10)
        Me.DateTimeTableLayout.Name = "DateTimeTableLayout"
        Me.DateTimeTableLayout.RowCount = 3
        Me.DateTimeTableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.DateTimeTableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.DateTimeTableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.DateTimeTableLayout.Size = New System.Drawing.Size(102, 55)
        Me.DateTimeTableLayout.TabIndex = 1
        '
        'DayLabel
        '
        Me.DayLabel.BackColor = System.Drawing.Color.Transparent
        Me.DayLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DayLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DayLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DayLabel.Location = New System.Drawing.Point(0, 0)
        Me.DayLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.DayLabel.Name = "DayLabel"
        Me.DayLabel.Size = New System.Drawing.Size(102, 13)
        Me.DayLabel.TabIndex = 0
        Me.DayLabel.Text = "Monday"
        Me.DayLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TimeLabel
        '
        Me.TimeLabel.BackColor = System.Drawing.Color.Transparent
        Me.TimeLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TimeLabel.Font = New System.Drawing.Font("Consolas", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeLabel.ForeColor = System.Drawing.Color.White
        Me.TimeLabel.Location = New System.Drawing.Point(0, 13)
        Me.TimeLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.TimeLabel.Name = "TimeLabel"
        Me.TimeLabel.Size = New System.Drawing.Size(102, 27)
        Me.TimeLabel.TabIndex = 1
        Me.TimeLabel.Text = "14:35:42"
        Me.TimeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DateLabel
        '
        Me.DateLabel.BackColor = System.Drawing.Color.Transparent
        Me.DateLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DateLabel.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.DateLabel.Location = New System.Drawing.Point(0, 40)
        Me.DateLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.DateLabel.Name = "DateLabel"
        Me.DateLabel.Size = New System.Drawing.Size(102, 15)
        Me.DateLabel.TabIndex = 2
        Me.DateLabel.Text = "07-Jan-2026"
        Me.DateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'topBanner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.HeaderPanel)
        Me.DoubleBuffered = True
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "topBanner"
        Me.Size = New System.Drawing.Size(1115, 75)
        Me.HeaderPanel.ResumeLayout(False)
        Me.MainTableLayout.ResumeLayout(False)
        Me.LeftSectionPanel.ResumeLayout(False)
        CType(Me.LeftLogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CenterSectionPanel.ResumeLayout(False)
        Me.RightSectionPanel.ResumeLayout(False)
        CType(Me.RightLogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DateTimeTableLayout.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeaderPanel As GradientPanel
    Friend WithEvents MainTableLayout As TableLayoutPanel
    Friend WithEvents LeftSectionPanel As Panel
    Friend WithEvents LeftLogoPictureBox As PictureBox
    Friend WithEvents CenterSectionPanel As Panel
    Friend WithEvents MainHeadingLabel As Label
    Friend WithEvents SubHeadingLabel As Label
    Friend WithEvents RightSectionPanel As Panel
    Friend WithEvents DateTimeTableLayout As TableLayoutPanel
    Friend WithEvents DayLabel As Label
    Friend WithEvents TimeLabel As Label
    Friend WithEvents DateLabel As Label
    Friend WithEvents RightLogoPictureBox As PictureBox
    Friend WithEvents RefreshTimer As Timer
End Class
