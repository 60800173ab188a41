' Drives a screen designer window. On load it registers object types, fills the toolbox from the
' factory's type names and the screen list from the .json files in the shared screens folder, then
' prepares the canvas and the zoom controls. Toolbox double-clicks add objects to the canvas's
' current screen. The screen-list actions open, create, rename, delete or save screens through the
' file helper; when one swaps in a screen, it also gives the canvas a fresh undo manager and a
' first snapshot, resets zoom and clears selection. The property grid shows the single selected
' object or falls back to the screen, and its edits feed back into canvas size, redraw and undo.
Imports System.IO

Public Class DesignerForm

    Private Sub DesignerForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            ' Register all known object types before populating toolbox
            ObjectFactory.RegisterDefaults()

            ' Populate the toolbox
            PopulateToolbox()
            ' Also creates the screens folder if it is missing, so the list is empty rather than
            ' failing on first run.
            PopulateScreenList()

            ' Ensure CurrentScreen is initialized
            If DCanvas.CurrentScreen Is Nothing Then
                ' A fallback screen so that handlers which read CurrentScreen have one before any
                ' screen is opened or created.
                DCanvas.CurrentScreen = New ScadaScreen With {.Name = "Screen1"}
            End If

            ' Ensure DCanvas is set to DoubleBuffered
            DCanvas.GetType().GetProperty("DoubleBuffered", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(DCanvas, True, Nothing)

            ' Subscribed after CurrentScreen is set, so the fallback to screen properties in
            ' DCanvas_ObjectSelected has a screen.
            AddHandler DCanvas.ObjectSelected, AddressOf DCanvas_ObjectSelected

            ' Setting the combo's SelectedIndex here raises SelectedIndexChanged, which zooms the
            ' canvas to 1.0. UpdateZoomDisplay then syncs the combo and status with the canvas's
            ' factor.
            PopulateZoomComboBox()
            UpdateZoomDisplay()

            TSStatusLabel.Text = "Welcome to Scada"
        Catch ex As Exception
            ' Any exception above skips the remaining steps. For example, a failed registration
            ' leaves the toolbox empty and the ObjectSelected handler unsubscribed.
            TSStatusLabel.Text = "Error While Loading"
        End Try

    End Sub

    ''' <summary>
    ''' Items are "N%" strings that TscbZoom_SelectedIndexChanged parses back into a factor. Index 3
    ''' is "100%".
    ''' </summary>
    Private Sub PopulateZoomComboBox()
        Try
            tscbZoom.Items.Clear()
            tscbZoom.Items.Add("25%")
            tscbZoom.Items.Add("50%")
            tscbZoom.Items.Add("75%")
            tscbZoom.Items.Add("100%")
            tscbZoom.Items.Add("125%")
            tscbZoom.Items.Add("150%")
            tscbZoom.Items.Add("200%")
            tscbZoom.Items.Add("300%")
            tscbZoom.Items.Add("400%")
            tscbZoom.SelectedIndex = 3 ' Default to 100%
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UpdateZoomDisplay()
        Try
            ' CInt rounds the scaled factor. A factor of 1.25 gives "125%", which is in the list
            ' at index 4; a factor of 1.1 gives "110%", which is not, so only the text is shown.
            Dim zoomPercent As Integer = CInt(DCanvas.ZoomFactor * 100)
            Dim zoomText As String = $"{zoomPercent}%"

            ' Update combo box if exists in list
            Dim index As Integer = tscbZoom.Items.IndexOf(zoomText)
            If index >= 0 Then
                ' When the index actually changes, this raises SelectedIndexChanged, so the canvas
                ' is zoomed again to the percentage parsed from the item.
                tscbZoom.SelectedIndex = index
            Else
                ' Just show the text if not in list
                tscbZoom.Text = zoomText
            End If

            ' This status is set directly rather than through SetStatus, so it is not cleared
            ' after three seconds.
            TSStatusLabel.Text = $"Zoom: {zoomText}"
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TsbZoomIn_Click(sender As Object, e As EventArgs) Handles tsbZoomIn.Click
        Try
            ' The step size is decided by the canvas. UpdateZoomDisplay then reflects whatever
            ' factor results.
            DCanvas.ZoomIn()
            UpdateZoomDisplay()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TsbZoomOut_Click(sender As Object, e As EventArgs) Handles tsbZoomOut.Click
        Try
            DCanvas.ZoomOut()
            UpdateZoomDisplay()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TscbZoom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tscbZoom.SelectedIndexChanged
        Try
            If tscbZoom.SelectedItem Is Nothing Then Return

            Dim selectedValue As String = tscbZoom.SelectedItem.ToString()
            ' "150%" becomes 150 and then a factor of 1.5. Text that does not parse throws and is
            ' swallowed, leaving the zoom unchanged.
            Dim percentValue As Integer = Integer.Parse(selectedValue.Replace("%", ""))
            Dim zoomFactor As Single = percentValue / 100.0F

            DCanvas.ZoomTo(zoomFactor)
            TSStatusLabel.Text = $"Zoom: {selectedValue}"
        Catch ex As Exception

        End Try
    End Sub

    Private Sub PopulateToolbox()
        Try
            lstToolbox.Items.Clear()

            ' Add each type registered in ObjectFactory
            For Each typeName As String In ObjectFactory.KnownTypes().OrderBy(Function(t) t)
                lstToolbox.Items.Add(typeName)
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub PopulateScreenList()
        Try
            ' Make sure Screens folder exists
            If Not Directory.Exists(SharedGlobals.ScreensFolder) Then
                Directory.CreateDirectory(SharedGlobals.ScreensFolder)
            End If

            lstScreens.Items.Clear()

            ' Find all .json files
            Dim screenFiles() As String = Directory.GetFiles(SharedGlobals.ScreensFolder, "*.json")

            For Each screenFile In screenFiles
                Dim screenName As String = Path.GetFileNameWithoutExtension(screenFile)
                lstScreens.Items.Add(screenName)
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Raised by the canvas. With exactly one object selected, that object becomes SelectedObject
    ''' and is shown. With zero or several selected, the grid shows the existing SelectedObject if
    ''' there is one, otherwise the screen itself.
    ''' </summary>
    Private Sub DCanvas_ObjectSelected()
        Try
            If DCanvas.SelectedObjects.Count = 1 Then
                DCanvas.SelectedObject = DCanvas.SelectedObjects(0)

                propShape.SelectedObject = DCanvas.SelectedObject
            Else
                If DCanvas.SelectedObject IsNot Nothing Then
                    propShape.SelectedObject = DCanvas.SelectedObject
                Else
                    propShape.SelectedObject = DCanvas.CurrentScreen
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        Try
            ' The canvas gets first refusal on keys only while it has focus. Returning True stops
            ' any further handling of the key.
            If DCanvas.Focused Then
                If DCanvas.HandleKey(keyData) Then
                    Return True
                End If
            End If

            Select Case keyData
                Case Keys.Control Or Keys.S
                    If DCanvas.CurrentScreen IsNot Nothing Then
                        ScadaFileHelper.SaveScreen(DCanvas.CurrentScreen, SharedGlobals.ScreensFolder)
                        ' Add to list if not already there
                        If Not lstScreens.Items.Contains(DCanvas.CurrentScreen.Name) Then
                            lstScreens.Items.Add(DCanvas.CurrentScreen.Name)
                        End If

                        Call SetStatus($"Screen '{DCanvas.CurrentScreen.Name}' saved", True)
                    End If
                    ' Ctrl+S is consumed even when there is no current screen, so it never reaches
                    ' the base handler.
                    Return True
            End Select
        Catch ex As Exception
            ' On failure the key falls through to the base handler below.
            Call SetStatus("Command failed", True)
        End Try

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub lstToolbox_DoubleClick(sender As Object, e As EventArgs) Handles lstToolbox.DoubleClick
        Try
            If lstToolbox.SelectedItem Is Nothing Then Return

            Dim selectedType As String = lstToolbox.SelectedItem.ToString()
            ' Create may return Nothing for a name it cannot build, in which case nothing is
            ' added.
            Dim newObject = ObjectFactory.Create(selectedType)

            If newObject IsNot Nothing Then
                ' Set its new location to an offset near origin
                newObject.X = 50
                newObject.Y = 50
                ' One more than the current object count, e.g. 4 when the screen already holds 3
                ' objects.
                newObject.ZOrder = DCanvas.CurrentScreen.Objects.Count + 1
                ' Add to current screen
                DCanvas.CurrentScreen.Objects.Add(newObject)
                ' The snapshot is taken after the add so undo can step back to the screen without
                ' the new object.
                DCanvas.SaveSnapshot()
                ' Redraw
                DCanvas.Invalidate()

                Call SetStatus(selectedType & " Object Added", True)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the chosen screen or, if its file is gone, starts an empty one of that name.
    ''' </summary>
    Private Sub lstScreens_DoubleClick(sender As Object, e As EventArgs) Handles lstScreens.DoubleClick
        Try
            If lstScreens.SelectedItem Is Nothing Then Return

            Dim selectedScreen As String = lstScreens.SelectedItem.ToString()

            Dim searchPath As String = Path.Combine(SharedGlobals.ScreensFolder, $"{selectedScreen}.json")

            If File.Exists(searchPath) Then
                ' Try to load the screen
                DCanvas.CurrentScreen = ScadaFileHelper.LoadScreen(selectedScreen)
                ' A new undo manager stops undo from stepping back into the previous screen. The
                ' snapshot that follows records the loaded screen as the baseline state.
                DCanvas.UndoMgr = New UndoManager()
                DCanvas.SaveSnapshot()

                DCanvas.ZoomReset()

                UpdateZoomDisplay()

                ' Update the canvas size to match the new screen
                DCanvas.UpdateCanvasSize()

                ' Reset selection and tools
                DCanvas.SelectedObject = Nothing
                DCanvas.SelectedObjects.Clear()
                propShape.SelectedObject = Nothing

                ' Sizes the canvas control to the screen's own Width and Height after
                ' UpdateCanvasSize has run.
                DCanvas.Width = DCanvas.CurrentScreen.Width
                DCanvas.Height = DCanvas.CurrentScreen.Height
                DCanvas.Invalidate()

                Call SetStatus($"{selectedScreen} Screen Opened", True)
            Else
                ' The file disappeared after the list was built. An empty screen with the same
                ' name is created in memory only and is not written to disk.
                DCanvas.CurrentScreen = New ScadaScreen With {.Name = selectedScreen}
                DCanvas.UndoMgr = New UndoManager()
                DCanvas.SaveSnapshot()
                DCanvas.ZoomReset()
                UpdateZoomDisplay()
                DCanvas.SelectedObject = Nothing
                DCanvas.SelectedObjects.Clear()
                propShape.SelectedObject = Nothing

                ' Update the canvas size to match the new screen
                DCanvas.UpdateCanvasSize()

                DCanvas.Invalidate()

                Call SetStatus($"{selectedScreen} Error Screen Doesn't Exist ", True)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Does the same save as Ctrl+S. On error the status shows the exception message and, with
    ''' autoClear False, stays until the next status.
    ''' </summary>
    Private Sub TsbSave_Click(sender As Object, e As EventArgs) Handles tsbSave.Click
        Try
            If DCanvas.CurrentScreen IsNot Nothing Then
                ScadaFileHelper.SaveScreen(DCanvas.CurrentScreen, SharedGlobals.ScreensFolder)
                ' Add to list if not already there
                If Not lstScreens.Items.Contains(DCanvas.CurrentScreen.Name) Then
                    lstScreens.Items.Add(DCanvas.CurrentScreen.Name)
                End If

                Call SetStatus($"{DCanvas.CurrentScreen.Name}Screen Saved", True)
            End If
        Catch ex As Exception
            Call SetStatus($"Error While Saving: {ex.Message}", False)

        End Try
    End Sub

    Private Sub TsbNew_Click(sender As Object, e As EventArgs) Handles tsbNew.Click
        Try
            ' Starting from 0 makes the first candidate "Screen1".
            Dim newScreenName As String = GetFreeScreenName(0)

            DCanvas.CurrentScreen = New ScadaScreen With {.Name = newScreenName}
            DCanvas.UndoMgr = New UndoManager()
            DCanvas.SaveSnapshot()
            DCanvas.SelectedObject = Nothing
            DCanvas.SelectedObjects.Clear()
            propShape.SelectedObject = Nothing

            DCanvas.ZoomReset()
            UpdateZoomDisplay()

            ' Update the canvas size to match the new screen
            DCanvas.UpdateCanvasSize()

            ' Saved at once so the file exists and the next GetFreeScreenName call skips this name.
            ScadaFileHelper.SaveScreen(DCanvas.CurrentScreen, SharedGlobals.ScreensFolder)
            ' Added without a Contains check, because the name was chosen so that no file, and so
            ' no listed screen, already has it.
            lstScreens.Items.Add(newScreenName)

            DCanvas.Invalidate()

            Call SetStatus($"{newScreenName}Screen Created", True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Recursive: countId 0 tests "Screen1", and each existing file moves on to the next number. If
    ''' Screen1 and Screen2 exist, the result is "Screen3". Returns Nothing if any check throws.
    ''' </summary>
    Private Function GetFreeScreenName(ByVal countId As Integer) As String
        Try
            Dim newScreenName As String = $"Screen{countId + 1}"

            Dim searchPath As String = Path.Combine(SharedGlobals.ScreensFolder, $"{newScreenName}.json")

            If File.Exists(searchPath) Then
                newScreenName = GetFreeScreenName(countId + 1)
            End If
            Return newScreenName
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Sub DesignerForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Asked on every close request. Answering No sets Cancel, which keeps the form open.
            Dim answer As DialogResult = MessageBox.Show("Do you really want to close?", "Confirm Close", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If answer = DialogResult.No Then
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Follows the same load sequence as the list double-click, but does nothing when the file is
    ''' missing.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click, tsbOpen.Click
        Try
            If lstScreens.SelectedItem Is Nothing Then Return

            Dim selectedScreen As String = lstScreens.SelectedItem.ToString()

            Dim searchPath As String = Path.Combine(SharedGlobals.ScreensFolder, $"{selectedScreen}.json")

            If File.Exists(searchPath) Then
                DCanvas.CurrentScreen = ScadaFileHelper.LoadScreen(selectedScreen)
                DCanvas.UndoMgr = New UndoManager()
                DCanvas.SaveSnapshot()

                DCanvas.ZoomReset()
                UpdateZoomDisplay()

                ' Update the canvas size to match the new screen
                DCanvas.UpdateCanvasSize()

                ' Reset selection and tools
                DCanvas.SelectedObject = Nothing
                DCanvas.SelectedObjects.Clear()
                propShape.SelectedObject = Nothing

                DCanvas.Invalidate()

                Call SetStatus($"{selectedScreen} Screen Opened", True)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RenameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenameToolStripMenuItem.Click
        Try
            If lstScreens.SelectedItem Is Nothing Then Return

            ' Saves the screen open on the canvas, which need not be the selected one, so its
            ' unsaved edits persist before any files change.
            Call ScadaFileHelper.SaveScreen(DCanvas.CurrentScreen, SharedGlobals.ScreensFolder)

            Dim oldName As String = lstScreens.SelectedItem.ToString()
            ' InputBox returns an empty string on Cancel, so both Cancel and a blank name end at
            ' the next check.
            Dim newName As String = InputBox("Enter new screen name:", "Rename Screen", oldName).Trim()

            If newName = "" OrElse newName = oldName Then Return

            ScadaFileHelper.RenameScreen(oldName, newName, SharedGlobals.ScreensFolder)
            ' Rebuilding the list from the folder picks up the renamed file.
            PopulateScreenList()
            ' PopulateScreenList clears the list, so the renamed screen is selected again to
            ' be opened.
            lstScreens.SelectedItem = newName
            ' Calls the double-click handler directly so the renamed screen is opened through the
            ' same path.
            lstScreens_DoubleClick(lstScreens, EventArgs.Empty)

            Call SetStatus($"{oldName} Screen Renamed to {newName}", True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then removes the selected screen's file.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click
        Try
            If lstScreens.SelectedItem Is Nothing Then Return

            Dim screenName As String = lstScreens.SelectedItem.ToString()

            If MessageBox.Show($"Delete screen '{screenName}'?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                Dim screenPath = Path.Combine(SharedGlobals.ScreensFolder, $"{screenName}.json")
                ' Only the file is removed and the list rebuilt. The canvas's current screen is
                ' left as it is, even if it is the deleted one.
                If File.Exists(screenPath) Then File.Delete(screenPath)
                PopulateScreenList()

                Call SetStatus($"{screenName} Screen Deleted", True)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetAsHomeScreenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetAsHomeScreenToolStripMenuItem.Click
        Try
            If lstScreens.SelectedItem Is Nothing Then Return

            Dim selectedScreen As String = lstScreens.SelectedItem.ToString()
            ' Stores the screen name under the "HomeScreen" key through the settings manager.
            AppSettingsManager.SetValue("HomeScreen", selectedScreen)
            MessageBox.Show($"{selectedScreen} set as Home Screen.", "Home Screen", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Call SetStatus($"{selectedScreen} Screen Set As Default Home", True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub PropShape_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles propShape.PropertyValueChanged
        Try
            ' Only edits made while the screen itself is in the grid resize the canvas control. A
            ' Width or Height change copies the new value across.
            If propShape.SelectedObject Is DCanvas.CurrentScreen Then

                Select Case e.ChangedItem.PropertyDescriptor.Name

                    Case "Width"
                        DCanvas.Width = DCanvas.CurrentScreen.Width

                    Case "Height"
                        DCanvas.Height = DCanvas.CurrentScreen.Height

                End Select

            End If

            DCanvas.Invalidate()
            ' Every grid edit, on an object or on the screen, redraws and records an undo
            ' snapshot.
            DCanvas.SaveSnapshot()
        Catch ex As Exception

        End Try
    End Sub

#Region "Control Actions"

    ''' <summary>
    ''' Async Sub, so callers do not wait. Each call with autoClear resets the label to "Ready"
    ''' three seconds later whatever was shown since: if message A is followed by B two seconds
    ''' later, B is replaced after one second. The await resumes on the UI thread, so the label
    ''' update is made there.
    ''' </summary>
    Private Async Sub SetStatus(message As String, Optional autoClear As Boolean = True)
        Try
            TSStatusLabel.Text = message

            If autoClear Then
                Await Task.Delay(3000) ' wait 3 seconds
                TSStatusLabel.Text = "Ready"
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

    Private Async Sub TsbRun_Click(sender As Object, e As EventArgs) Handles tsbRun.Click
        Try
            ' At most one DebugScreen is reused: it is found among the open forms rather than kept
            ' in a field.
            Dim openDebug As DebugScreen = Application.OpenForms.OfType(Of DebugScreen)().FirstOrDefault()

            If openDebug Is Nothing Then
                openDebug = New DebugScreen

                ' A new DebugScreen gets the screen name before Show, so it has the name when it
                ' starts.
                openDebug.loadScreenName = DCanvas.CurrentScreen.Name

                openDebug.Show()


            Else
                openDebug.Activate()
                ' An already open DebugScreen is brought to the front and told to load the current
                ' screen by name.
                Await openDebug.LoadScreenAsync(DCanvas.CurrentScreen.Name)

            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
