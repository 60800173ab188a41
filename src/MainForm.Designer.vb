Partial Public Class MainForm
    Inherits Form

    ' Top banner elements
    Private topBanner As Panel
    Private alarmStrip As Panel
    Private alarmLabel As Label
    Private systemInfoLabel As Label
    Private dateTimeLabel As Label
    Private userLabel As Label

    ' Main areas
    Private leftSidebar As Panel
    Private tabPanel As Panel
    Private mainCanvas As Panel
    Private bottomNav As Panel

    ' Timer for updates
    Private updateTimer As System.Windows.Forms.Timer

    Private Sub InitializeComponent()
        ' MainForm properties
        Me.Text = "Yokogawa CENTUM SCADA"
        Me.Size = New Size(1400, 900)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.BackColor = Color.FromArgb(224, 224, 224)
        Me.FormBorderStyle = FormBorderStyle.Sizable

        ' Timer setup
        updateTimer = New System.Windows.Forms.Timer()
        updateTimer.Interval = 1000 ' Update every second
        AddHandler updateTimer.Tick, AddressOf UpdateTimer_Tick
        updateTimer.Start()
    End Sub
End Class
