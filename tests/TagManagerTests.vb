''' <summary>
''' The tag manager's lists (R10), each through its dialog as the list opens it.
''' </summary>
<Collection("StandIns")>
Public Class TagManagerTests
    Private ReadOnly env As StandIns

    Public Sub New(env As StandIns)
        Me.env = env
        env.ClearTables()
    End Sub

    ''' <summary>
    ''' Invokes the button's protected OnClick by reflection, which raises its Click handlers
    ''' directly, as a person's press would reach the dialog's own handler.
    ''' </summary>
    Private Shared Sub Press(button As ScadaButton)
        CallPrivate(button, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Selects the grid row whose id column holds id and runs the list's Edit, Copy or Delete.
    ''' </summary>
    Private Shared Sub Act(list As ucConfigList, id As Integer, action As String)
        ' Grid and ButtonBar are private fields, so GetPrivate reaches them. IdColumn is a
        ' non-public property, and GetPrivate only reads fields, so it is read through
        ' GetProperty.
        Dim grid = CType(GetPrivate(list, "Grid"), DataGridView)
        Dim idColumn = CStr(list.GetType().GetProperty("IdColumn", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(list))
        ' An id of 0 leaves the current cell alone, as Add needs no selection. Single throws when
        ' no row, or more than one, holds the id, so a missing row fails the test here.
        If id <> 0 Then grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CInt(r.Cells(idColumn).Value) = id).Cells(idColumn)
        ' PerformClick opens the list's dialog modally. The DialogDriver or DialogAnswerer timer
        ' keeps ticking inside that modal loop, which is how the dialog gets filled or answered.
        CType(GetPrivate(list, "ButtonBar"), FlowLayoutPanel).Controls.OfType(Of Button)().Single(Function(b) b.Text = action).PerformClick()
    End Sub

    ''' <summary>
    ''' The list goes on a shown form so it has a live window to open dialogs from. Each test closes
    ''' that form at its end through list.FindForm().
    ''' </summary>
    Private Shared Function Show(Of T As ucConfigList)(list As T) As T
        Dim host As New Form()
        host.Controls.Add(list)
        host.Show()
        Return list
    End Function

    Private Function FillGateway(name As String, ip As String) As Action(Of Pgateway)
        Return Sub(d)
                   d.txtGateway.Text = name
                   d.txtIp.Text = ip
                   d.txtPort.Text = env.ModbusPort.ToString()
                   d.txtRefresh.Text = "1"
                   Press(d.btnAdd)
               End Sub
    End Function

    <Fact>
    Public Sub Gateway_list_adds_edits_copies_and_deletes_through_Pgateway()
        Dim list = Show(New ucGatewayList())
        ' The driver is made before Act so its timer is already running when the modal dialog
        ' opens; disposing it afterwards stops the timer.
        Using New DialogDriver(Of Pgateway)(FillGateway("GW-LIST", "127.0.0.1"))
            Act(list, 0, "Add")
        End Using
        ' After ClearTables, the only gateway row is the one just added.
        Dim g = CInt(New Gsql().FetchAll().Rows(0)("g_id"))
        Assert.Equal(g, GatewayDB.GetGate("GW-LIST").G_id)
        Assert.True(PumpUntil(Function() "CONNECTED".Equals(GatewayDB.GetGateValue("GW-LIST"))))

        ' A port that is not a number is refused with a message.
        Dim portMessages As Integer
        ' MessagesOnPress answers and counts any message box that Add opens. The refused dialog
        ' stays open, and the driver, seeing the dialog it already handled, cancels it on a later
        ' tick.
        Using New DialogDriver(Of Pgateway)(Sub(d)
                                                 d.txtGateway.Text = "GW-BADPORT"
                                                 d.txtIp.Text = "127.0.0.3"
                                                 d.txtPort.Text = "-"
                                                 d.txtRefresh.Text = "1"
                                                 portMessages = MessagesOnPress(d.btnAdd)
                                             End Sub)
            Act(list, 0, "Add")
        End Using
        Assert.True(portMessages > 0)

        ' Edit must open the dialog with the stored values, checked through the ip. Only the name
        ' is changed.
        Using New DialogDriver(Of Pgateway)(Sub(d)
                                                 Assert.Equal("127.0.0.1", d.txtIp.Text)
                                                 d.txtGateway.Text = "GW-RENAMED"
                                                 Press(d.btnAdd)
                                             End Sub)
            Act(list, g, "Edit")
        End Using
        Assert.Equal("GW-RENAMED", New Gsql().FetchById(g)("g_name"))
        Assert.NotNull(GatewayDB.GetGate("GW-RENAMED"))

        ' The copy polls a device that this test plays at 127.0.0.2.
        Dim device As New Net.Sockets.TcpListener(Net.IPAddress.Parse("127.0.0.2"), env.ModbusPort)
        device.Start()
        Using New DialogDriver(Of Pgateway)(FillGateway("GW-COPY", "127.0.0.2"))
            Act(list, g, "Copy")
        End Using
        ' Blocks the test until the copied gateway's poller connects.
        Dim link = device.AcceptTcpClient()
        Dim grid = CType(GetPrivate(list, "Grid"), DataGridView)
        ' Two rows: the renamed original and its copy.
        Assert.Equal(2, grid.Rows.Count)

        ' A gateway that a station still uses is refused, and the refusal is shown.
        Dim dt = New Dtsql().Add("PUMP")
        ' Hangs a station on gateway g, which makes g a gateway in use.
        Call New Ssql().Add(g, dt, "GWST", "Station", 1, 0)
        Using answers As New DialogAnswerer(DialogResult.Yes)
            Act(list, g, "Delete")
            ' Two modal windows are expected, the Yes confirmation and then the notice of the
            ' refusal.
            Assert.Equal(2, answers.Answered)
        End Using
        Assert.Equal(2, grid.Rows.Count)
        Using New DialogAnswerer(DialogResult.Yes)
            ' The second row is the copy, which no station uses, so this delete goes through.
            Act(list, CInt(grid.Rows(1).Cells("g_id").Value), "Delete")
        End Using
        Assert.Equal(1, grid.Rows.Count)
        ' The deleted gateway leaves the live engine and its poller lets go of the device.
        Assert.Null(GatewayDB.GetGate("GW-COPY"))
        ' Read returns 0 only once the poller closes its end. The five-second timeout makes a link
        ' still held open throw rather than hang the test.
        link.ReceiveTimeout = 5000
        Assert.Equal(0, link.GetStream().Read(New Byte(0) {}, 0, 1))
        link.Close()
        device.Stop()
        list.FindForm().Close()
    End Sub

    <Fact>
    Public Sub Station_type_list_adds_and_edits_and_an_empty_name_is_refused()
        Dim list = Show(New ucDeviceType())
        Using New DialogDriver(Of pDeviceType)(Sub(d)
                                                    d.txtDeviceName.Text = "PUMP"
                                                    Press(d.btnAdd)
                                                End Sub)
            Act(list, 0, "Add")
        End Using
        ' The only station type row, because the tables were cleared.
        Dim id = CInt(New Dtsql().FetchAll().Rows(0)("dt_id"))
        Assert.Equal("PUMP", New Dtsql().FetchById(id)("dt_name"))

        Using New DialogDriver(Of pDeviceType)(Sub(d)
                                                    d.txtDeviceName.Text = "BLOWER"
                                                    Press(d.btnAdd)
                                                End Sub)
            Act(list, id, "Edit")
        End Using
        Assert.Equal("BLOWER", New Dtsql().FetchById(id)("dt_name"))

        ' A blank name must be refused. The driver finds the same dialog still open on a later
        ' tick, sets StayedOpen and cancels it.
        Using driver As New DialogDriver(Of pDeviceType)(Sub(d)
                                                              d.txtDeviceName.Text = " "
                                                              Press(d.btnAdd)
                                                          End Sub)
            Act(list, 0, "Add")
            Assert.True(driver.StayedOpen)
        End Using
        ' The refused add left the single PUMP row as it was.
        Assert.Equal(1, New Dtsql().FetchAll().Rows.Count)
        Using New DialogAnswerer(DialogResult.Yes)
            Act(list, id, "Delete")
        End Using
        Assert.Equal(0, New Dtsql().FetchAll().Rows.Count)
        list.FindForm().Close()
    End Sub

    ''' <summary>
    ''' A gateway on the device stand-in and a station type with one parameter FLOW at register 0.
    ''' </summary>
    Private Function Configure(typeName As String, ByRef dt As Integer) As Integer
        Dim g = New Gsql().Add("GW-" & typeName, "127.0.0.1", env.ModbusPort, 1)
        dt = New Dtsql().Add(typeName)
        Dim pt = New Ptsql().Add(typeName & " flow", typeName & "FLOW")
        Call New Psql().Add(dt, 4, pt, "Flow", typeName & "FLOW", "INT16", 0, 1, 0)
        GatewayDB.CreateGate("GW-" & typeName, g, Nothing)
        DeviceTaskManager.StartDeviceTask(g)
        Return g
    End Function

    <Fact>
    Public Sub Station_list_adds_a_station_whose_tags_are_polled_and_copies_it()
        env.SetRegisters("4 holding 0 77", "5 holding 0 88")
        Dim dt As Integer
        Dim g = Configure("STL", dt)
        Dim list = Show(New ucStationList())
        Using New DialogDriver(Of pStation)(Sub(d)
                                                 d.txtDeviceName.Text = "ST4"
                                                 d.txtDeviceDis.Text = "Station four"
                                                 d.txtAddress.Text = "4"
                                                 ' The combos are set by id rather than by picking a
                                                 ' visible item.
                                                 d.Cb_Gateway.Set_g_id = g
                                                 d.Cb_DeviceType.Set_dt_id = dt
                                                 Press(d.btnAdd)
                                             End Sub)
            Act(list, 0, "Add")
        End Using
        Dim s = CInt(New Ssql().FetchAll().Rows(0)("d_id"))
        Assert.Equal(s, DeviceDB.GetDevice("ST4").S_id)
        ' Live tags are keyed as station name, a dot and the parameter key. 77.0.Equals needs the
        ' tag value to be a boxed Double of 77.
        Assert.True(PumpUntil(Function() 77.0.Equals(TagDB.GetTagValue("ST4.STLFLOW"))))
        Assert.Contains(SysTagList.AsEnumerable(), Function(r) CStr(r("sys_tag")) = "ST4.STLFLOW")

        Using New DialogDriver(Of pStation)(Sub(d)
                                                 Assert.Equal("Station four", d.txtDeviceDis.Text)
                                                 d.txtDeviceName.Text = "ST5"
                                                 d.txtAddress.Text = "5"
                                                 Press(d.btnAdd)
                                             End Sub)
            ' Copy opens the dialog filled from ST4, as the description check shows; only the name
            ' and address change.
            Act(list, s, "Copy")
        End Using
        Assert.True(PumpUntil(Function() 88.0.Equals(TagDB.GetTagValue("ST5.STLFLOW"))))
        ' The copy keeps the station type, so dt now has two stations.
        Assert.Equal(2, New Ssql().FetchByDeviceTypeId(dt).Rows.Count)

        ' A deleted station's tags leave the live engine.
        Using New DialogAnswerer(DialogResult.Yes)
            ' The second station row; the asserts expect it to be ST5 while ST4's tag stays.
            Act(list, CInt(New Ssql().FetchAll().Rows(1)("d_id")), "Delete")
        End Using
        Assert.Null(TagDB.GetTag("ST5.STLFLOW"))
        Assert.NotNull(TagDB.GetTag("ST4.STLFLOW"))
        list.FindForm().Close()
    End Sub

    <Fact>
    Public Sub Parameter_type_list_renames_the_live_tags_with_a_new_key()
        env.SetRegisters("6 holding 0 5")
        Dim dt As Integer
        Dim g = Configure("PTL", dt)
        Call New Ssql().Add(g, dt, "ST6", "Station six", 6, 0)
        ' ST6 was written straight to the database, so the poller is asked to refresh to pick it
        ' up.
        DeviceTaskManager.RequestRefresh(g)
        Assert.True(PumpUntil(Function() 5.0.Equals(TagDB.GetTagValue("ST6.PTLFLOW"))))
        Dim pt = CInt(New Ptsql().FetchAll().Rows(0)("pt_id"))

        Dim list = Show(New ucParaType())
        Using New DialogDriver(Of pParaType)(Sub(d)
                                                  d.txtParaKey.Text = "PTLRATE"
                                                  Press(d.btnAdd)
                                              End Sub)
            ' Only the key changes. The live tag is renamed in place, so its last value 5 is there
            ' at once, without pumping.
            Act(list, pt, "Edit")
        End Using
        Assert.Equal("PTLRATE", New Ptsql().FetchById(pt)("pt_key"))
        Assert.Null(TagDB.GetTag("ST6.PTLFLOW"))
        Assert.Equal(5.0, TagDB.GetTagValue("ST6.PTLRATE"))

        Using New DialogDriver(Of pParaType)(Sub(d)
                                                  d.txtParaName.Text = "Pressure"
                                                  d.txtParaKey.Text = "PTLPRES"
                                                  Press(d.btnAdd)
                                              End Sub)
            Act(list, 0, "Add")
        End Using
        Assert.Equal(2, New Ptsql().FetchAll().Rows.Count)
        Assert.Contains(New Ptsql().FetchAll().AsEnumerable(), Function(r) CStr(r("pt_key")) = "PTLPRES")
        list.FindForm().Close()
    End Sub

    <Fact>
    Public Sub Station_parameter_list_creates_the_tag_on_each_station_of_the_type()
        ' With a factor of 0.5 and an addition of 0, register values 300 and 400 become tag values
        ' 150 and 200 for ST7 and ST8.
        env.SetRegisters("7 holding 3 300", "8 holding 3 400")
        Dim dt As Integer
        Dim g = Configure("SPL", dt)
        Call New Ssql().Add(g, dt, "ST7", "Station seven", 7, 0)
        Call New Ssql().Add(g, dt, "ST8", "Station eight", 8, 0)
        Dim pt = New Ptsql().Add("Level", "SPLLEVEL")

        Dim list = Show(New ucStationPara())
        Using New DialogDriver(Of pParameter)(Sub(d)
                                                   d.Cb_DeviceType.Set_dt_id = dt
                                                   d.Cb_ParaName.Set_pt_id = pt
                                                   d.Cb_ModbusDataFormat.Set_format_id = 1
                                                   d.Cb_ModbusRegType.SetRegisterCode(4)
                                                   d.txtRegAddress.Text = "3"
                                                   d.txtMulFactor.Text = "0.5"
                                                   d.txtAdditionFactor.Text = "0"
                                                   Press(d.btnAdd)
                                               End Sub)
            Act(list, 0, "Add")
        End Using
        Dim p = New Psql().FetchBySystemPara(pt).Rows(0)
        Assert.Equal("INT16", p("p_type"))
        Assert.True(PumpUntil(Function() 150.0.Equals(TagDB.GetTagValue("ST7.SPLLEVEL")) AndAlso 200.0.Equals(TagDB.GetTagValue("ST8.SPLLEVEL"))))

        ' Editing keeps the row and refreshes polling: a new factor scales the next reads.
        Using New DialogDriver(Of pParameter)(Sub(d)
                                                   Assert.Equal("3", d.txtRegAddress.Text)
                                                   d.txtMulFactor.Text = "2"
                                                   Press(d.btnAdd)
                                               End Sub)
            Act(list, CInt(p("p_id")), "Edit")
        End Using
        ' With the factor at 2, ST7's 300 now reads 600.
        Assert.True(PumpUntil(Function() 600.0.Equals(TagDB.GetTagValue("ST7.SPLLEVEL"))))

        ' An address that is not a number is refused with a message.
        Dim addressMessages As Integer
        ' A non-numeric address raises a message, and the dialog left open is cancelled by the
        ' driver.
        Using New DialogDriver(Of pParameter)(Sub(d)
                                                   d.txtRegAddress.Text = "-"
                                                   addressMessages = MessagesOnPress(d.btnAdd)
                                               End Sub)
            Act(list, CInt(p("p_id")), "Edit")
        End Using
        Assert.True(addressMessages > 0)
        Using New DialogAnswerer(DialogResult.Yes)
            Act(list, CInt(p("p_id")), "Delete")
        End Using
        ' Deleting the station parameter removes its row and the tag on both stations of the type.
        Assert.Equal(0, New Psql().FetchBySystemPara(pt).Rows.Count)
        Assert.Null(TagDB.GetTag("ST7.SPLLEVEL"))
        Assert.Null(TagDB.GetTag("ST8.SPLLEVEL"))
        list.FindForm().Close()
    End Sub
End Class
