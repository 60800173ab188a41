Imports System.IO

Public Class DebugScreen
    ' Public field to set the screen name before the form is loaded
    Public loadScreenName As String = ""

    Private _isNavigating As Boolean = False

    ''' <summary>
    ''' Form load: register services, load the start screen, subscribe to navigation requests.
    ''' </summary>
    Private Async Sub DebugScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ObjectFactory.RegisterDefaults()

        Dim targetScreen As String = If(
        String.IsNullOrWhiteSpace(loadScreenName),
        AppSettingsManager.GetValue(Of String)("HomeScreen", ""),
        loadScreenName)
        If Not String.IsNullOrWhiteSpace(targetScreen) Then
            Await LoadScreenAsync(targetScreen)
        End If

        ' Subscribed only after the start screen has loaded, so requests raised during that load
        ' are not received.
        AddHandler RuntimeServices.NavigateRequested, AddressOf OnNavigateRequested

    End Sub

    Private Sub DebugScreen_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler RuntimeServices.NavigateRequested, AddressOf OnNavigateRequested
    End Sub

    Private Async Sub OnNavigateRequested(screenName As String)
        ' A request that arrives while another screen is loading is dropped, not queued.
        If _isNavigating Then Return
        _isNavigating = True
        Try
            Await LoadScreenAsync(screenName)
        Finally
            _isNavigating = False
        End Try
    End Sub

    ''' <summary>
    ''' Loads a screen from disk asynchronously, then hands it to the runtime canvas.
    ''' JSON parsing runs on a background thread. Runtime setup runs on the UI thread.
    ''' </summary>
    Public Async Function LoadScreenAsync(screenName As String) As Task
        Dim screenPath As String = Path.Combine(SharedGlobals.ScreensFolder, screenName & ".json")

        ' A missing file returns without a message, and the current screen stays shown.
        If Not File.Exists(screenPath) Then Return

        Me.Cursor = Cursors.WaitCursor

        Try
            ' Parsing runs off the UI thread, and the await resumes on it before RC is touched.
            Dim s As ScadaScreen = Await Task.Run(Function() ScadaFileHelper.LoadScreen(screenName))

            Await RC.LoadScreenAsync(s)
        Finally
            Me.Cursor = Cursors.Default
        End Try
        Debug.WriteLine("═══ Runtime READY ═══")

    End Function

End Class
