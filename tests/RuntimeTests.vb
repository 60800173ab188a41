''' <summary>
''' The run-time station (/runtime): polling, live values on screens, click actions, side bar,
''' banner and tag list (R1 to R6), against the SQL Server and Modbus device stand-ins.
''' </summary>
<Collection("StandIns")>
Public Class RuntimeTests
    Private ReadOnly env As StandIns

    Public Sub New(env As StandIns)
        Me.env = env
        env.ClearTables()
    End Sub

    ''' <summary>
    ''' A gateway on the device stand-in with one station of a new type; returns the station id.
    ''' </summary>
    Private Function AddStation(gateway As String, station As String, unit As Integer, refreshSeconds As Integer, ByRef g_id As Integer) As Integer
        g_id = New Gsql().Add(gateway, "127.0.0.1", env.ModbusPort, refreshSeconds)
        Dim dt = New Dtsql().Add(station & "-TYPE")
        Return New Ssql().Add(g_id, dt, station, station & " station", unit, 0)
    End Function

    Private Shared Sub AddParameter(station As Integer, register As Integer, key As String, format As String, address As Integer, m As Double, c As Double)
        ' Parameters belong to the station's type, found through the station row's "d_dt_id". In
        ' the register argument, 4 reads holding registers and 3 reads input registers, matching
        ' how the register files pair them. Psql.Add must return a positive id.
        Dim dt = CInt(New Ssql().FetchById(station)("d_dt_id"))
        Dim pt = New Ptsql().Add(key & " name", key)
        Assert.True(New Psql().Add(dt, register, pt, key & " name", key, format, address, m, c) > 0)
    End Sub

    Private Shared Function Tag(name As String) As TagValue
        ' Callers use "?." on the result because a tag that has not been polled yet gives Nothing.
        Return CType(TagDB.GetTag(name), TagValue)
    End Function

    <Fact>
    Public Sub A_poll_cycle_files_scaled_values_and_a_lost_device_turns_bad()
        Dim slavePort = StandIns.FreePort()
        Dim registers = Path.GetTempFileName()
        File.WriteAllLines(registers, {"7 holding 0 16800", "7 holding 1 0", "7 input 5 65535"})
        Dim slave = env.Start("ModbusSlave.exe", $"{slavePort} ""{registers}""", slavePort)
        Dim g = New Gsql().Add("GW-POLL", "127.0.0.1", slavePort, 1)
        Dim dt = New Dtsql().Add("TANK")
        Dim s = New Ssql().Add(g, dt, "POLL1", "Tank 1", 7, 0)
        AddParameter(s, 4, "TEMP", "FLOAT32", 0, 2, 1)
        AddParameter(s, 3, "LEVEL", "INT16", 5, 10, 0)
        ' The gateway is registered before its device task starts. With a 1-second refresh, the
        ' tags appear within PumpUntil's wait.
        GatewayDB.CreateGate("GW-POLL", g, Nothing)
        DeviceTaskManager.StartDeviceTask(g)

        ' 16800, 0 is the float 20.0 (times 2 plus 1); input register 65535 is INT16 -1 (times 10).
        ' LEVEL is read before TEMP, so the cycle is complete once TEMP is GOOD too.
        Assert.True(PumpUntil(Function() Tag("POLL1.LEVEL")?.Quality = "GOOD" AndAlso Tag("POLL1.TEMP").Quality = "GOOD"))
        Assert.Equal(41.0, CDbl(Tag("POLL1.TEMP").Value))
        Assert.Equal(-10.0, CDbl(Tag("POLL1.LEVEL").Value))
        ' Each poll sets both to READING first, so both are read in one wait.
        Assert.True(PumpUntil(Function() "CONNECTED".Equals(GatewayDB.GetGateValue("GW-POLL")) AndAlso "CONNECTED".Equals(DeviceDB.GetDeviceValue("POLL1"))))

        ' Waiting for the process to exit makes sure the port is closed before the loss of
        ' connection is awaited.
        slave.Kill()
        slave.WaitForExit()
        Assert.True(PumpUntil(Function() Tag("POLL1.TEMP").Quality = "BAD"))
        Assert.True(PumpUntil(Function() "DISCONNECTED".Equals(DeviceDB.GetDeviceValue("POLL1")) AndAlso "DISCONNECTED".Equals(GatewayDB.GetGateValue("GW-POLL"))))
        ' A lost device turns the quality BAD but keeps the last good value, 41.0.
        Assert.Equal(41.0, CDbl(Tag("POLL1.TEMP").Value))
    End Sub

    <Fact>
    Public Sub Modbus_reader_decodes_word_and_byte_orders()
        env.SetRegisters("9 holding 10 4660", "9 holding 11 22136",
                         "9 holding 20 16320", "9 holding 21 0", "9 holding 22 49215", "9 holding 23 0",
                         "9 holding 30 0", "9 holding 31 16376", "9 holding 32 0", "9 holding 33 0",
                         "9 input 40 65535")
        Dim reader As New ModbusReader With {.ipAddress = "127.0.0.1", .port = env.ModbusPort}
        Assert.True(reader.Connect())
        ' Registers &H1234, &H5678.
        Assert.Equal(&H12345678, reader.ReadRegisters(4, 9, 10, "INT32"))
        ' The suffix names a reordering of the words &H1234 and &H5678. "_WS" swaps the words,
        ' giving &H56781234. "_BS" swaps the bytes within each word, giving &H34127856. "_WBS"
        ' does both, giving &H78563412. The lower-case "uint32" is accepted as well.
        Assert.Equal(&H56781234, reader.ReadRegisters(4, 9, 10, "INT32_WS"))
        Assert.Equal(&H34127856, reader.ReadRegisters(4, 9, 10, "INT32_BS"))
        Assert.Equal(&H78563412, reader.ReadRegisters(4, 9, 10, "INT32_WBS"))
        Assert.Equal(&H12345678UI, reader.ReadRegisters(4, 9, 10, "uint32"))
        ' 1.5 as a float is &H3FC00000, and &HC03F, 0 with the bytes of each word swapped.
        Assert.Equal(1.5F, reader.ReadRegisters(4, 9, 20, "FLOAT32"))
        Assert.Equal(1.5F, reader.ReadRegisters(4, 9, 22, "FLOAT32_BS"))
        ' 1.5 as a double is &H3FF8000000000000; word swap exchanges the words of each pair.
        Assert.Equal(1.5, reader.ReadRegisters(4, 9, 30, "FLOAT64_WS"))
        ' The same input register 65535 reads as -1 when signed and 65535 when unsigned.
        Assert.Equal(CShort(-1), reader.ReadRegisters(3, 9, 40, "INT16"))
        Assert.Equal(CUShort(65535), reader.ReadRegisters(3, 9, 40, "UINT16"))
        ' An address the device does not hold (exception reply), an unknown format and an
        ' unknown function all give Nothing.
        Assert.Null(reader.ReadRegisters(4, 9, 50, "INT16"))
        Assert.Null(reader.ReadRegisters(4, 9, 10, "INT128"))
        Assert.Null(reader.ReadRegisters(1, 9, 10, "INT16"))
        ' A good read after the three failed ones shows that the failures leave the connection
        ' usable.
        Assert.Equal(&H12345678, reader.ReadRegisters(4, 9, 10, "INT32"))
        reader.Disconnect()
    End Sub

    Private Shared Function OutputText(tag As String) As TextObject
        ' "{0:F1}" shows one decimal place, so a FLOW of 123.4 reads "123.4" and 5 reads "5.0".
        Return New TextObject With {.RuntimeMode = TextObject.TextRuntimeMode.Output, .ValueTag = tag, .FormatString = "{0:F1}", .X = 10, .Y = 10}
    End Function

    ''' <summary>
    ''' The station's home screen: a value, a coloured rectangle, a gauge, an input, a
    ''' navigation and a popup.
    ''' </summary>
    Private Shared Sub SaveStationScreens(st As String)
        Dim home As New ScadaScreen With {.Name = "RtHome"}
        home.Objects.Add(OutputText(st & ".FLOW"))
        ' Tracing the two mappings: at FLOW 123.4, ">100" matches, so the fill is Lime. At 5.0,
        ' ">100" fails and "<>123.4" matches, so the fill is Yellow.
        Dim rect As New RectangleObject With {.X = 10, .Y = 50, .FillColorTag = st & ".FLOW", .EnableColorMapping = True}
        rect.ColorMappings.Add(New ColorMapping With {.MatchType = ColorMapping.MatchTypeEnum.Range, .MatchValue = ">100", .Color = Color.Lime})
        rect.ColorMappings.Add(New ColorMapping With {.MatchType = ColorMapping.MatchTypeEnum.Range, .MatchValue = "<>123.4", .Color = Color.Yellow})
        home.Objects.Add(rect)
        home.Objects.Add(New GaugeObject With {.X = 300, .Y = 10, .ValueTag = st & ".FLOW", .MaxValue = 500})
        home.Objects.Add(New TextObject With {.RuntimeMode = TextObject.TextRuntimeMode.Input, .ValueTag = st & ".SETP", .FormatString = "{0:F1}", .X = 10, .Y = 120})
        ' The navigation rectangle covers x 10 to 60 and y 200 to 230, so a click at (20, 210)
        ' hits it. The popup text at (100, 200) is hit by a click at (150, 210).
        home.Objects.Add(New RectangleObject With {.X = 10, .Y = 200, .Width = 50, .Height = 30, .ClickAction = GraphicObject.ClickActionType.Navigation, .ClickTargetScreen = "RtOther"})
        home.Objects.Add(New TextObject With {.Text = st, .X = 100, .Y = 200, .ClickAction = GraphicObject.ClickActionType.PopupOpen, .ClickTargetScreen = st})
        ScadaFileHelper.SaveScreen(home, ScreensFolder)
        ScadaFileHelper.SaveScreen(New ScadaScreen With {.Name = "RtOther"}, ScreensFolder)
        ' RunTime opens the screen named by the "HomeScreen" setting, which is why it must be
        ' RtHome.
        AppSettingsManager.SetValue("HomeScreen", "RtHome")
    End Sub

    ''' <summary>
    ''' Each test names its own station, since the tag stores outlive a test.
    ''' </summary>
    Private Function StartStation(st As String) As RunTime
        ' Unit 3 holds 1234 and 5. FLOW scales by 0.1, giving 123.4, and SETP scales by 1, giving
        ' 5.
        env.SetRegisters("3 holding 0 1234", "3 holding 1 5")
        Dim g_id As Integer
        ' The 60-second refresh means later polls in a test come from RequestRefresh rather than
        ' from the timer.
        Dim s = AddStation("GW-" & st, st, 3, 60, g_id)
        AddParameter(s, 4, "FLOW", "INT16", 0, 0.1, 0)
        AddParameter(s, 4, "SETP", "INT16", 1, 1, 0)
        SaveStationScreens(st)
        Dim f As New RunTime()
        f.Show()
        ' The station is ready once the home screen is loaded and FLOW has been read GOOD.
        Assert.True(PumpUntil(Function() f.rc.CurrentScreen?.Name = "RtHome" AndAlso Tag(st & ".FLOW")?.Quality = "GOOD"))
        Return f
    End Function

    <Fact>
    Public Sub Start_shows_the_home_screen_with_live_values_and_an_input_writes_its_tag()
        ' Deleting TODAY.DATETIME first shows that starting RunTime creates it again.
        TagDB.DeleteTag("TODAY.DATETIME")
        Dim f = StartStation("RT1")
        Assert.NotNull(DeviceDB.GetDevice("RT1"))
        Assert.NotNull(GatewayDB.GetGate("GW-RT1"))
        Assert.Contains(SysTagList.AsEnumerable(), Function(r) CStr(r("sys_tag")) = "RT1.SETP")
        Assert.NotNull(TagDB.GetTag("TODAY.DATETIME"))

        ' The output text is the screen's only Label, and the input is its only TextBox.
        Dim label = f.rc.Controls.OfType(Of Label)().Single()
        Assert.True(PumpUntil(Function() label.Text = "123.4"))
        Dim rect = f.rc.CurrentScreen.Objects.OfType(Of RectangleObject)().First()
        Assert.Equal(Color.Lime.ToArgb(), rect.RuntimeFillColor.Value.ToArgb())
        Assert.Equal(123.4, f.rc.CurrentScreen.Objects.OfType(Of GaugeObject)().Single().RuntimeValue, 3)

        ' A changed register reaches the screen on the next poll.
        env.SetRegisters("3 holding 0 50", "3 holding 1 5")
        ' RequestRefresh polls the gateway at once instead of after 60 seconds. The new register
        ' 50 becomes 5.0.
        DeviceTaskManager.RequestRefresh(CInt(New Gsql().FetchAll().Rows(0)("g_id")))
        ' The poll reads SETP after FLOW, so it ends before the input writes SETP.
        Assert.True(PumpUntil(Function() label.Text = "5.0" AndAlso Tag("RT1.SETP").Timestamp >= Tag("RT1.FLOW").Timestamp))
        Assert.True(PumpUntil(Function() rect.RuntimeFillColor.HasValue AndAlso rect.RuntimeFillColor.Value.ToArgb() = Color.Yellow.ToArgb()))

        Dim input = f.rc.Controls.OfType(Of TextBox)().Single()
        input.Text = "42"
        ' Pressing Enter writes the typed 42 to the input's tag.
        CallPrivate(input, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Equal(42.0, TagDB.GetTagValue("RT1.SETP"))

        ' A live value shown in the input is not written back when focus leaves it unedited.
        TagDB.SetTag("RT1.SETP", 1.26)
        Assert.True(PumpUntil(Function() input.Text = "1.3"))
        CallPrivate(input, "OnLostFocus", EventArgs.Empty)
        Assert.Equal(1.26, TagDB.GetTagValue("RT1.SETP"))
        f.Close()
    End Sub

    <Fact>
    Public Sub Clicks_navigate_and_open_the_station_popup_and_the_side_bar_works()
        Dim f = StartStation("RT2")
        ' The click lands on the popup text, which opens a pFpStation for the station it names.
        CallPrivate(f.rc, "OnMouseClick", Click(150, 210))
        Dim popup = Application.OpenForms.OfType(Of pFpStation)().Last()
        Assert.Equal("RT2", popup.DeviceName)
        ' The grid's new-row placeholder is skipped. The rows list the station's tags in parameter
        ' order, and the value cell shows 123.40.
        Assert.Equal({"RT2.FLOW", "RT2.SETP"}, popup.datagrid_data.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(0).Value)))
        Assert.Equal("123.40", popup.datagrid_data.Rows(0).Cells(2).Value)
        popup.Close()

        CallPrivate(f.rc, "OnMouseClick", Click(20, 210))
        Assert.True(PumpUntil(Function() f.rc.CurrentScreen.Name = "RtOther"))

        Dim shown = f.rc.CurrentScreen
        ' Refresh reloads the current screen as a new object with the same name, rather than
        ' returning to the home screen.
        f.LeftSider.BtnRefresh.PerformClick()
        Assert.True(PumpUntil(Function() f.rc.CurrentScreen IsNot shown AndAlso f.rc.CurrentScreen.Name = "RtOther"))

        ' A second press of the tag button must not open a second TagManForm.
        f.LeftSider.BtnTag.PerformClick()
        Assert.Single(Application.OpenForms.OfType(Of TagManForm)())
        f.LeftSider.BtnTag.PerformClick()
        Assert.Single(Application.OpenForms.OfType(Of TagManForm)())
        Application.OpenForms.OfType(Of TagManForm)().Single().Close()
        f.LeftSider.BtnGraphics.PerformClick()
        Dim designer = Application.OpenForms.OfType(Of DesignerForm)().Single()
        ' Closing the designer asks a question; it is answered Yes so Close does not block.
        Using New DialogAnswerer(DialogResult.Yes)
            designer.Close()
        End Using
        f.Close()
    End Sub

    <Fact>
    Public Sub Banner_shows_the_headings_logo_and_clock_and_fills_the_today_tags()
        ' Settings outlive the test, so the heading is restored and the logo file deleted at the
        ' end.
        AppSettingsManager.SetValue("MainHeading", "PUMP STATION")
        Using logo As New Bitmap(4, 4)
            logo.Save(Path.Combine(HeaderLogo, "LeftLogo.png"), Imaging.ImageFormat.Png)
        End Using
        ' The TODAY tags exist beforehand so the timer tick has tags to fill.
        For Each name In {"TODAY.HOUR", "TODAY.YEAR", "TODAY.DATETIME"}
            TagDB.CreateTag(name, 0)
        Next
        Dim host As New Form()
        Dim banner As New topBanner()
        host.Controls.Add(banner)
        host.Show()
        ' DoEvents lets the banner's load run before the heading and logo are checked.
        Application.DoEvents()
        Assert.Equal("PUMP STATION", banner.MainHeadingLabel.Text)
        Assert.NotNull(banner.LeftLogoPictureBox.Image)

        ' The timer handler is called directly so the date and the tags are filled without waiting
        ' for the timer.
        CallPrivate(banner, "RefreshTimer_Tick", banner, EventArgs.Empty)
        Assert.Equal(DateTime.Now.ToString("dd-MMM-yyyy"), banner.DateLabel.Text)
        Assert.Equal(DateTime.Now.Year, TagDB.GetTagValue("TODAY.YEAR"))
        Assert.Equal("GOOD", Tag("TODAY.DATETIME").Quality)
        host.Close()
        AppSettingsManager.SetValue("MainHeading", "MONITORING SYSTEM")
        File.Delete(Path.Combine(HeaderLogo, "LeftLogo.png"))
    End Sub

    <Fact>
    Public Sub Tag_list_tab_lists_the_live_tags()
        TagDB.CreateTag("LIST.A", 0)
        TagDB.SetTag("LIST.A", 12.5)
        Dim display As New ucTagDisplay()
        ' RefreshTags fills the grid from the live store, with the tag name, value and quality in
        ' columns 0, 1 and 2.
        display.RefreshTags()
        Dim grid = display.Controls.OfType(Of DataGridView)().Single()
        Dim row = grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "LIST.A")
        Assert.Equal(12.5, row.Cells(1).Value)
        Assert.Equal("GOOD", row.Cells(2).Value)
    End Sub
End Class
