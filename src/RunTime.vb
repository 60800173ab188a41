' Runs the live display window: on load it registers default objects, shows an initial screen in
' the canvas `rc`, subscribes to navigation and popup requests, builds in-memory tags, devices and
' gateways from the database, then starts a 100 ms timer. Each tick collects changed tags,
' gateways and devices and passes them to `rc` only when at least one list is non-empty. Every
' screen change goes through `LoadScreenAsync`, which reads `<name>.json` off the UI thread. The
' initial screen is loaded before `StartTagEngine` creates any tags.
Imports System.IO
Public Class RunTime
    ''' <summary>
    ''' When this is blank or whitespace, `RunTime_Load` uses the `HomeScreen` setting instead.
    ''' </summary>
    Public loadScreenName As String = ""
    ''' <summary>
    ''' True while a navigation load is in flight; requests arriving meanwhile are dropped, not
    ''' queued.
    ''' </summary>
    Private _isNavigating As Boolean = False

    Private WithEvents UpdateTimer As New Timer()

    Private Sub StartTagEngine()
        Try
            Dim dbManager As New DatabaseManager()
            Dim tag As New TagSql()
            ' Each row yields a tag named by `sys_tag` with value 0 and a device with status
            ' "Initializing". A non-numeric `d_id` makes `Integer.Parse` throw, which jumps to the
            ' catch and skips all later rows, gateways and services.
            SysTagList = tag.FetchAllTags()
            For Each row As DataRow In SysTagList.Rows
                Dim Id As Integer = Integer.Parse(row("d_id"))
                Dim name As String = row("d_name").ToString().Trim
                Dim sysTag As String = row("sys_tag").ToString().Trim
                TagDB.CreateTag(sysTag, 0)
                DeviceDB.CreateDevice(name, Id, "Initializing")
            Next
            Dim g As New Gsql()
            Dim results As DataTable = g.FetchAll()

            ' Iterate through the DataTable
            For Each row As DataRow In results.Rows
                Dim id As Integer = CInt(row("g_id"))
                Dim name As String = row("g_name").ToString()

                GatewayDB.CreateGate(name, id, "Initializing")

                ' Each gateway gets its device task started right after it is registered, keyed by
                ' `g_id`.
                DeviceTaskManager.StartDeviceTask(id)

                Console.WriteLine($"ID: {id}, Name: {name}")
            Next
            ' These `TODAY.*` tags are created with value 0 after the database tags.
            TagDB.CreateTag("TODAY.SEC", 0)
            TagDB.CreateTag("TODAY.MIN", 0)
            TagDB.CreateTag("TODAY.HOUR", 0)
            TagDB.CreateTag("TODAY.DAY", 0)
            TagDB.CreateTag("TODAY.MONTH", 0)
            TagDB.CreateTag("TODAY.YEAR", 0)
            TagDB.CreateTag("TODAY.DATE", 0)
            TagDB.CreateTag("TODAY.TIME", 0)
            TagDB.CreateTag("TODAY.DATETIME", 0)

            ' Both services start only if everything above succeeded.
            DbScheduler.Start()
            EmailTask.Start()
        Catch ex As Exception
            MsgBox("Error While Loading the Get Scada " & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub UpdateTimer_Tick(sender As Object, e As EventArgs) Handles UpdateTimer.Tick
        Try
            Dim changedTags = TagDB.GetChangedTags()
            Dim changedGates = GatewayDB.GetChangedGates()
            Dim changedDevices = DeviceDB.GetChangedDevices()
            ' All three change lists are fetched every tick, and `rc` is called only when some
            ' list has entries.
            If changedTags.Count > 0 OrElse changedGates.Count > 0 OrElse changedDevices.Count > 0 Then rc.UpdateTags(changedTags, changedGates, changedDevices)
        Catch ex As Exception
            Debug.WriteLine($"Timer update error: {ex.Message}")
        End Try
    End Sub
    Private Sub RunTime_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            UpdateTimer.Stop()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub RefreshGraphics()
        Try
            Dim screenName = ""
            ' If `CurrentScreen` is Nothing or unnamed, this falls back to `HomeScreen`; an empty
            ' result does nothing. The reload still goes through the `_isNavigating` guard.
            If rc.CurrentScreen?.Name IsNot Nothing AndAlso rc.CurrentScreen.Name <> "" Then
                screenName = rc.CurrentScreen.Name
            Else
                screenName = AppSettingsManager.GetValue(Of String)("HomeScreen", "")
            End If
            If screenName <> "" Then
                OnNavigateRequested(screenName)
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub OnPopUpRequested(PopUpName As String)
        Try
            ' The device lookup comes first and the gateway lookup is the fallback. The trimmed
            ' name is used for lookup, while the untrimmed name goes to the form. Gateway popups
            ' leave `DeviceId` unset, and a name matching neither opens nothing.
            Dim device = DeviceDB.GetDevice(PopUpName.Trim())
            If device IsNot Nothing Then
                Dim form As New pFpStation()
                form.DeviceName = PopUpName
                form.DeviceId = device.S_id
                form.Owner = Me
                form.TopMost = True
                form.Show()
            Else
                Dim gate = GatewayDB.GetGate(PopUpName.Trim())
                If gate IsNot Nothing Then
                    Dim form As New pFpStation()
                    form.DeviceName = PopUpName
                    form.Owner = Me
                    form.TopMost = True
                    form.Show()
                End If

            End If

        Catch ex As Exception
            Console.WriteLine("Popup failed: " & ex.Message)
        End Try
    End Sub

    Private Async Sub RunTime_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ObjectFactory.RegisterDefaults()
            ' Attach refresh handler
            AddHandler LeftSider.RefreshGraphics, AddressOf RefreshGraphics

            ' Load initial screen
            Dim initialScreen As String = If(String.IsNullOrWhiteSpace(loadScreenName),
                                            AppSettingsManager.GetValue(Of String)("HomeScreen", ""),
                                            loadScreenName)

            ' A whitespace-only name skips the first load, leaving the canvas empty until a
            ' navigation request.
            If Not String.IsNullOrWhiteSpace(initialScreen) Then
                Await LoadScreenAsync(initialScreen)
            End If

            ' Start system services
            AddHandler RuntimeServices.NavigateRequested, AddressOf OnNavigateRequested
            ' These handlers are attached only after the initial screen has loaded.
            AddHandler RuntimeServices.PopupRequested, AddressOf OnPopUpRequested
            StartTagEngine()

            ' Configure timer with built-in ticker
            UpdateTimer.Interval = 100
            UpdateTimer.Start()


        Catch ex As Exception
            MessageBox.Show($"Critical startup error: {ex.Message}", "Error",
                          MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    Private Async Sub OnNavigateRequested(screenName As String)
        Try
            ' The check and set both run on the UI thread, so a second request during the awaited
            ' load sees True.
            If _isNavigating Then Exit Sub
            _isNavigating = True

            Try
                Await LoadScreenAsync(screenName)
            Finally
                ' `Finally` clears the flag even when the load throws, so navigation is never left
                ' blocked.
                _isNavigating = False
            End Try

        Catch ex As Exception
        End Try
    End Sub


    Public Async Function LoadScreenAsync(screenName As String) As Threading.Tasks.Task
        ' For example, "Main" resolves to `ScreensFolder\Main.json`; if no such file exists, the
        ' method returns without any change.
        Dim screenPath As String = Path.Combine(SharedGlobals.ScreensFolder, screenName & ".json")
        If File.Exists(screenPath) Then
            Try
                Me.Cursor = Cursors.WaitCursor

                ' Load from JSON
                Dim newScreen As ScadaScreen = Await Task.Run(Function() ScadaFileHelper.LoadScreen(screenName))
                ' Load into canvas
                Await rc.LoadScreenAsync(newScreen)
                Me.Cursor = Cursors.Default
                Debug.WriteLine("═══ Runtime READY ═══")

            Catch ex As Exception
                Console.WriteLine($"Screen {screenName} failed to load: {ex.Message}")
                ' The cursor is reset on failure too, so it doesn't stay as a wait cursor.
                Me.Cursor = Cursors.Default
            End Try

        End If
    End Function
End Class
