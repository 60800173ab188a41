' Builds a process-control style operator window entirely in code. The constructor runs the
' designer setup, then a chain of builders that create a top banner with an alarm strip and
' toolbar, a left icon sidebar, a row of tab buttons, a bottom navigation bar and a scrolling
' canvas. A tab click records its name in activeTab, restyles every button kept in tabButtons and
' redraws the canvas through LoadProcessGraphic, while the bottom buttons only show a message. The
' banner's time label is kept in dateTimeLabel so UpdateTimer_Tick can refresh it, and updateTimer
' is stopped and disposed when the form closes.
Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class MainForm

    ' Current active tab
    Private activeTab As String = "LIQUEFACTION"
    ''' <summary>
    ''' Filled by CreateTabPanel in creation order and walked by TabButton_Click to restyle every
    ''' tab, so a tab button made anywhere else has to be added here to take part in highlighting.
    ''' </summary>
    Private tabButtons As New List(Of Button)

    ''' <summary>
    ''' InitializeComponent has to run first so the designer-built form exists before the builders
    ''' add their panels to Me.Controls.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Setup Yokogawa CENTUM interface
        SetupYokogawaInterface()
    End Sub

    ''' <summary>
    ''' The order of these calls is the order panels enter Me.Controls, and Windows Forms docks
    ''' from the last added to the first: the banner, sidebar, tab strip and bottom bar in turn,
    ''' and the Fill canvas last, in the space they leave.
    ''' </summary>
    Private Sub SetupYokogawaInterface()
        ' Create main graphics canvas
        CreateMainCanvas()

        ' Create bottom navigation
        CreateBottomNavigation()

        ' Create tab navigation panel
        CreateTabPanel()

        ' Create left sidebar with icon buttons
        CreateLeftSidebar()

        ' Create top banner with alarm strip and status info
        CreateTopBanner()
    End Sub

    ''' <summary>
    ''' Several children are placed at their parent's width minus an offset and then anchored Top
    ''' and Right; the anchor keeps whatever gap that first placement produced as the banner
    ''' resizes, so the offsets only hold relative to the width at creation time.
    ''' </summary>
    Private Sub CreateTopBanner()
        ' Main top banner
        topBanner = New Panel()
        topBanner.Dock = DockStyle.Top
        ' 75 = 35 for the alarm strip docked at the top plus the 40 px that remain for the toolbar
        ' row.
        topBanner.Height = 75
        topBanner.BackColor = Color.FromArgb(100, 130, 180)
        Me.Controls.Add(topBanner)

        ' Alarm strip background
        alarmStrip = New Panel()
        alarmStrip.Height = 35
        alarmStrip.Dock = DockStyle.Top
        alarmStrip.BackColor = Color.FromArgb(255, 255, 180)
        topBanner.Controls.Add(alarmStrip)

        ' Alarm text
        alarmLabel = New Label()
        ' Fixed sample text in a monospaced font, so the columns of the three identical lines stay
        ' aligned; it starts at x = 340 inside the strip.
        alarmLabel.Text = "● PCS0101    SPFC01191-02        SP_0005                S= 1( 0) L=    71        14-0000" & vbCrLf &
                         "● PCS0101    SPFC01191-02        SP_0005                S= 1( 0) L=    71        14-0000" & vbCrLf &
                         "● PCS0101    SPFC01191-02        SP_0005                S= 1( 0) L=    71        14-0000"
        alarmLabel.Font = New Font("Courier New", 8, FontStyle.Regular)
        alarmLabel.ForeColor = Color.Black
        alarmLabel.Location = New Point(340, 2)
        alarmLabel.AutoSize = True
        alarmStrip.Controls.Add(alarmLabel)

        ' Status info panel (right side of alarm strip)
        Dim statusPanel As New Panel()
        statusPanel.BackColor = Color.FromArgb(70, 100, 150)
        statusPanel.Size = New Size(250, 35)
        statusPanel.Location = New Point(alarmStrip.Width - 260, 0)
        statusPanel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        alarmStrip.Controls.Add(statusPanel)

        ' YOKOGAWA logo
        Dim logoLabel As New Label()
        logoLabel.Text = "YOKOGAWA ◆"
        logoLabel.Font = New Font("Arial", 11, FontStyle.Bold)
        logoLabel.ForeColor = Color.White
        logoLabel.Location = New Point(120, 8)
        logoLabel.AutoSize = True
        statusPanel.Controls.Add(logoLabel)

        ' Date/time
        Dim timeLabel As New Label()
        ' Uses the same format string as UpdateTimer_Tick, so the text keeps one form once ticks
        ' begin; MMM follows the current culture's month abbreviation and HH is the 24-hour clock.
        timeLabel.Text = DateTime.Now.ToString("dd-MMM-yy HH:mm:ss")
        timeLabel.Font = New Font("Arial", 8, FontStyle.Regular)
        timeLabel.ForeColor = Color.White
        timeLabel.Location = New Point(10, 10)
        timeLabel.AutoSize = True
        statusPanel.Controls.Add(timeLabel)
        ' The local timeLabel goes out of scope here, so UpdateTimer_Tick reaches this label only
        ' through the dateTimeLabel field.
        dateTimeLabel = timeLabel

        ' Icon toolbar (second row)
        Dim iconToolbar As New Panel()
        iconToolbar.Height = 40
        iconToolbar.Dock = DockStyle.Fill
        iconToolbar.BackColor = Color.FromArgb(100, 130, 180)
        topBanner.Controls.Add(iconToolbar)
        ' Docked last, so the toolbar fills what the alarm strip leaves.
        iconToolbar.BringToFront()

        ' Add icon buttons
        Dim iconSize As Integer = 32
        Dim iconMargin As Integer = 10

        ' Settings icon
        Dim settingsBtn As Button = CreateIconButton("☀", iconMargin, 4, iconSize)
        iconToolbar.Controls.Add(settingsBtn)
        ' Each icon steps by its 32 px size plus a 5 px gap, which puts the four buttons at x =
        ' 10, 47, 84 and 121.
        iconMargin += iconSize + 5

        ' Computer icon
        Dim computerBtn As Button = CreateIconButton("⚙", iconMargin, 4, iconSize)
        iconToolbar.Controls.Add(computerBtn)
        iconMargin += iconSize + 5

        ' Monitor icon
        Dim monitorBtn As Button = CreateIconButton("🖥", iconMargin, 4, iconSize)
        iconToolbar.Controls.Add(monitorBtn)
        iconMargin += iconSize + 5

        ' Printer icon
        Dim printerBtn As Button = CreateIconButton("🖨", iconMargin, 4, iconSize)
        iconToolbar.Controls.Add(printerBtn)

        ' User info on right
        userLabel = New Label()
        userLabel.Text = "👤 TESTUSER"
        userLabel.Font = New Font("Arial", 10, FontStyle.Bold)
        userLabel.ForeColor = Color.White
        ' The user label and the Copy button sit 150 and 260 px from the toolbar's right edge as
        ' measured at this moment; the right anchor then holds those gaps when the window resizes.
        userLabel.Location = New Point(iconToolbar.Width - 150, 10)
        userLabel.AutoSize = True
        userLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        iconToolbar.Controls.Add(userLabel)

        ' Copy button
        Dim copyBtn As New Button()
        copyBtn.Text = "Copy"
        copyBtn.Size = New Size(60, 25)
        copyBtn.Location = New Point(iconToolbar.Width - 260, 7)
        copyBtn.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        copyBtn.BackColor = Color.FromArgb(140, 170, 210)
        copyBtn.FlatStyle = FlatStyle.Flat
        iconToolbar.Controls.Add(copyBtn)
    End Sub

    ''' <summary>
    ''' Returns a square flat button at the given position without a parent, so the caller must add
    ''' it to a container.
    ''' </summary>
    Private Function CreateIconButton(icon As String, x As Integer, y As Integer, size As Integer) As Button
        Dim btn As New Button()
        btn.Text = icon
        btn.Size = New Size(size, size)
        btn.Location = New Point(x, y)
        btn.FlatStyle = FlatStyle.Flat
        btn.BackColor = Color.FromArgb(140, 170, 210)
        btn.ForeColor = Color.White
        btn.Font = New Font("Segoe UI Symbol", 12, FontStyle.Bold)
        Return btn
    End Function

    ''' <summary>
    ''' Buttons are stacked down from a running yPos, except the clock, which is placed relative to
    ''' the sidebar's bottom edge.
    ''' </summary>
    Private Sub CreateLeftSidebar()
        leftSidebar = New Panel()
        leftSidebar.Dock = DockStyle.Left
        leftSidebar.Width = 55
        leftSidebar.BackColor = Color.FromArgb(150, 180, 210)
        Me.Controls.Add(leftSidebar)

        ' Navigation arrows at top
        Dim yPos As Integer = 10

        ' Left arrow
        Dim leftArrowBtn As Button = CreateSidebarButton("◄", yPos)
        leftSidebar.Controls.Add(leftArrowBtn)
        ' Steps of 45, 60, 60, 60 and 80 put the buttons at y = 10, 55, 115, 175 and 235 and the
        ' 60 px NAME label at y = 315.
        yPos += 45

        ' Right arrow
        Dim rightArrowBtn As Button = CreateSidebarButton("►", yPos)
        leftSidebar.Controls.Add(rightArrowBtn)
        yPos += 60

        ' Double arrow (history)
        Dim historyBtn As Button = CreateSidebarButton("⇅", yPos)
        historyBtn.Font = New Font("Arial", 16, FontStyle.Bold)
        leftSidebar.Controls.Add(historyBtn)
        yPos += 60

        ' Keyboard icon
        Dim keyboardBtn As Button = CreateSidebarButton("⌨", yPos)
        leftSidebar.Controls.Add(keyboardBtn)
        yPos += 60

        ' View icon
        Dim viewBtn As Button = CreateSidebarButton("▦", yPos)
        leftSidebar.Controls.Add(viewBtn)
        yPos += 80

        ' NAME heading
        Dim nameLabel As New Label()
        nameLabel.Text = "NAME"
        nameLabel.Font = New Font("Arial", 9, FontStyle.Bold)
        nameLabel.ForeColor = Color.FromArgb(100, 130, 180)
        nameLabel.AutoSize = False
        nameLabel.Size = New Size(55, 60)
        nameLabel.Location = New Point(0, yPos)
        nameLabel.TextAlign = ContentAlignment.MiddleCenter
        leftSidebar.Controls.Add(nameLabel)
        yPos += 80

        ' Clock icon at bottom
        Dim clockBtn As Button = CreateSidebarButton("🕐", leftSidebar.Height - 60)
        ' leftSidebar.Height - 60 uses the sidebar height right after docking; the bottom anchor
        ' then keeps the clock that far from the bottom edge as the window resizes.
        clockBtn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        leftSidebar.Controls.Add(clockBtn)
    End Sub

    ''' <summary>
    ''' A 45 px button at x = 5 leaves 5 px on each side of the 55 px sidebar; as with
    ''' CreateIconButton, the caller adds the result to a container.
    ''' </summary>
    Private Function CreateSidebarButton(text As String, y As Integer) As Button
        Dim btn As New Button()
        btn.Text = text
        btn.Size = New Size(45, 40)
        btn.Location = New Point(5, y)
        btn.FlatStyle = FlatStyle.Flat
        btn.BackColor = Color.FromArgb(180, 200, 230)
        btn.ForeColor = Color.FromArgb(40, 60, 100)
        btn.Font = New Font("Arial", 14, FontStyle.Bold)
        Return btn
    End Function

    Private Sub CreateTabPanel()
        tabPanel = New Panel()
        tabPanel.Dock = DockStyle.Top
        tabPanel.Height = 35
        tabPanel.BackColor = Color.FromArgb(160, 190, 220)
        Me.Controls.Add(tabPanel)

        ' Create tab buttons
        Dim tabs() As String = {"MRREFRIGERATION", "LIQUEFACTION", "CSCOMPRESSOR", "CAMS for HIS - Message Monitor"}
        ' Tabs are laid out left to right from x = 5, with a 2 px gap after each one.
        Dim xPos As Integer = 5

        For Each tabName As String In tabs
            Dim tabBtn As New Button()
            ' The visible text carries a bullet and a close glyph, so the bare name goes into Tag
            ' and every comparison uses Tag rather than Text.
            tabBtn.Text = "● " & tabName & "     ✕"
            tabBtn.AutoSize = True
            tabBtn.MinimumSize = New Size(150, 28)
            tabBtn.Location = New Point(xPos, 3)
            tabBtn.FlatStyle = FlatStyle.Flat
            tabBtn.Font = New Font("Arial", 9, FontStyle.Regular)
            tabBtn.Tag = tabName

            ' Highlight active tab
            If tabName = activeTab Then
                ' These active and inactive colors are repeated in TabButton_Click and must match;
                ' the active gray equals the canvas background, so the selected tab blends into
                ' it.
                tabBtn.BackColor = Color.FromArgb(224, 224, 224)
                tabBtn.ForeColor = Color.Black
            Else
                tabBtn.BackColor = Color.FromArgb(180, 200, 230)
                tabBtn.ForeColor = Color.FromArgb(60, 80, 120)
            End If

            AddHandler tabBtn.Click, AddressOf TabButton_Click
            tabPanel.Controls.Add(tabBtn)
            tabButtons.Add(tabBtn)

            ' Setting MinimumSize makes Width at least 150, so with a 150 px first tab the second
            ' one starts at x = 5 + 150 + 2 = 157.
            xPos += tabBtn.Width + 2
        Next
    End Sub

    Private Sub CreateMainCanvas()
        ' Main canvas for process graphics
        mainCanvas = New Panel()
        mainCanvas.Dock = DockStyle.Fill
        mainCanvas.BackColor = Color.FromArgb(224, 224, 224)
        ' AutoScroll lets content placed beyond the visible area be reached through scrollbars.
        mainCanvas.AutoScroll = True
        ' The canvas starts with the placeholder from AddSampleProcessGraphics rather than the
        ' LIQUEFACTION display, even though that tab is highlighted; the first tab click replaces
        ' it.
        Me.Controls.Add(mainCanvas)

        ' Add some sample process graphics
        AddSampleProcessGraphics()
    End Sub

    ''' <summary>
    ''' Adds one static label; LoadProcessGraphic removes it together with everything else on the
    ''' canvas.
    ''' </summary>
    Private Sub AddSampleProcessGraphics()
        ' Placeholder label for the process graphics area
        Dim placeholder As New Label()
        placeholder.Text = "Process Graphics Area" & vbCrLf & vbCrLf &
                          "Add your custom controls here:" & vbCrLf &
                          "• Valves" & vbCrLf &
                          "• Pumps" & vbCrLf &
                          "• Tanks" & vbCrLf &
                          "• Pipes" & vbCrLf &
                          "• Instruments"
        placeholder.Font = New Font("Arial", 12, FontStyle.Regular)
        placeholder.ForeColor = Color.FromArgb(100, 100, 100)
        placeholder.Location = New Point(50, 50)
        placeholder.AutoSize = True
        mainCanvas.Controls.Add(placeholder)
    End Sub

    Private Sub CreateBottomNavigation()
        bottomNav = New Panel()
        bottomNav.Dock = DockStyle.Bottom
        bottomNav.Height = 40
        bottomNav.BackColor = Color.FromArgb(180, 180, 180)
        Me.Controls.Add(bottomNav)

        ' Add navigation buttons
        Dim navTabs() As String = {"LIQUEFACTION", "CSCOMPRESSOR", "MRREFRIGERATION"}
        ' Buttons are 150 px wide and step by 160, so they sit at x = 220, 380 and 540 with 10 px
        ' between them.
        Dim xPos As Integer = 220

        For Each navName As String In navTabs
            Dim navBtn As New Button()
            navBtn.Text = navName
            navBtn.Size = New Size(150, 30)
            navBtn.Location = New Point(xPos, 5)
            navBtn.FlatStyle = FlatStyle.Flat
            navBtn.BackColor = Color.FromArgb(160, 160, 160)
            navBtn.ForeColor = Color.Black
            navBtn.Font = New Font("Arial", 9, FontStyle.Bold)
            AddHandler navBtn.Click, AddressOf NavButton_Click
            bottomNav.Controls.Add(navBtn)
            xPos += 160
        Next
    End Sub

    ''' <summary>
    ''' DirectCast and btn.Tag.ToString() expect a Button with a Tag; the tab buttons wired in
    ''' CreateTabPanel all set Tag to their name.
    ''' </summary>
    Private Sub TabButton_Click(sender As Object, e As EventArgs)
        Dim btn As Button = DirectCast(sender, Button)
        ' Clicking the tab that is already active still restyles the tabs and reloads the canvas.
        activeTab = btn.Tag.ToString()

        ' Update tab button styles
        For Each tabBtn As Button In tabButtons
            ' Every tab is restyled, not just the old and new ones, so no record of the previous
            ' tab is needed.
            If tabBtn.Tag.ToString() = activeTab Then
                tabBtn.BackColor = Color.FromArgb(224, 224, 224)
                tabBtn.ForeColor = Color.Black
            Else
                tabBtn.BackColor = Color.FromArgb(180, 200, 230)
                tabBtn.ForeColor = Color.FromArgb(60, 80, 120)
            End If
        Next

        ' Load corresponding process graphics
        LoadProcessGraphic(activeTab)
    End Sub

    ''' <summary>
    ''' Shows the destination name only; activeTab, the tab styles and the canvas are left
    ''' unchanged.
    ''' </summary>
    Private Sub NavButton_Click(sender As Object, e As EventArgs)
        Dim btn As Button = DirectCast(sender, Button)

        ' Navigate to the selected display
        MessageBox.Show($"Navigate to: {btn.Text}", "Navigation", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' The canvas is cleared first, then a title label is added for the three known names; any
    ''' other name, such as the message monitor tab, leaves the canvas empty.
    ''' </summary>
    Private Sub LoadProcessGraphic(graphicName As String)
        ' Clear current graphics and load new ones
        mainCanvas.Controls.Clear()

        ' Load and display the appropriate process graphic based on graphicName
        Select Case graphicName
            Case "LIQUEFACTION"
                ' Load liquefaction process graphics
                Dim liquefactionLabel As New Label()
                liquefactionLabel.Text = "LIQUEFACTION Process Display"
                liquefactionLabel.Font = New Font("Arial", 16, FontStyle.Bold)
                liquefactionLabel.ForeColor = Color.FromArgb(80, 80, 80)
                liquefactionLabel.Location = New Point(50, 30)
                liquefactionLabel.AutoSize = True
                mainCanvas.Controls.Add(liquefactionLabel)

            Case "CSCOMPRESSOR"
                ' Load compressor process graphics
                Dim compressorLabel As New Label()
                compressorLabel.Text = "CSCOMPRESSOR Process Display"
                compressorLabel.Font = New Font("Arial", 16, FontStyle.Bold)
                compressorLabel.ForeColor = Color.FromArgb(80, 80, 80)
                compressorLabel.Location = New Point(50, 30)
                compressorLabel.AutoSize = True
                mainCanvas.Controls.Add(compressorLabel)

            Case "MRREFRIGERATION"
                ' Load refrigeration process graphics
                Dim refrigerationLabel As New Label()
                refrigerationLabel.Text = "MRREFRIGERATION Process Display"
                refrigerationLabel.Font = New Font("Arial", 16, FontStyle.Bold)
                refrigerationLabel.ForeColor = Color.FromArgb(80, 80, 80)
                refrigerationLabel.Location = New Point(50, 30)
                refrigerationLabel.AutoSize = True
                mainCanvas.Controls.Add(refrigerationLabel)
        End Select
    End Sub

    ''' <summary>
    ''' Skips the update while dateTimeLabel is Nothing, which is the case until CreateTopBanner has
    ''' run.
    ''' </summary>
    Private Sub UpdateTimer_Tick(sender As Object, e As EventArgs)
        ' Update date/time display
        If dateTimeLabel IsNot Nothing Then
            dateTimeLabel.Text = DateTime.Now.ToString("dd-MMM-yy HH:mm:ss")
        End If
    End Sub

    ''' <summary>
    ''' The timer is stopped before it is disposed so no tick reaches a closing form, and the base
    ''' call comes last so FormClosing handlers still run.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' Cleanup
        If updateTimer IsNot Nothing Then
            updateTimer.Stop()
            updateTimer.Dispose()
        End If
        MyBase.OnFormClosing(e)
    End Sub
End Class
