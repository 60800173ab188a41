Imports System.ComponentModel
Imports Newtonsoft.Json.Linq

''' <summary>
''' The screen designer (Startup with no switch): D1 to D6.
''' </summary>
Public Class DesignerTests

    ''' <summary>
    ''' Show raises the form's Load, and DoEvents works through pending messages, so the lists are
    ''' filled before the test reads them.
    ''' </summary>
    Private Shared Function OpenDesigner() As DesignerForm
        Dim f As New DesignerForm()
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Close runs inside a DialogAnswerer scope given DialogResult.Yes, so any dialog that closing
    ''' brings up gets an answer and the test does not hang.
    ''' </summary>
    Private Shared Sub Dismiss(f As Form)
        Using New DialogAnswerer(DialogResult.Yes)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Opening_lists_saved_screens_and_every_toolbox_type()
        ' The screen is saved before the designer opens, so it is already in the folder when the
        ' screen list is filled.
        ScadaFileHelper.SaveScreen(New ScadaScreen With {.Name = "ListedScreen"}, ScreensFolder)
        Dim f = OpenDesigner()
        ' Seven toolbox types, expected in alphabetical order.
        Assert.Equal({"Button", "Circle", "Gauge", "Group", "Line", "Rectangle", "Text"}, f.lstToolbox.Items.Cast(Of String)())
        Assert.Contains("ListedScreen", f.lstScreens.Items.Cast(Of String)())
        ' With nothing selected, the selection handler puts the screen itself in the property
        ' grid.
        CallPrivate(f, "DCanvas_ObjectSelected")
        Assert.Same(f.DCanvas.CurrentScreen, f.propShape.SelectedObject)
        Dismiss(f)
    End Sub

    <Fact>
    Public Sub New_screen_takes_each_toolbox_type_and_property_edits_are_saved()
        Dim f = OpenDesigner()
        ' A new screen is written to the screens folder straight away, under its own name with a
        ' .json extension.
        CallPrivate(f, "TsbNew_Click", f, EventArgs.Empty)
        Dim name = f.DCanvas.CurrentScreen.Name
        Assert.True(File.Exists(Path.Combine(ScreensFolder, name & ".json")))

        For Each toolName In f.lstToolbox.Items.Cast(Of String)().ToList()
            f.lstToolbox.SelectedItem = toolName
            ' Each double-click adds one object of the selected toolbox type to the current
            ' screen.
            CallPrivate(f, "lstToolbox_DoubleClick", f.lstToolbox, EventArgs.Empty)
        Next
        Dim objects = f.DCanvas.CurrentScreen.Objects
        Assert.Equal(7, objects.Count)
        ' The types are lower-cased and sorted, so the check does not depend on the order in which
        ' the objects were added.
        Assert.Equal({"button", "circle", "gauge", "group", "line", "rectangle", "text"}, objects.Select(Function(o) o.ObjectType.ToLower()).OrderBy(Function(t) t))

        ' A property edited in the grid, as the grid sets it, reaches the saved file.
        Dim text = objects.OfType(Of TextObject)().Single()
        f.DCanvas.SelectedObjects.Add(text)
        ' Adding to SelectedObjects alone does not update the grid; the test calls the selection
        ' handler to do that.
        CallPrivate(f, "DCanvas_ObjectSelected")
        Assert.Same(text, f.propShape.SelectedObject)
        ' Setting the values through TypeDescriptor goes through the property descriptors, the
        ' same path the PropertyGrid takes.
        TypeDescriptor.GetProperties(text)("ValueTag").SetValue(text, "P1.FLOW")
        TypeDescriptor.GetProperties(text)("ClickAction").SetValue(text, GraphicObject.ClickActionType.Navigation)
        ' Saving and then loading from disk shows the edited values reached the file, not just the
        ' object in memory.
        CallPrivate(f, "TsbSave_Click", f, EventArgs.Empty)
        Dim saved = ScadaFileHelper.LoadScreen(name).Objects.OfType(Of TextObject)().Single()
        Assert.Equal("P1.FLOW", saved.ValueTag)
        Assert.Equal(GraphicObject.ClickActionType.Navigation, saved.ClickAction)

        ' Each object added from the toolbox is an undo step of its own.
        f.DCanvas.HandleKey(Keys.Right)
        ' The first Ctrl+Z only undoes the arrow-key move, putting the text object back at X 50
        ' where the toolbox placed it.
        f.DCanvas.HandleKey(Keys.Control Or Keys.Z)
        Assert.Equal(50, f.DCanvas.CurrentScreen.Objects.OfType(Of TextObject)().Single().X)
        ' The second Ctrl+Z removes the text object, the last one added from the toolbox, leaving
        ' 6.
        f.DCanvas.HandleKey(Keys.Control Or Keys.Z)
        Assert.Equal(6, f.DCanvas.CurrentScreen.Objects.Count)
        Dismiss(f)
    End Sub

    <Fact>
    Public Sub Rubber_band_group_undo_redo_and_ungroup()
        Dim canvas As New DesignerCanvas()
        canvas.CurrentScreen.Objects.Add(New RectangleObject With {.X = 10, .Y = 10, .Width = 20, .Height = 20, .ZOrder = 1})
        canvas.CurrentScreen.Objects.Add(New CircleObject With {.X = 50, .Y = 10, .Radius = 10, .ZOrder = 2})
        canvas.CurrentScreen.Objects.Add(New RectangleObject With {.X = 300, .Y = 300, .Width = 20, .Height = 20, .ZOrder = 3})
        ' The snapshot records the three-object state as the undo baseline, which the later undo
        ' of the grouping returns to.
        canvas.SaveSnapshot()

        ' Band from (0,0) to (100,100) takes the two objects fully inside it.
        CallPrivate(canvas, "OnMouseDown", Click(0, 0))
        CallPrivate(canvas, "OnMouseMove", Click(100, 100))
        CallPrivate(canvas, "OnMouseUp", Click(100, 100))
        ' The rectangle (10 to 30) and the circle (50 to 70) lie inside the band from 0 to 100;
        ' the rectangle at 300 does not.
        Assert.Equal(2, canvas.SelectedObjects.Count)

        Assert.True(canvas.HandleKey(Keys.Control Or Keys.G))
        Dim grp = Assert.IsType(Of GroupObject)(canvas.SelectedObject)
        Assert.Equal(2, canvas.CurrentScreen.Objects.Count)
        ' The group's bounds run from the rectangle's left edge at 10 to the circle's right edge
        ' at 70, so X 10 and width 60, and from Y 10 to 30.
        Assert.Equal(New Rectangle(10, 10, 60, 20), grp.GetBounds())
        ' Children are stored relative to the group's origin, so the rectangle at (10,10) becomes
        ' (0,0).
        Assert.Equal(New Point(0, 0), New Point(grp.Children(0).X, grp.Children(0).Y))

        ' A pasted group keeps its click action.
        grp.ClickAction = GraphicObject.ClickActionType.Navigation
        grp.ClickTargetScreen = "Next"
        canvas.HandleKey(Keys.Control Or Keys.C)
        canvas.HandleKey(Keys.Control Or Keys.V)
        Dim pasted = canvas.SelectedObjects.Single()
        Assert.NotSame(grp, pasted)
        Assert.Equal(GraphicObject.ClickActionType.Navigation, pasted.ClickAction)
        Assert.Equal("Next", pasted.ClickTargetScreen)
        ' This undo removes only the pasted copy, so the next undo reaches the grouping itself.
        canvas.HandleKey(Keys.Control Or Keys.Z)

        canvas.HandleKey(Keys.Control Or Keys.Z)
        ' Undoing the grouping brings back the three separate objects, and the redo on the next
        ' line groups them again.
        Assert.Equal(3, canvas.CurrentScreen.Objects.Count)
        canvas.HandleKey(Keys.Control Or Keys.Y)
        Assert.Equal(2, canvas.CurrentScreen.Objects.Count)

        canvas.SelectedObject = canvas.CurrentScreen.Objects.OfType(Of GroupObject)().Single()
        canvas.HandleKey(Keys.Control Or Keys.U)
        Assert.Equal(3, canvas.CurrentScreen.Objects.Count)
        ' Ungrouping turns child positions back into screen positions, so the circle returns to
        ' (50,10).
        Assert.Contains(canvas.CurrentScreen.Objects, Function(o) TypeOf o Is CircleObject AndAlso o.X = 50 AndAlso o.Y = 10)
    End Sub

    <Fact>
    Public Sub Select_move_resize_copy_paste_delete_and_arrow_keys()
        Dim canvas As New DesignerCanvas()
        Dim rect As New RectangleObject With {.X = 10, .Y = 10, .Width = 40, .Height = 20, .ZOrder = 1}
        canvas.CurrentScreen.Objects.Add(rect)

        ' Click selects, dragging moves by the mouse distance.
        CallPrivate(canvas, "OnMouseDown", Click(20, 15))
        Assert.Same(rect, canvas.SelectedObject)
        CallPrivate(canvas, "OnMouseMove", Click(30, 25))
        CallPrivate(canvas, "OnMouseUp", Click(30, 25))
        ' Dragging from (20,15) to (30,25) moves the object by (10,10), from (10,10) to (20,20).
        Assert.Equal(New Point(20, 20), New Point(rect.X, rect.Y))

        ' The right handle (index 3) straddles the middle of the right edge; its outer half counts.
        ' A small drag that stays over the handle resizes too.
        CallPrivate(canvas, "OnMouseDown", Click(62, 30))
        CallPrivate(canvas, "OnMouseMove", Click(63, 30))
        ' The rectangle now spans X 20 to 60. The width follows the pointer, not the drag
        ' distance: 63 minus the left edge 20 gives 43, and later 90 minus 20 gives 70.
        Assert.Equal(43, rect.Width)
        CallPrivate(canvas, "OnMouseMove", Click(90, 30))
        CallPrivate(canvas, "OnMouseUp", Click(90, 30))
        Assert.Equal(70, rect.Width)

        ' The move symbol sits 16 px above and left of the object.
        CallPrivate(canvas, "OnMouseDown", Click(10, 10))
        CallPrivate(canvas, "OnMouseMove", Click(20, 15))
        CallPrivate(canvas, "OnMouseUp", Click(20, 15))
        ' A press at (10,10) lands on the move symbol of the object at (20,20). Dragging by (10,5)
        ' moves the object to (30,25).
        Assert.Equal(New Point(30, 25), New Point(rect.X, rect.Y))

        canvas.HandleKey(Keys.Right)
        canvas.HandleKey(Keys.Shift Or Keys.Down)
        ' A plain arrow moves 1 pixel and Shift with an arrow moves 10, giving (31,35).
        Assert.Equal(New Point(31, 35), New Point(rect.X, rect.Y))

        canvas.HandleKey(Keys.Control Or Keys.C)
        canvas.HandleKey(Keys.Control Or Keys.V)
        Assert.Equal(2, canvas.CurrentScreen.Objects.Count)
        Dim copy = canvas.CurrentScreen.Objects.Single(Function(o) o IsNot rect)
        ' The pasted copy sits 20 pixels right and down from the original, at (51,55), and above
        ' it in Z order.
        Assert.Equal(New Point(51, 55), New Point(copy.X, copy.Y))
        Assert.True(copy.ZOrder > rect.ZOrder)

        ' The pasted copy is the one selected, so Delete removes only the copy.
        canvas.HandleKey(Keys.Delete)
        Assert.Equal({rect}, canvas.CurrentScreen.Objects)

        ' An arrow key moves both ends of a line.
        Dim line As New LineObject With {.X = 0, .Y = 100, .X2 = 40, .Y2 = 100}
        canvas.CurrentScreen.Objects.Add(line)
        canvas.SelectedObjects.Add(line)
        canvas.HandleKey(Keys.Right)
        ' X2 moves from 40 to 41 along with X, and Y2 is unchanged.
        Assert.Equal(New Point(41, 100), New Point(line.X2, line.Y2))

        ' With a drawing tool, a drag that starts on an object draws a shape and leaves the object.
        canvas.CurrentMode = DesignerCanvas.ToolMode.Rectangle
        ' The press at (40,40) falls inside the rectangle (X 31 to 101, Y 35 to 55). In Rectangle
        ' mode it still starts a new 30-pixel-wide shape and leaves the existing object where it
        ' is.
        CallPrivate(canvas, "OnMouseDown", Click(40, 40))
        CallPrivate(canvas, "OnMouseMove", Click(70, 60))
        CallPrivate(canvas, "OnMouseUp", Click(70, 60))
        Assert.Equal(New Point(31, 35), New Point(rect.X, rect.Y))
        Assert.Contains(canvas.CurrentScreen.Objects, Function(o) TypeOf o Is RectangleObject AndAlso o.X = 40 AndAlso o.Width = 30)
    End Sub

    <Fact>
    Public Sub Z_order_and_align_and_distribute_from_the_context_menu()
        Dim canvas As New DesignerCanvas()
        Dim a As New RectangleObject With {.X = 10, .Y = 0, .Width = 10, .Height = 10, .ZOrder = 1}
        Dim b As New RectangleObject With {.X = 40, .Y = 30, .Width = 10, .Height = 10, .ZOrder = 2}
        Dim c As New RectangleObject With {.X = 100, .Y = 60, .Width = 10, .Height = 10, .ZOrder = 3}
        canvas.CurrentScreen.Objects.AddRange({a, b, c})
        ' Menu items are looked up by their text, so these tests depend on the exact captions.
        Dim menu = canvas.ContextMenuStrip.Items.OfType(Of ToolStripMenuItem)().ToDictionary(Function(i) i.Text)

        canvas.SelectedObject = a
        ' a had the lowest ZOrder; after Bring To Front it sits above c, which had the highest.
        menu("Bring To Front").PerformClick()
        Assert.True(a.ZOrder > c.ZOrder)

        canvas.SelectedObjects.AddRange({a, b, c})
        menu("Distribute").DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "Horizontal").PerformClick()
        ' a and c stay put and the gaps are made equal. The span from 10 to 110 holds 30 pixels of
        ' objects, so each gap is 35 and b.X is 20 plus 35, which is 55.
        Assert.Equal(55, b.X)
        menu("Align").DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "Top").PerformClick()
        ' Align Top moves every selected object to the smallest Y among them, a's 0.
        Assert.All({a, b, c}, Sub(o) Assert.Equal(0, o.Y))
    End Sub

    <Fact>
    Public Sub Save_with_ctrl_s_reopen_rename_delete_and_set_home_screen()
        Dim f = OpenDesigner()
        f.DCanvas.CurrentScreen = New ScadaScreen With {.Name = "SavedByKey", .BackgroundMode = ScadaScreen.ScreenBackgroundMode.Gradient, .GradientColor = Color.Navy}
        f.DCanvas.CurrentScreen.Objects.Add(New GaugeObject With {.X = 5, .ValueTag = "P1.FLOW", .MaxValue = 250})
        f.DCanvas.CurrentScreen.Objects.Add(New LineObject With {.X = 1, .Y = 2, .X2 = 30, .Y2 = 40})
        f.DCanvas.CurrentScreen.Objects.Add(New ScadaButtonObject With {.Text = "Go", .ClickAction = GraphicObject.ClickActionType.Navigation, .ClickTargetScreen = "Other"})
        Dim rect As New RectangleObject With {.FillColorTag = "P1.RUN", .EnableColorMapping = True}
        rect.ColorMappings.Add(New ColorMapping With {.MatchType = ColorMapping.MatchTypeEnum.Numeric, .MatchValue = "1", .Color = Color.Lime})
        f.DCanvas.CurrentScreen.Objects.Add(rect)
        ' ProcessCmdKey returns True when it handles Ctrl+S.
        Assert.True(CallPrivate(f, "ProcessCmdKey", New Message(), Keys.Control Or Keys.S))

        ' Switching to a blank screen first means the reopened screen can only come from the saved
        ' file.
        f.DCanvas.CurrentScreen = New ScadaScreen With {.Name = "Blank"}
        f.lstScreens.SelectedItem = "SavedByKey"
        CallPrivate(f, "lstScreens_DoubleClick", f.lstScreens, EventArgs.Empty)
        Dim reopened = f.DCanvas.CurrentScreen
        Assert.Equal("SavedByKey", reopened.Name)
        Assert.Equal(ScadaScreen.ScreenBackgroundMode.Gradient, reopened.BackgroundMode)
        ' The colours are compared through ToArgb because a loaded Color does not equal the named
        ' Color.Navy, even when the ARGB values match.
        Assert.Equal(Color.Navy.ToArgb(), reopened.GradientColor.ToArgb())
        Assert.Equal(250, reopened.Objects.OfType(Of GaugeObject)().Single().MaxValue)
        Assert.Equal("P1.FLOW", reopened.Objects.OfType(Of GaugeObject)().Single().ValueTag)
        Assert.Equal(New Point(30, 40), New Point(reopened.Objects.OfType(Of LineObject)().Single().X2, reopened.Objects.OfType(Of LineObject)().Single().Y2))
        Assert.Equal("Other", reopened.Objects.OfType(Of ScadaButtonObject)().Single().ClickTargetScreen)
        Dim mapped = reopened.Objects.OfType(Of RectangleObject)().Single()
        Assert.Equal("P1.RUN", mapped.FillColorTag)
        Assert.Equal(Color.Lime.ToArgb(), mapped.ColorMappings.Single().Color.ToArgb())

        ' The reopened screen starts its own undo history.
        f.DCanvas.SelectedObjects.Add(reopened.Objects.OfType(Of GaugeObject)().Single())
        f.DCanvas.HandleKey(Keys.Right)
        f.DCanvas.HandleKey(Keys.Control Or Keys.Z)
        Assert.Equal("SavedByKey", f.DCanvas.CurrentScreen.Name)
        ' Undo on the reopened screen returns it to its state as loaded, not to the screen shown
        ' before it: the name stays and the gauge is back at X 5.
        Assert.Equal(5, f.DCanvas.CurrentScreen.Objects.OfType(Of GaugeObject)().Single().X)

        f.DCanvas.CurrentScreen = New ScadaScreen With {.Name = "Blank"}
        f.lstScreens.SelectedItem = "SavedByKey"
        f.tsbOpen.PerformClick()
        ' The Open button loads the screen selected in the list, with all four saved objects.
        Assert.Equal(4, f.DCanvas.CurrentScreen.Objects.Count)

        f.lstScreens.SelectedItem = "SavedByKey"
        Using New DialogAnswerer(DialogResult.OK)
            f.SetAsHomeScreenToolStripMenuItem.PerformClick()
        End Using
        Assert.Equal("SavedByKey", AppSettingsManager.GetValue(Of String)("HomeScreen", ""))

        Using New DialogDriver(Of Form)(Sub(box)
                                            ' The driver fills in the rename box's text box and
                                            ' closes the box with OK.
                                            box.Controls.OfType(Of TextBox)().Single().Text = "RenamedScreen"
                                            box.DialogResult = DialogResult.OK
                                        End Sub)
            f.RenameToolStripMenuItem.PerformClick()
        End Using
        Assert.Equal("RenamedScreen", f.DCanvas.CurrentScreen.Name)
        CallPrivate(f, "TsbSave_Click", f, EventArgs.Empty)
        ' Saving after the rename removes the file under the old name.
        Assert.False(File.Exists(Path.Combine(ScreensFolder, "SavedByKey.json")))
        f.lstScreens.SelectedItem = "RenamedScreen"
        Using New DialogAnswerer(DialogResult.Yes)
            f.DeleteToolStripMenuItem.PerformClick()
        End Using
        Assert.False(File.Exists(Path.Combine(ScreensFolder, "RenamedScreen.json")))
        Assert.DoesNotContain("RenamedScreen", f.lstScreens.Items.Cast(Of String)())

        ' A save that fails says so.
        Directory.CreateDirectory(Path.Combine(ScreensFolder, "Unsavable.json"))
        ' A directory already exists under the file name the save will use, so writing the screen
        ' fails.
        f.DCanvas.CurrentScreen = New ScadaScreen With {.Name = "Unsavable"}
        CallPrivate(f, "TsbSave_Click", f, EventArgs.Empty)
        Assert.StartsWith("Error While Saving", f.TSStatusLabel.Text)
        ' The directory is removed afterwards so it does not affect later tests.
        Directory.Delete(Path.Combine(ScreensFolder, "Unsavable.json"))
        Dismiss(f)
    End Sub

    <Fact>
    Public Sub Zoom_buttons_and_list_scale_the_canvas()
        Dim f = OpenDesigner()
        f.DCanvas.CurrentScreen = New ScadaScreen With {.Name = "Zoomed", .Width = 400, .Height = 300}
        f.DCanvas.ZoomReset()
        CallPrivate(f, "TsbZoomIn_Click", f, EventArgs.Empty)
        Assert.Equal(1.25F, f.DCanvas.ZoomFactor)
        Assert.Equal("125%", f.tscbZoom.SelectedItem)
        ' The canvas width follows the zoom: 400 times 1.25 is 500, and at 50% it is 200.
        Assert.Equal(500, f.DCanvas.Width)
        f.tscbZoom.SelectedItem = "50%"
        Assert.Equal(200, f.DCanvas.Width)
        CallPrivate(f, "TsbZoomOut_Click", f, EventArgs.Empty)
        ' Zoom out from 50% goes to the next lower level, 25%.
        Assert.Equal(0.25F, f.DCanvas.ZoomFactor)
        ' From a zoom between the levels, zoom in goes to the next level up.
        f.DCanvas.ZoomTo(0.6F)
        CallPrivate(f, "TsbZoomIn_Click", f, EventArgs.Empty)
        Assert.Equal(0.75F, f.DCanvas.ZoomFactor)
        Dismiss(f)
    End Sub

    <Fact>
    Public Sub Gradient_background_runs_from_one_colour_to_the_other_when_zoomed()
        Dim canvas As New DesignerCanvas()
        canvas.CurrentScreen = New ScadaScreen With {.Width = 200, .Height = 50, .BackgroundMode = ScadaScreen.ScreenBackgroundMode.Gradient,
            .BackgroundColor = Color.Red, .GradientColor = Color.Blue, .GradientDir = ScadaScreen.GradientDirection.Horizontal}
        ' At 0.5, the 200 by 50 screen is drawn into 100 by 25 pixels.
        canvas.ZoomTo(0.5F)
        Using bmp As New Bitmap(100, 25)
            canvas.DrawToBitmap(bmp, New Rectangle(0, 0, 100, 25))
            Assert.True(bmp.GetPixel(1, 12).R > 200 AndAlso bmp.GetPixel(1, 12).B < 50)
            ' If the gradient ran over the unzoomed 200-pixel width, pixel 98 would sit near its
            ' middle and not be blue.
            Assert.True(bmp.GetPixel(98, 12).B > 200 AndAlso bmp.GetPixel(98, 12).R < 50)
        End Using
    End Sub

    <Fact>
    Public Sub Run_previews_the_saved_screen_and_a_navigation_click_switches_screens()
        Dim target As New ScadaScreen With {.Name = "PreviewTarget"}
        ' The target screen has to be in the folder for the navigation click to find it.
        ScadaFileHelper.SaveScreen(target, ScreensFolder)
        Dim start As New ScadaScreen With {.Name = "PreviewStart"}
        ' The rectangle covers 10 to 60 on both axes, so the click at (30,30) hits it.
        start.Objects.Add(New RectangleObject With {.X = 10, .Y = 10, .Width = 50, .Height = 50, .ClickAction = GraphicObject.ClickActionType.Navigation, .ClickTargetScreen = "PreviewTarget"})
        ScadaFileHelper.SaveScreen(start, ScreensFolder)

        Dim f = OpenDesigner()
        f.DCanvas.CurrentScreen = ScadaFileHelper.LoadScreen("PreviewStart")
        CallPrivate(f, "TsbRun_Click", f, EventArgs.Empty)
        ' Run is expected to open exactly one preview form.
        Dim preview = Application.OpenForms.OfType(Of DebugScreen)().Single()
        Assert.True(PumpUntil(Function() preview.RC.CurrentScreen?.Name = "PreviewStart"))

        CallPrivate(preview.RC, "OnMouseClick", Click(30, 30))
        Assert.True(PumpUntil(Function() preview.RC.CurrentScreen?.Name = "PreviewTarget"))
        preview.Close()
        ' A closed preview no longer follows navigation.
        RuntimeServices.RequestNavigation("PreviewStart")
        ' Waiting with 1 as the second argument, the preview is expected to stay on its last
        ' screen after it has been closed.
        Assert.False(PumpUntil(Function() preview.RC.CurrentScreen?.Name = "PreviewStart", 1))
        Dismiss(f)
    End Sub
End Class
