' Hosts an editable screen on a WinForms panel: it paints the screen background and its
' GraphicObjects at the current zoom, and turns mouse and key input into selecting, drawing,
' moving, resizing, grouping, aligning, distributing, z-ordering, copying and deleting objects.
' The mouse handlers share the mode flags IsMoving, IsResizing, IsSelecting and IsDrawing.
' OnMouseDown sets them, OnMouseMove acts on whichever is set, and OnMouseUp clears them. Object
' geometry is kept in canvas units, while mouse points arrive in panel pixels and go through
' ScreenToCanvas; OnPaint scales the Graphics by the zoom instead. Edits end by serializing
' CurrentScreen into UndoMgr with SaveSnapshot, and undo or redo rebuilds CurrentScreen from that
' JSON in LoadSnapshot.
Imports Newtonsoft.Json.Linq

''' <summary>
''' Canvas WinForms cho designer / runtime vẽ các GraphicObject của màn hình
''' </summary>
Public Class DesignerCanvas
    Inherits Panel

    ''' <summary>
    ''' Sets up painting, creates an empty screen if none is assigned, sizes the panel, and builds
    ''' the context menu. Any exception during setup is caught and dropped, so the control is still
    ''' created.
    ''' </summary>
    Public Sub New()
        Try
            ' Double buffering keeps the full repaint that every mouse move triggers from
            ' flickering.
            DoubleBuffered = True
            BackColor = Color.White
            If CurrentScreen Is Nothing Then CurrentScreen = New ScadaScreen
            ' Sizing must come after CurrentScreen exists, because the panel size is derived from
            ' the screen's width and height.
            UpdateCanvasSize()
            ' This gives the undo stack a base entry, so the first user edit has a state to undo
            ' back to.
            SaveSnapshot()  ' Capture initial empty state
            AddMenuStrip()
            Invalidate()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a full repaint. Other code can call this after changing objects from outside the
    ''' canvas.
    ''' </summary>
    Public Sub RefreshCanvas()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Makes the panel exactly as large as the screen at the current zoom. For example, a 1024x768
    ''' screen at zoom 1.25 gives a 1280x960 panel. A parent that scrolls can then show the whole
    ''' screen.
    ''' </summary>
    Public Sub UpdateCanvasSize()
        Try
            If CurrentScreen Is Nothing Then Return
            Width = CInt(CurrentScreen.Width * _zoomFactor)
            Height = CInt(CurrentScreen.Height * _zoomFactor)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the right-click menu. Each item only forwards to the matching canvas method, so the
    ''' menu and HandleKey share one implementation of grouping and z-ordering.
    ''' </summary>
    Private Sub AddMenuStrip()
        Try
            Dim cm As New ContextMenuStrip()
            cm.Items.Add("Group", Nothing, Sub() Group())
            cm.Items.Add("UnGroup", Nothing, Sub() Ungroup())
            cm.Items.Add(New ToolStripSeparator())
            cm.Items.Add("Bring To Front", Nothing, Sub() bringFront())
            cm.Items.Add("Send To Back", Nothing, Sub() sendBack())
            cm.Items.Add("Bring Forward", Nothing, Sub() bringForward())
            cm.Items.Add("Send Backward", Nothing, Sub() sendBackward())
            cm.Items.Add(New ToolStripSeparator())
            Dim alignMenu As New ToolStripMenuItem("Align")
            alignMenu.DropDownItems.Add("Left", Nothing, Sub() AlignLeft())
            alignMenu.DropDownItems.Add("Right", Nothing, Sub() AlignRight())
            alignMenu.DropDownItems.Add("Top", Nothing, Sub() AlignTop())
            alignMenu.DropDownItems.Add("Bottom", Nothing, Sub() AlignBottom())
            cm.Items.Add(alignMenu)
            Dim alignCenterMenu As New ToolStripMenuItem("Align Center")
            alignCenterMenu.DropDownItems.Add("Horizontal", Nothing, Sub() CenterHorizontal())
            alignCenterMenu.DropDownItems.Add("Vertical", Nothing, Sub() CenterVertical())
            cm.Items.Add(alignCenterMenu)
            Dim DistributeMenu As New ToolStripMenuItem("Distribute")
            DistributeMenu.DropDownItems.Add("Horizontal", Nothing, Sub() DistributeHorizontal())
            DistributeMenu.DropDownItems.Add("Vertical", Nothing, Sub() DistributeVertical())
            cm.Items.Add(DistributeMenu)
            Me.ContextMenuStrip = cm
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Decides what a left click starts, in priority order: a resize handle of the selected object,
    ''' then its move handle, then a rubber band on empty canvas, then selecting the object under
    ''' the cursor, and finally starting a preview shape if a drawing tool is active.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)

        Try

            ' Taking focus here lets key presses reach the canvas after the user clicks it.
            Me.Focus()

            ' Don't draw anything in Designer mode
            If Site IsNot Nothing AndAlso Site.DesignMode Then
                Return
            End If

            ' Right clicks are left to the context menu, so they never change the selection or
            ' start a drag.
            If e.Button = MouseButtons.Right Then
                Return
            End If

            ' The hit test works in canvas units, while handle checks below scale the handles back
            ' to panel pixels and compare them with the raw e.Location.
            Dim pt As Point = ScreenToCanvas(e.Location)

            ' Detect nearest object
            Dim hitObject As GraphicObject = HitTestTopMost(pt)

            ' Resized if point is on a resize handle of selected object
            If SelectedObject IsNot Nothing Then
                ' Handle index i is the position in GetResizeHandles: 0 top, 1 left, 2 bottom, 3
                ' right for boxes, and 0 and 1 for the two ends of a line. OnMouseMove and the
                ' object's Resize read that index.
                Dim [handles] As List(Of Rectangle) = GetResizeHandles(SelectedObject)
                For i As Integer = 0 To [handles].Count - 1
                    If CanvasToScreen([handles](i)).Contains(e.Location) Then
                        IsResizing = True
                        ResizeHandleIndex = i

                        ' A group resize is computed from bounds captured once at drag start, not
                        ' from the live bounds. Without this, each mouse move would scale children
                        ' that had already been scaled and the change would compound.
                        If TypeOf SelectedObject Is GroupObject Then
                            Dim g = DirectCast(SelectedObject, GroupObject)
                            g.OriginalGroupBounds = g.GetBounds()
                            g.OriginalChildBounds.Clear()
                            For Each o In g.Children
                                g.OriginalChildBounds(o) = o.GetBounds()
                            Next
                        End If

                        ' Returning stops the click from also being treated as a move or a
                        ' selection change.
                        Return
                    End If
                Next
            End If

            ' Move object if point is on the move handle of selected object
            If SelectedObject IsNot Nothing Then
                Dim bb = SelectedObject.GetBounds()
                ' This must match the move symbol drawn in DrawHandles. There it is 14 px square
                ' at b.X - 14 - 2, which is bb.X - 16. With bounds starting at (100, 50), the
                ' handle covers (84, 34) to (98, 48).
                Dim moveHandle = New Rectangle(bb.X - 16, bb.Y - 16, 14, 14)
                If CanvasToScreen(moveHandle).Contains(e.Location) Then
                    IsMoving = True
                    ' MoveStartPoint is stored in panel pixels. OnMouseMove converts it to canvas
                    ' units on each step.
                    MoveStartPoint = e.Location
                    Return
                End If
            End If

            ' Begin selection rectangle (rubber band) if clicked empty canvas and no tool mode
            If hitObject Is Nothing AndAlso CurrentMode = ToolMode.None AndAlso Not IsResizing AndAlso Not IsMoving Then
                IsSelecting = True
                SelectionStart = e.Location
                SelectionRect = New Rectangle(e.Location, Size.Empty)
                SelectedObjects.Clear()
                SelectedObject = Nothing
            End If

            If hitObject IsNot Nothing AndAlso CurrentMode = ToolMode.None Then
                ' Handle multi selection with CTRL key
                If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                    If SelectedObjects.Contains(hitObject) Then
                        SelectedObjects.Remove(hitObject)
                        If SelectedObject Is hitObject Then SelectedObject = If(SelectedObjects.Count > 0, SelectedObjects.Last(), Nothing)
                    Else
                        SelectedObjects.Add(hitObject)
                        SelectedObject = hitObject
                    End If
                Else
                    ' A plain click replaces the whole selection with the hit object, even if it
                    ' was already part of a multi-selection.
                    SelectedObjects.Clear()
                    SelectedObjects.Add(hitObject)
                    SelectedObject = hitObject
                End If
                MoveStartPoint = e.Location
                ' A click on an object immediately arms moving, so dragging the body of an object
                ' moves it without using the move handle.
                IsMoving = True
            Else
                ' Clicks that hit nothing, and clicks made while a drawing tool is active, clear
                ' the selection here. The preview shape below then starts from a clean state.
                SelectedObjects.Clear()
                SelectedObject = Nothing
                IsMoving = False
            End If

            Dim start As Point = ScreenToCanvas(e.Location)

            ' Only Rectangle, Circle and Line start a preview here. Each preview starts with zero
            ' size at the click point and takes the next free ZOrder, so it lands on top once
            ' committed.
            Select Case CurrentMode
                Case ToolMode.Rectangle
                    PreviewObject = New RectangleObject With {.X = start.X, .Y = start.Y, .Width = 0, .Height = 0}
                    PreviewObject.ZOrder = GetNextZOrder()
                    IsDrawing = True
                    StartPoint = start
                Case ToolMode.Circle
                    PreviewObject = New CircleObject With {.X = start.X, .Y = start.Y, .Radius = 0}
                    PreviewObject.ZOrder = GetNextZOrder()
                    IsDrawing = True
                    StartPoint = start
                Case ToolMode.Line
                    Dim l As New LineObject With {.X = start.X, .Y = start.Y, .X2 = start.X, .Y2 = start.Y}
                    l.ZOrder = GetNextZOrder()
                    PreviewObject = l
                    IsDrawing = True
                    StartPoint = start
                Case Else
                    ' Nothing
            End Select

            Invalidate()

            ' Listeners are notified on every handled left click, even when the selection did not
            ' change.
            RaiseEvent ObjectSelected()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs one of several drag modes, chosen in order: moving, resizing, rubber-band selection,
    ''' then growing the preview shape. Each branch repaints and returns, so only one mode acts per
    ''' event. The cursor is updated first on every move.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)

        Try
            ' Convert point to canvas coordinates based on zoom factor
            Dim pt As Point = ScreenToCanvas(e.Location)

            ' Resize cursor when hovering over handles
            Cursor = Cursors.Default
            If SelectedObject IsNot Nothing Then
                Dim [handles] As List(Of Rectangle) = GetResizeHandles(SelectedObject)
                For i As Integer = 0 To [handles].Count - 1
                    If CanvasToScreen([handles](i)).Contains(e.Location) Then
                        ' Top and bottom handles (0, 2) get the vertical resize cursor, and left
                        ' and right handles (1, 3) get the horizontal one. A line's two end
                        ' handles are indexes 0 and 1, so they get those same cursors.
                        Select Case i
                            Case 0 : Cursor = Cursors.SizeNS
                            Case 1 : Cursor = Cursors.SizeWE
                            Case 2 : Cursor = Cursors.SizeNS
                            Case 3 : Cursor = Cursors.SizeWE
                        End Select
                        Exit For
                    End If
                Next
            End If

            ' Move objects when mouse is dragged over them in a move handle area
            If IsMoving AndAlso SelectedObjects.Count > 0 AndAlso Not IsResizing Then
                ' The delta is measured in canvas units between the previous and current mouse
                ' positions. For example, at zoom 2 a move from (100, 100) to (110, 104) in pixels
                ' gives canvas (50, 50) to (55, 52), so dx = 5 and dy = 2.
                Dim prevStart As Point = ScreenToCanvas(MoveStartPoint)
                Dim dx As Integer = pt.X - prevStart.X
                Dim dy As Integer = pt.Y - prevStart.Y
                For Each obj In SelectedObjects
                    obj.Move(dx, dy)
                Next
                ' A child moved inside a group changes the group's extent, so the group recomputes
                ' its bounds.
                If SelectedObject IsNot Nothing AndAlso SelectedObject.ParentGroup IsNot Nothing Then
                    SelectedObject.ParentGroup.UpdateBounds()
                End If
                ' Storing the current point makes each step apply only the new delta, not the
                ' total drag distance since mouse down.
                MoveStartPoint = e.Location
                Invalidate()
                Return
            End If

            ' Resize objects when mouse is dragged over resize handles
            If IsResizing AndAlso SelectedObject IsNot Nothing Then
                Dim p As Point = ScreenToCanvas(e.Location)

                ' A group resizes its children itself
                If TypeOf SelectedObject Is GroupObject Then
                    Dim g = DirectCast(SelectedObject, GroupObject)

                    ' Bounds captured when the drag started
                    Dim originalOverall As Rectangle = g.OriginalGroupBounds
                    ' The new overall rectangle keeps the edges that are not being dragged and
                    ' moves only the dragged edge to the mouse point.
                    Dim newOverall As Rectangle = originalOverall

                    ' Calculate new bounds based on mouse drag
                    Select Case ResizeHandleIndex
                        ' Top and left handles move the origin and keep the opposite edge fixed.
                        ' For example, with original X = 100 and Width = 200 (Right = 300),
                        ' dragging the left handle to p.X = 80 gives X = 80 and Width = 220.
                        ' Bottom and right handles keep the origin.
                        Case 0 : newOverall.Y = p.Y : newOverall.Height = originalOverall.Bottom - p.Y
                        Case 1 : newOverall.X = p.X : newOverall.Width = originalOverall.Right - p.X
                        Case 2 : newOverall.Height = p.Y - originalOverall.Y
                        Case 3 : newOverall.Width = p.X - originalOverall.X
                    End Select

                    ' Calculate size delta
                    Dim dw As Integer = newOverall.Width - originalOverall.Width
                    ' dw and dh are added to every child's own size. Children therefore grow by
                    ' the same amount, not in proportion. Dragging the right handle of a 200-wide
                    ' group to 250 makes each child 50 wider.
                    Dim dh As Integer = newOverall.Height - originalOverall.Height

                    ' Resize each child from its captured bounds
                    For Each obj In g.Children
                        ' The indexer expects each current child to have an entry captured in
                        ' OnMouseDown.
                        Dim originalBounds As Rectangle = g.OriginalChildBounds(obj)

                        ' Apply Width Changes
                        If ResizeHandleIndex = 1 Or ResizeHandleIndex = 3 Then
                            ' Width is clamped to at least 1, so a drag past the opposite edge
                            ' cannot produce zero or negative sizes.
                            obj.Width = Math.Max(1, originalBounds.Width + dw)
                            If ResizeHandleIndex = 1 Then
                                ' On a left-handle drag, every child shifts by the same amount as
                                ' the group's left edge. In the example above, each child moves 20
                                ' to the left.
                                obj.X = originalBounds.X + (newOverall.X - originalOverall.X)
                            End If
                            ' A circle's size is carried by its radius, so the radius follows half
                            ' of the new width. A later height change in the same step would
                            ' override it.
                            If TypeOf obj Is CircleObject Then DirectCast(obj, CircleObject).Radius = Math.Max(1, obj.Width \ 2)
                        End If

                        ' Apply Height Changes
                        If ResizeHandleIndex = 0 Or ResizeHandleIndex = 2 Then
                            obj.Height = Math.Max(1, originalBounds.Height + dh)
                            If ResizeHandleIndex = 0 Then
                                obj.Y = originalBounds.Y + (newOverall.Y - originalOverall.Y)
                            End If
                            If TypeOf obj Is CircleObject Then DirectCast(obj, CircleObject).Radius = Math.Max(1, obj.Height \ 2)
                        End If

                        ' Apply Line Resizing
                        If TypeOf obj Is LineObject Then
                            If ResizeHandleIndex = 1 Or ResizeHandleIndex = 3 Then
                                ' A line's far end is moved to its captured right edge plus the
                                ' width change, so the line stretches with the group.
                                DirectCast(obj, LineObject).X2 = originalBounds.Right + dw
                            End If
                            If ResizeHandleIndex = 0 Or ResizeHandleIndex = 2 Then
                                DirectCast(obj, LineObject).Y2 = originalBounds.Bottom + dh
                            End If
                        End If
                    Next

                    Invalidate()
                    Return  ' Exit here to skip generic resize logic
                End If

                ' Any other object (rectangle, circle, ...) resizes itself
                SelectedObject.Resize(ResizeHandleIndex, p)

                If SelectedObject.ParentGroup IsNot Nothing Then
                    SelectedObject.ParentGroup.UpdateBounds()
                End If

                Invalidate()
                Return
            End If

            ' Handle rubber band selection
            If IsSelecting Then
                ' The band is rebuilt from its fixed start and the current point. Min and Abs give
                ' a positive size whichever way the user drags. SelectionRect is kept in canvas
                ' units because OnPaint draws it under the zoom transform.
                Dim startPt As Point = ScreenToCanvas(SelectionStart)
                Dim curPt As Point = ScreenToCanvas(e.Location)
                Dim selX As Integer = Math.Min(startPt.X, curPt.X)
                Dim selY As Integer = Math.Min(startPt.Y, curPt.Y)
                Dim selW As Integer = Math.Abs(curPt.X - startPt.X)
                Dim selH As Integer = Math.Abs(curPt.Y - startPt.Y)
                SelectionRect = New Rectangle(selX, selY, selW, selH)
                SelectedObjects.Clear()
                If CurrentScreen IsNot Nothing Then
                    For Each obj In CurrentScreen.Objects
                        Dim bounds = obj.GetBounds()
                        ' An object is selected only when its bounds lie entirely inside the band.
                        ' Partial overlap does not count. Only top-level screen objects are
                        ' tested, not children of groups.
                        If SelectionRect.Contains(bounds) Then
                            SelectedObjects.Add(obj)
                        End If
                    Next
                End If
                ' A single primary SelectedObject exists only when exactly one object is caught.
                ' With several, resize handles are unavailable until one is clicked.
                SelectedObject = If(SelectedObjects.Count = 1, SelectedObjects(0), Nothing)
                Invalidate()
                Return
            End If

            If Not IsDrawing OrElse PreviewObject Is Nothing Then Return

            Dim curCanvasPt As Point = ScreenToCanvas(e.Location)

            Select Case PreviewObject.ObjectType
                Case "rectangle"
                    ' Width and height are signed offsets from the start point, so dragging up or
                    ' left gives negative values.
                    PreviewObject.Width = curCanvasPt.X - StartPoint.X
                    PreviewObject.Height = curCanvasPt.Y - StartPoint.Y

                Case "circle"
                    ' The radius is half the distance from the start point. For example, start (0,
                    ' 0) and cursor (30, 40) give a distance of 50 and a radius of 25.
                    Dim radius As Integer = CInt(Math.Sqrt(Math.Pow(curCanvasPt.X - StartPoint.X, 2) +
                                                           Math.Pow(curCanvasPt.Y - StartPoint.Y, 2)) / 2)
                    DirectCast(PreviewObject, CircleObject).Radius = Math.Abs(radius)

                Case "line"
                    DirectCast(PreviewObject, LineObject).X2 = curCanvasPt.X
                    DirectCast(PreviewObject, LineObject).Y2 = curCanvasPt.Y
            End Select

            Invalidate()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Ends whichever drag mode is active. Resizes and moves record an undo snapshot. A rubber band
    ''' only stops and repaints, because selecting is not recorded for undo.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)

        Try
            If IsResizing Then
                IsResizing = False
                ' Resetting the index to -1 keeps a stale handle from being reused by a later
                ' drag.
                ResizeHandleIndex = -1
                SaveSnapshot()
                Return
            End If

            If IsMoving Then
                IsMoving = False
                SaveSnapshot()
                Return
            End If

            ' Handle rubber band selection
            If IsSelecting Then
                IsSelecting = False
                Invalidate()
                Return
            End If

            ' Commits the preview shape to the screen. Switching CurrentMode back to None makes
            ' each tool draw one shape per selection of the tool.
            If IsDrawing AndAlso PreviewObject IsNot Nothing Then
                CurrentScreen.Objects.Add(PreviewObject)
                SortObjectsByZOrder()
                SaveSnapshot()
                PreviewObject = Nothing
                IsDrawing = False
                CurrentMode = ToolMode.None
                Invalidate()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns one more than the highest ZOrder on the screen, or 0 for an empty screen. If
    ''' anything throws, such as CurrentScreen being Nothing, it returns 999.
    ''' </summary>
    Private Function GetNextZOrder() As Integer
        Try
            If CurrentScreen.Objects.Count = 0 Then Return 0

            Return CurrentScreen.Objects.Max(Function(o) o.ZOrder) + 1

        Catch ex As Exception
            Return 999
        End Try

    End Function

    ''' <summary>
    ''' Replaces the list with a new sorted list. OrderBy is stable, so objects with equal ZOrder
    ''' keep their current relative order, and Ungroup relies on this.
    ''' </summary>
    Private Sub SortObjectsByZOrder()
        Try
            CurrentScreen.Objects = CurrentScreen.Objects.OrderBy(Function(o) o.ZOrder).ToList()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The box handles are 8 px squares centred on the midpoints of the top, left, bottom and right
    ''' edges, in that order. OnMouseDown and OnMouseMove use that order as handle indexes. For
    ''' bounds (10, 20, 100, 50), the top handle is at (56, 16). Results are in canvas units. On an
    ''' exception, the handles built so far are returned.
    ''' </summary>
    Private Function GetResizeHandles(obj As GraphicObject) As List(Of Rectangle)
        Dim [handles] As New List(Of Rectangle)
        Try
            Dim handleSize As Integer = 8

            ' Lines get only two handles, centred on their endpoints. Index 0 is the start and
            ' index 1 is the end.
            If TypeOf obj Is LineObject Then
                Dim l As LineObject = DirectCast(obj, LineObject)
                [handles].Add(New Rectangle(l.X - handleSize \ 2, l.Y - handleSize \ 2, handleSize, handleSize))
                [handles].Add(New Rectangle(l.X2 - handleSize \ 2, l.Y2 - handleSize \ 2, handleSize, handleSize))
                Return [handles]
            End If

            Dim b As Rectangle = obj.GetBounds()

            [handles].Add(New Rectangle(b.X + b.Width \ 2 - handleSize \ 2, b.Y - handleSize \ 2, handleSize, handleSize)) ' Top
            [handles].Add(New Rectangle(b.X - handleSize \ 2, b.Y + b.Height \ 2 - handleSize \ 2, handleSize, handleSize)) ' Left
            [handles].Add(New Rectangle(b.X + b.Width \ 2 - handleSize \ 2, b.Y + b.Height - handleSize \ 2, handleSize, handleSize)) ' Bottom
            [handles].Add(New Rectangle(b.X + b.Width - handleSize \ 2, b.Y + b.Height \ 2 - handleSize \ 2, handleSize, handleSize)) ' Right

        Catch ex As Exception
        End Try
        Return [handles]
    End Function

    ''' <summary>
    ''' The scale transform is applied first, so everything below draws in canvas units. Layers are
    ''' painted bottom to top: background, objects by ZOrder, rubber band, preview shape, then
    ''' selection handles.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Try
            e.Graphics.ScaleTransform(_zoomFactor, _zoomFactor)

            e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
            e.Graphics.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.HighQuality
            e.Graphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality

            ' Don't draw anything in Designer mode
            If Site IsNot Nothing AndAlso Site.DesignMode Then
                ' Inside the Visual Studio designer, only a placeholder is shown, so screen
                ' objects are not loaded at design time.
                e.Graphics.Clear(Color.LightGray)
                e.Graphics.DrawString("Designer Canvas", SystemFonts.DefaultFont, Brushes.DarkGray, New PointF(10, 10))
                Return
            End If

            MyBase.OnPaint(e)

            ' If CurrentScreen not load, not run following
            If CurrentScreen Is Nothing Then Return
            If CurrentScreen.Objects Is Nothing Then Return

            ' Draw background
            DrawScreenBackground(e.Graphics)

            ' Draw objects
            For Each obj In CurrentScreen.Objects.OrderBy(Function(o) o.ZOrder)
                obj.Draw(e.Graphics)
            Next

            ' Draw rubber band selection rectangle
            If IsSelecting Then
                Using fill As New SolidBrush(Color.FromArgb(60, Color.LightBlue))
                    e.Graphics.FillRectangle(fill, SelectionRect)
                End Using
                Using pen As New Pen(Color.DodgerBlue, 1) With {.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash}
                    e.Graphics.DrawRectangle(pen, SelectionRect)
                End Using
            End If

            ' Draw preview object
            If PreviewObject IsNot Nothing Then PreviewObject.Draw(e.Graphics)

            ' Draw handles
            For Each obj In SelectedObjects
                DrawHandles(e.Graphics, obj)
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws exactly the same handle rectangles that GetResizeHandles returns, plus the yellow move
    ''' symbol that OnMouseDown tests. If one of these geometries changes, the others must change
    ''' with it.
    ''' </summary>
    Private Sub DrawHandles(g As Graphics, obj As GraphicObject)
        Try
            Dim handleSize As Integer = 8

            If TypeOf obj Is LineObject Then
                Dim l As LineObject = DirectCast(obj, LineObject)
                Dim h1 As New Rectangle(l.X - handleSize \ 2, l.Y - handleSize \ 2, handleSize, handleSize)
                Dim h2 As New Rectangle(l.X2 - handleSize \ 2, l.Y2 - handleSize \ 2, handleSize, handleSize)

                g.FillRectangle(Brushes.White, h1)
                g.DrawRectangle(Pens.Black, h1)
                g.FillRectangle(Brushes.White, h2)
                g.DrawRectangle(Pens.Black, h2)
                Return
            End If

            Dim b As Rectangle = obj.GetBounds()

            Dim top As New Rectangle(b.X + b.Width \ 2 - handleSize \ 2, b.Y - handleSize \ 2, handleSize, handleSize)
            Dim left As New Rectangle(b.X - handleSize \ 2, b.Y + b.Height \ 2 - handleSize \ 2, handleSize, handleSize)
            Dim bottom As New Rectangle(b.X + b.Width \ 2 - handleSize \ 2, b.Y + b.Height - handleSize \ 2, handleSize, handleSize)
            Dim right As New Rectangle(b.X + b.Width - handleSize \ 2, b.Y + b.Height \ 2 - handleSize \ 2, handleSize, handleSize)


            g.FillRectangle(Brushes.White, top)
            g.DrawRectangle(Pens.Black, top)

            g.FillRectangle(Brushes.White, left)
            g.DrawRectangle(Pens.Black, left)

            g.FillRectangle(Brushes.White, bottom)
            g.DrawRectangle(Pens.Black, bottom)

            g.FillRectangle(Brushes.White, right)
            g.DrawRectangle(Pens.Black, right)

            ' Move symbol
            Dim moveHandleSize As Integer = 14
            ' The move symbol sits 2 px outside the top-left corner of the bounds. This matches
            ' the rectangle tested in OnMouseDown.
            Dim moveRect As New Rectangle(b.X - moveHandleSize - 2,
                                          b.Y - moveHandleSize - 2,
                                          moveHandleSize, moveHandleSize)

            ' Fill background color
            g.FillRectangle(Brushes.Yellow, moveRect)
            g.DrawRectangle(Pens.Black, moveRect)

            Using crossPen As New Pen(Color.Black, 1)
                ' The two lines form a cross inset 3 px from each side of the symbol.
                g.DrawLine(crossPen,
                   moveRect.X + moveRect.Width \ 2, moveRect.Y + 3,
                   moveRect.X + moveRect.Width \ 2, moveRect.Bottom - 3)
                g.DrawLine(crossPen,
                   moveRect.X + 3, moveRect.Y + moveRect.Height \ 2,
                   moveRect.Right - 3, moveRect.Y + moveRect.Height \ 2)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Repaints only the area around one object. The 20 px margin covers the move symbol, which
    ''' reaches 16 px beyond the bounds, and the half-size handles. The area is converted to panel
    ''' pixels because Invalidate works on client coordinates.
    ''' </summary>
    Public Sub InvalidateObject(obj As GraphicObject)
        Try
            If obj Is Nothing Then Return
            Dim rect As Rectangle = obj.GetBounds()
            rect.Inflate(20, 20)
            Me.Invalidate(CanvasToScreen(rect))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Repaints the union of all given objects' inflated bounds as one rectangle. An empty list
    ''' invalidates nothing.
    ''' </summary>
    Public Sub InvalidateObjects(list As IEnumerable(Of GraphicObject))
        Try
            If list Is Nothing Then Return
            Dim r As Rectangle = Rectangle.Empty
            For Each obj In list
                Dim bounds = obj.GetBounds()
                bounds.Inflate(20, 20)
                If r.IsEmpty Then
                    r = bounds
                Else
                    r = Rectangle.Union(r, bounds)
                End If
            Next
            If Not r.IsEmpty Then
                Me.Invalidate(CanvasToScreen(r))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Objects are checked from the highest ZOrder down, so the object drawn on top wins where
    ''' objects overlap. If CurrentScreen is Nothing, the exception is caught and Nothing is
    ''' returned.
    ''' </summary>
    Private Function HitTestTopMost(pt As Point) As GraphicObject
        Try
            For Each obj In CurrentScreen.Objects.OrderByDescending(Function(o) o.ZOrder)
                If obj.HitTest(pt) Then
                    Return obj
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills the screen area in canvas units, so the background scales with the zoom like the
    ''' objects do.
    ''' </summary>
    Private Sub DrawScreenBackground(g As Graphics)
        Try
            Dim r As New Rectangle(0, 0, CurrentScreen.Width, CurrentScreen.Height)

            Select Case CurrentScreen.BackgroundMode
                Case ScadaScreen.ScreenBackgroundMode.Solid
                    Using sb As New SolidBrush(CurrentScreen.BackgroundColor)
                        g.FillRectangle(sb, r)
                    End Using

                Case ScadaScreen.ScreenBackgroundMode.Gradient
                    ' If GradientDir matches none of the cases, dir keeps its default value of
                    ' zero, which is LinearGradientMode.Horizontal.
                    Dim dir As Drawing2D.LinearGradientMode

                    Select Case CurrentScreen.GradientDir
                        Case ScadaScreen.GradientDirection.Horizontal : dir = Drawing2D.LinearGradientMode.Horizontal
                        Case ScadaScreen.GradientDirection.Vertical : dir = Drawing2D.LinearGradientMode.Vertical
                        Case ScadaScreen.GradientDirection.Diagonal : dir = Drawing2D.LinearGradientMode.ForwardDiagonal
                    End Select

                    Using lgBrush As New Drawing2D.LinearGradientBrush(r, CurrentScreen.BackgroundColor, CurrentScreen.GradientColor, dir)
                        g.FillRectangle(lgBrush, r)
                    End Using

                Case ScadaScreen.ScreenBackgroundMode.Image
                    ' The image is read from disk on every paint and released right after drawing.
                    ' A missing file shows a dark gray fill instead of an error.
                    If System.IO.File.Exists(CurrentScreen.BackgroundImagePath) Then
                        Using img = Image.FromFile(CurrentScreen.BackgroundImagePath)
                            g.DrawImage(img, r)
                        End Using
                    Else
                        Using sb As New SolidBrush(Color.DarkGray)
                            g.FillRectangle(sb, r)
                        End Using
                    End If

                Case Else
                    ' Nothing
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shifts every selected object by a fixed canvas-unit offset. Each call pushes its own undo
    ''' snapshot, so each arrow-key press is undone separately.
    ''' </summary>
    Public Sub MoveSelection(dx As Integer, dy As Integer)

        Try
            If SelectedObjects Is Nothing OrElse SelectedObjects.Count = 0 Then Return

            For Each obj In SelectedObjects
                obj.Move(dx, dy)
            Next

            Invalidate()
            SaveSnapshot()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Maps shortcut keys to canvas commands and returns True when the key was handled. Matching is
    ''' on the full key value, so extra modifiers prevent a match; for example, Ctrl+Shift+Z does
    ''' not match Ctrl+Z. Arrow keys nudge by 1 canvas unit, or by 10 with Shift.
    ''' </summary>
    Public Function HandleKey(keyData As Keys) As Boolean
        Try
            Select Case keyData
                Case Keys.Control Or Keys.C
                    CopySelection()
                    Return True
                Case Keys.Control Or Keys.V
                    PasteSelection()
                    Return True
                Case Keys.Delete
                    DeleteSelection()
                    Return True
                Case Keys.Control Or Keys.Z
                    ' Undo and redo pass the JSON from UndoMgr to LoadSnapshot, which ignores
                    ' blank input.
                    LoadSnapshot(UndoMgr.Undo())
                    Return True
                Case Keys.Control Or Keys.Y
                    LoadSnapshot(UndoMgr.Redo())
                    Return True
                Case Keys.Control Or Keys.Shift Or Keys.F
                    bringFront()
                    Return True
                Case Keys.Control Or Keys.Shift Or Keys.B
                    sendBack()
                    Return True
                Case Keys.Control Or Keys.OemCloseBrackets
                    bringForward()
                    Return True
                Case Keys.Control Or Keys.OemOpenBrackets
                    sendBackward()
                    Return True
                Case Keys.Control Or Keys.G
                    Group()
                    Return True
                Case Keys.Control Or Keys.U
                    Ungroup()
                    Return True
                Case Keys.Up
                    MoveSelection(0, -1)
                    Return True
                Case Keys.Down
                    MoveSelection(0, 1)
                    Return True
                Case Keys.Left
                    MoveSelection(-1, 0)
                    Return True
                Case Keys.Right
                    MoveSelection(1, 0)
                    Return True
                Case Keys.Shift Or Keys.Up
                    MoveSelection(0, -10)
                    Return True
                Case Keys.Shift Or Keys.Down
                    MoveSelection(0, 10)
                    Return True
                Case Keys.Shift Or Keys.Left
                    MoveSelection(-10, 0)
                    Return True
                Case Keys.Shift Or Keys.Right
                    MoveSelection(10, 0)
                    Return True
            End Select
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Serializes the whole current screen and pushes it onto the undo stack. A failure is only
    ''' written to debug output, so the edit itself still stands.
    ''' </summary>
    Public Sub SaveSnapshot()
        Try
            ' Make JSON snapshot from current screen
            Dim snapshot As String = ScadaFileHelper.MakeSnapshot(CurrentScreen)

            ' Save snapshot to UndoManager
            UndoMgr.Push(snapshot)
        Catch ex As Exception
            Debug.WriteLine("SaveSnapshot failed: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces CurrentScreen with one rebuilt from JSON. The JSON must parse and must have Name,
    ''' Width and Height before the full load is attempted. Each failed stage shows a message and
    ''' leaves the current screen as it was.
    ''' </summary>
    Public Sub LoadSnapshot(json As String)

        If String.IsNullOrWhiteSpace(json) Then Return

        ' Preliminary JSON structure check
        Dim root As JObject = Nothing
        Try
            root = JObject.Parse(json)
        Catch ex As Exception
            MessageBox.Show("Invalid snapshot data. Undo/Redo cancelled.", "Error",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

        ' Snapshot found but data missing
        If root("Name") Is Nothing OrElse root("Width") Is Nothing OrElse root("Height") Is Nothing Then
            MessageBox.Show("Snapshot is incomplete. Undo/Redo cancelled.", "Error",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        Try
            ' CurrentScreen becomes a new object graph, so the old selected objects no longer
            ' belong to it. The selection is therefore cleared below.
            CurrentScreen = ScadaFileHelper.LoadSnapshot(json)

            ' Sort lại vì ZOrder mới
            SortObjectsByZOrder()

        Catch ex As Exception
            MessageBox.Show("Failed to load snapshot: " & ex.Message, "Error",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

        ' Reset selection
        SelectedObject = Nothing
        SelectedObjects.Clear()
        RaiseEvent ObjectSelected()

        Invalidate()
    End Sub

    ''' <summary>
    ''' Wraps two or more selected objects in a new GroupObject that replaces them on the screen.
    ''' The group's rectangle is the union of the members' bounds, and it takes the highest member
    ''' ZOrder. Children are stored relative to the group origin.
    ''' </summary>
    Public Sub Group()

        Try
            If SelectedObjects.Count < 2 Then
                MessageBox.Show("Select at least two objects to group.")
                Return
            End If

            ' Create new group
            Dim grp As New GroupObject()
            Dim selected = SelectedObjects.ToList()

            ' Calculate overall bounding box
            Dim overall As Rectangle = selected(0).GetBounds()
            For i As Integer = 1 To selected.Count - 1
                overall = Rectangle.Union(overall, selected(i).GetBounds())
            Next

            ' Set group position and size
            grp.X = overall.X
            grp.Y = overall.Y
            grp.Width = overall.Width
            grp.Height = overall.Height

            ' The group takes the highest ZOrder of its members
            grp.ZOrder = selected.Max(Function(o) o.ZOrder)

            ' Add selected objects to group
            For Each obj In selected
                ' Remove from screen
                CurrentScreen.Objects.Remove(obj)

                ' Assign parent group
                obj.ParentGroup = grp

                ' Make child relative to group origin
                obj.X -= grp.X
                obj.Y -= grp.Y
                If TypeOf obj Is LineObject Then
                    Dim line = DirectCast(obj, LineObject)
                    line.X2 -= grp.X
                    line.Y2 -= grp.Y
                End If

                ' Add to group childrens
                grp.Children.Add(obj)
            Next

            ' Add group to current screen
            CurrentScreen.Objects.Add(grp)

            ' Chuẩn hóa thứ tự sắp xếp theo ZOrder
            SortObjectsByZOrder()

            ' Update selection
            SelectedObjects.Clear()
            SelectedObjects.Add(grp)
            ' The new group becomes the single selection, so its resize handles and move symbol
            ' appear at once.
            SelectedObject = grp

            'Save snapshot for undo
            SaveSnapshot()

            Me.Invalidate()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Puts a selected group's children back on the screen. Their absolute positions are restored
    ''' by adding the group origin. Every child takes the group's ZOrder, and the stable sort keeps
    ''' them in their order within the group.
    ''' </summary>
    Public Sub Ungroup()
        Try
            If SelectedObject Is Nothing OrElse Not TypeOf SelectedObject Is GroupObject Then
                MessageBox.Show("Select a group.")
                Return
            End If

            Dim grp As GroupObject = DirectCast(SelectedObject, GroupObject)

            ' Remove group from screen
            CurrentScreen.Objects.Remove(grp)

            ' Add each child back to screen
            For Each obj In grp.Children

                ' Restore absolute position
                obj.X += grp.X
                obj.Y += grp.Y
                If TypeOf obj Is LineObject Then
                    Dim line = CType(obj, LineObject)
                    line.X2 += grp.X
                    line.Y2 += grp.Y
                End If

                obj.ParentGroup = Nothing
                ' After this, the former members share one ZOrder. Later Bring Forward or Send
                ' Backward steps treat them by their list order among equal values.
                obj.ZOrder = grp.ZOrder 'Restore order level
                CurrentScreen.Objects.Add(obj)

            Next

            ' Re-sort collection
            SortObjectsByZOrder()

            ' Clear selection
            SelectedObject = Nothing
            SelectedObjects.Clear()

            RaiseEvent ObjectSelected()

            ' Save to undo stack
            SaveSnapshot()

            ' Force to redraw
            Me.Invalidate()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves only the primary SelectedObject below everything else by giving it one less than the
    ''' lowest ZOrder. For example, with ZOrders 0, 1 and 2, the selected object gets -1, so values
    ''' can go negative.
    ''' </summary>
    Public Sub sendBack()

        Try
            If SelectedObject Is Nothing Then Return

            ' ZOrder nhỏ nhất hiện tại
            Dim minZ As Integer = CurrentScreen.Objects.Min(Function(o) o.ZOrder)
            SelectedObject.ZOrder = minZ - 1  ' Đẩy đối tượng xuống nhỏ hơn mọi đối tượng khác

            SortObjectsByZOrder()

            SaveSnapshot()

            Me.Invalidate()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Gives the primary SelectedObject one more than the highest ZOrder, which puts it on top.
    ''' Repeated use keeps increasing the value.
    ''' </summary>
    Public Sub bringFront()

        Try
            If SelectedObject Is Nothing Then Return

            ' ZOrder lớn nhất hiện tại
            Dim maxZ As Integer = CurrentScreen.Objects.Max(Function(o) o.ZOrder)
            SelectedObject.ZOrder = maxZ + 1  ' Đẩy đối tượng lên trên cùng

            SortObjectsByZOrder()

            SaveSnapshot()

            Me.Invalidate()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Swaps ZOrder with the nearest object below. With ZOrders 1, 3 and 5 and the selected object
    ''' at 5, the object at 3 becomes 5 and the selection becomes 3. If nothing is below, no change
    ''' is made and no snapshot is saved.
    ''' </summary>
    Public Sub sendBackward()

        Try
            If SelectedObject Is Nothing Then Return

            Dim selZ As Integer = SelectedObject.ZOrder

            ' Object below selected
            Dim below = CurrentScreen.Objects _
            .Where(Function(o) o.ZOrder < selZ) _
            .OrderByDescending(Function(o) o.ZOrder) _
            .FirstOrDefault()

            If below IsNot Nothing Then
                ' Swap ZOrder
                Dim temp As Integer = below.ZOrder
                below.ZOrder = selZ
                SelectedObject.ZOrder = temp

                SortObjectsByZOrder()

                SaveSnapshot()

                Me.Invalidate()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of sendBackward: it swaps ZOrder with the nearest object above. With nothing above,
    ''' it does nothing.
    ''' </summary>
    Public Sub bringForward()

        Try
            If SelectedObject Is Nothing Then Return

            Dim selZ As Integer = SelectedObject.ZOrder

            ' Object above selected
            Dim above = CurrentScreen.Objects _
                .Where(Function(o) o.ZOrder > selZ) _
                .OrderBy(Function(o) o.ZOrder) _
                .FirstOrDefault()

            If above IsNot Nothing Then
                ' Swap Z-Order
                Dim temp As Integer = above.ZOrder
                above.ZOrder = selZ
                SelectedObject.ZOrder = temp

                SortObjectsByZOrder()

                SaveSnapshot()

                Me.Invalidate()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Aligns every selected object to the first object in SelectedObjects, which is the earliest
    ''' Ctrl-click or the first in screen order from a rubber band. Each object is shifted by the
    ''' difference between bounds, so it also works for shapes whose X is not their left bound edge.
    ''' </summary>
    Private Sub AlignLeft()

        Try
            If SelectedObjects.Count < 2 Then Return

            ' Anchor is first selection
            Dim anchor = SelectedObjects(0)
            Dim targetX = anchor.GetBounds().X

            For Each obj In SelectedObjects
                Dim b = obj.GetBounds()
                obj.X += (targetX - b.X)
            Next

            SaveSnapshot()

            Me.Invalidate()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Shifts each object so that its right bound edge matches the anchor's right edge. The anchor
    ''' itself moves by zero.
    ''' </summary>
    Private Sub AlignRight()

        Try
            If SelectedObjects.Count < 2 Then Return

            Dim anchor = SelectedObjects(0)
            Dim targetRight = anchor.GetBounds().Right

            For Each obj In SelectedObjects
                Dim b = obj.GetBounds()
                obj.X += (targetRight - b.Right)
            Next

            SaveSnapshot()

            Me.Invalidate()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Shifts each object vertically so that its top bound edge matches the anchor's top edge.
    ''' </summary>
    Private Sub AlignTop()

        Try
            If SelectedObjects.Count < 2 Then Return

            Dim anchor = SelectedObjects(0)
            Dim targetTop = anchor.GetBounds().Y

            For Each obj In SelectedObjects
                Dim b = obj.GetBounds()
                obj.Y += (targetTop - b.Y)
            Next

            SaveSnapshot()

            Me.Invalidate()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Shifts each object vertically so that its bottom bound edge matches the anchor's bottom
    ''' edge.
    ''' </summary>
    Private Sub AlignBottom()

        Try
            If SelectedObjects.Count < 2 Then Return

            Dim anchor = SelectedObjects(0)
            Dim targetBottom = anchor.GetBounds().Bottom

            For Each obj In SelectedObjects
                Dim b = obj.GetBounds()
                obj.Y += (targetBottom - b.Bottom)
            Next

            SaveSnapshot()

            Me.Invalidate()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Centres objects on the anchor's horizontal midpoint using integer halves. For example,
    ''' anchor X = 100, Width = 50 gives a centre of 125; an object at X = 10, Width = 30 has centre
    ''' 25 and moves by +100.
    ''' </summary>
    Private Sub CenterHorizontal()

        Try
            If SelectedObjects.Count < 2 Then Return

            Dim anchor = SelectedObjects(0)
            Dim anchorBounds = anchor.GetBounds()
            Dim targetCenterX As Integer = anchorBounds.X + anchorBounds.Width \ 2

            For Each obj In SelectedObjects
                Dim b = obj.GetBounds()
                Dim objCenterX As Integer = b.X + b.Width \ 2
                obj.X += (targetCenterX - objCenterX)
            Next

            SaveSnapshot()

            Me.Invalidate()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Vertical counterpart of CenterHorizontal, using the Y midpoints of the bounds.
    ''' </summary>
    Private Sub CenterVertical()

        Try
            If SelectedObjects.Count < 2 Then Return

            Dim anchor = SelectedObjects(0)
            Dim anchorBounds = anchor.GetBounds()
            Dim targetCenterY As Integer = anchorBounds.Y + anchorBounds.Height \ 2

            For Each obj In SelectedObjects
                Dim b = obj.GetBounds()
                Dim objCenterY As Integer = b.Y + b.Height \ 2
                obj.Y += (targetCenterY - objCenterY)
            Next

            SaveSnapshot()

            Me.Invalidate()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Needs at least three objects. The leftmost and rightmost objects stay in place, and the free
    ''' space between them is split into equal gaps. For example, widths 10, 20 and 10 at X = 0, 30
    ''' and 100 give a span of 110 and a gap of (110 - 40) / 2 = 35. The new X values are 0, 45 and
    ''' 100.
    ''' </summary>
    Private Sub DistributeHorizontal()

        Try
            If SelectedObjects.Count < 3 Then Return

            ' Sort objects by X position
            Dim sorted = SelectedObjects.OrderBy(Function(o) o.GetBounds().X).ToList()

            ' Bounds of first and last
            Dim totalLeft As Integer = sorted.First().GetBounds().X
            Dim totalRight As Integer = sorted.Last().GetBounds().Right

            ' Total width of all objects
            Dim totalWidth As Integer = sorted.Sum(Function(o) o.GetBounds().Width)

            ' Calculate spacing between objects
            Dim spacing As Double = (totalRight - totalLeft - totalWidth) / (sorted.Count - 1)

            ' Starting point
            Dim currentX As Integer = totalLeft

            For Each obj In sorted
                obj.X = currentX
                ' Adding the Double spacing converts currentX back to Integer on each step. A
                ' fractional gap is rounded per object, so gaps may differ by one unit.
                currentX += obj.GetBounds().Width + spacing
            Next

            SaveSnapshot()

            Me.Invalidate()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Vertical counterpart of DistributeHorizontal. The top and bottom objects stay put, and the
    ''' others are spaced with equal vertical gaps.
    ''' </summary>
    Private Sub DistributeVertical()

        Try
            If SelectedObjects.Count < 3 Then Return

            ' Sort objects by Y position
            Dim sorted = SelectedObjects.OrderBy(Function(o) o.GetBounds().Y).ToList()

            ' Bounds of first and last
            Dim totalTop As Integer = sorted.First().GetBounds().Y
            Dim totalBottom As Integer = sorted.Last().GetBounds().Bottom

            ' Total height of all objects
            Dim totalHeight As Integer = sorted.Sum(Function(o) o.GetBounds().Height)

            ' Calculate spacing between objects
            Dim spacing As Double = (totalBottom - totalTop - totalHeight) / (sorted.Count - 1)

            ' Starting point
            Dim currentY As Integer = totalTop

            For Each obj In sorted
                obj.Y = currentY
                currentY += obj.GetBounds().Height + spacing
            Next

            SaveSnapshot()

            Me.Invalidate()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Copies into a list owned by the canvas, not the system clipboard. Objects are cloned at copy
    ''' time, so later edits to the originals do not change what gets pasted.
    ''' </summary>
    Public Sub CopySelection()

        Try
            ClipboardObjects.Clear()

            For Each obj In SelectedObjects
                ClipboardObjects.Add(obj.Clone())
            Next

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Each paste clones the stored clones again, so repeated pastes produce independent objects.
    ''' Every copy is offset 20 units right and down from the copied position and gets its own
    ''' ZOrder on top.
    ''' </summary>
    Public Sub PasteSelection()

        Try
            If ClipboardObjects.Count = 0 Then Return

            SelectedObjects.Clear()

            For Each obj In ClipboardObjects
                Dim copy = obj.Clone()

                copy.X += 20
                copy.Y += 20
                ' The copy is added to the screen before the next copy is handled, so
                ' GetNextZOrder gives each pasted object a higher value than the one before.
                copy.ZOrder = GetNextZOrder()

                If TypeOf copy Is LineObject Then
                    Dim line = DirectCast(copy, LineObject)
                    line.X2 += 20
                    line.Y2 += 20
                End If

                CurrentScreen.Objects.Add(copy)
                SelectedObjects.Add(copy)
                ' The pasted objects become the selection, and the last one becomes the primary
                ' SelectedObject.
                SelectedObject = copy
            Next

            SortObjectsByZOrder()

            SaveSnapshot()

            Me.Invalidate()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Removes the selected top-level objects from the screen. The loop runs over a copy of the
    ''' selection, so the list being enumerated is not changed during the loop.
    ''' </summary>
    Public Sub DeleteSelection()

        Try
            If SelectedObjects.Count = 0 Then Return

            For Each obj In SelectedObjects.ToList()
                CurrentScreen.Objects.Remove(obj)
            Next

            SelectedObjects.Clear()
            SelectedObject = Nothing

            SaveSnapshot()

            Me.Invalidate()

            RaiseEvent ObjectSelected()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Raised after clicks, deletes, ungrouping and snapshot loads. Listeners read SelectedObject
    ''' and SelectedObjects to see the new state.
    ''' </summary>
    Public Event ObjectSelected()

    ''' <summary>
    ''' Drawing tools that can be assigned to CurrentMode. Only Rectangle, Circle and Line get mouse
    ''' handling in this class.
    ''' </summary>
    Public Enum ToolMode As Integer
        None = 0
        Rectangle
        Circle
        Line
        Text
        Button
        Tank

    End Enum

    Public Sub ZoomIn()
        Try
            ' Find current zoom level index
            Dim currentIndex As Integer = Array.IndexOf(ZoomLevels, _zoomFactor)

            ' Array.IndexOf needs an exact Single match. A zoom not in the list, such as 0.6
            ' after ZoomToFit, steps up from the largest level below it, to 0.75. At the top
            ' level the zoom stays unchanged.
            If currentIndex < 0 Then currentIndex = Array.FindLastIndex(ZoomLevels, Function(z) z < _zoomFactor)
            If currentIndex < ZoomLevels.Length - 1 Then
                ZoomFactor = ZoomLevels(currentIndex + 1)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Steps to the next lower zoom level. At 0.25 there is no lower level, so the zoom is
    ''' unchanged. A zoom outside the list, such as 0.6, falls back to the largest level below it,
    ''' 0.5.
    ''' </summary>
    Public Sub ZoomOut()
        Try
            ' Find current zoom level index
            Dim currentIndex As Integer = Array.IndexOf(ZoomLevels, _zoomFactor)

            If currentIndex > 0 Then
                ZoomFactor = ZoomLevels(currentIndex - 1)
            Else
                ' Handle case where current zoom is not in predefined levels
                ' Find the largest zoom level smaller than current
                For i As Integer = ZoomLevels.Length - 1 To 0 Step -1
                    If ZoomLevels(i) < _zoomFactor Then
                        ZoomFactor = ZoomLevels(i)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Any value is accepted here and then clamped by the ZoomFactor setter to the 0.25 to 4 range.
    ''' </summary>
    Public Sub ZoomTo(zoomLevel As Single)
        Try
            ZoomFactor = zoomLevel
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ZoomReset()
        Try
            ZoomFactor = 1.0F
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Picks the zoom at which the whole screen fits in the parent's client area. For example, a
    ''' 1600x900 screen in an 800x600 parent gives min(0.5, 0.667) = 0.5. The result usually is not
    ''' one of ZoomLevels, and ZoomIn and ZoomOut handle that case.
    ''' </summary>
    Public Sub ZoomToFit()
        Try
            If CurrentScreen Is Nothing OrElse Parent Is Nothing Then Return

            ' Calculate zoom factor to fit entire screen in view
            Dim parentWidth As Integer = Parent.ClientSize.Width
            Dim parentHeight As Integer = Parent.ClientSize.Height

            Dim zoomX As Double = parentWidth / CurrentScreen.Width
            Dim zoomY As Double = parentHeight / CurrentScreen.Height

            ' Use the smaller zoom factor to ensure entire screen fits
            ZoomFactor = CSng(Math.Min(zoomX, zoomY))
        Catch ex As Exception
        End Try
    End Sub

#Region "Zoom levels, dirty region"

    Private _zoomFactor As Single = 1.0F
    Private _minZoom As Single = 0.25F
    Private _maxZoom As Single = 4.0F
    ''' <summary>
    ''' Ordered from smallest to largest. ZoomIn and ZoomOut step through adjacent entries and rely
    ''' on exact Single matches.
    ''' </summary>
    Public ReadOnly Property ZoomLevels As Single() = {0.25F, 0.5F, 0.75F, 1.0F, 1.25F, 1.5F, 2.0F, 3.0F, 4.0F}

    ''' <summary>
    ''' Mark the "dirty" region (area that needs to be redrawn)
    ''' </summary>
    Public Sub MarkDirty(Optional region As Rectangle = Nothing)
        Try
            _isDirty = True
            If region.IsEmpty Then
                _dirtyRegion = Me.ClientRectangle
            Else
                ' Combine with previous dirty area
                If _dirtyRegion.IsEmpty Then
                    _dirtyRegion = region
                Else
                    _dirtyRegion = Rectangle.Union(_dirtyRegion, region)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private _isDirty As Boolean = True
    Private _dirtyRegion As Rectangle = Rectangle.Empty

    Private _snapshotThrottle As DateTime = DateTime.MinValue
    Private Const SNAPSHOT_THROTTLE_MS As Integer = 100

#End Region

#Region " Zoom properties "
    ''' <summary>
    ''' The setter clamps to the _minZoom to _maxZoom range, then resizes the panel and repaints.
    ''' Every zoom method goes through it.
    ''' </summary>
    Public Property ZoomFactor As Single
        Get
            Return _zoomFactor
        End Get
        Set(value As Single)
            _zoomFactor = Math.Max(_minZoom, Math.Min(_maxZoom, value))
            UpdateCanvasSize()
            Invalidate()
        End Set
    End Property
#End Region

#Region "Screen, property, current types, selected objects"

    ''' <summary>
    ''' Hidden from designer serialization, so the Visual Studio designer does not write these
    ''' runtime collections into generated form code.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property Objects As New List(Of GraphicObject)

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property CurrentScreen As New ScadaScreen

    Public Property PendingControlType As Type = Nothing

    ''' <summary>
    ''' SelectedObject is the primary object that gets resize handles and z-order commands.
    ''' SelectedObjects is the full multi-selection used for moving, aligning, copying and deleting.
    ''' The mouse handlers keep the primary object inside the list.
    ''' </summary>
    Public SelectedObject As GraphicObject = Nothing
    Public SelectedObjects As New List(Of GraphicObject)

#End Region

#Region "Moving"
    Private IsMoving As Boolean = False
    Private MoveStartPoint As Point
#End Region

#Region "Rubber band selection"
    Private IsSelecting As Boolean = False
    Private SelectionStart As Point
    Private SelectionRect As Rectangle
#End Region

#Region "Variables for draw rectangle, circle, line, ..."

    ''' <summary>
    ''' Set from outside to arm a drawing tool. OnMouseUp resets it to None after one shape is
    ''' committed.
    ''' </summary>
    Public CurrentMode As ToolMode = ToolMode.None
    Private IsDrawing As Boolean = False
    Private StartPoint As Point
    ''' <summary>
    ''' The shape being drawn. It is painted but not on the screen until OnMouseUp adds it.
    ''' </summary>
    Private PreviewObject As GraphicObject = Nothing

#End Region

#Region "Resizing, moving"

    Private IsResizing As Boolean = False
    ''' <summary>
    ''' Handle index from GetResizeHandles while a resize drag is active, and -1 otherwise.
    ''' </summary>
    Private ResizeHandleIndex As Integer = -1

    Private ClipboardObjects As New List(Of GraphicObject)

#End Region

#Region "Undo/Redo"
    ''' <summary>
    ''' Stores the JSON snapshots pushed by SaveSnapshot and hands them back for Ctrl+Z and Ctrl+Y.
    ''' </summary>
    Public UndoMgr As New UndoManager
#End Region

#Region "Canvas coordinate system"
    ' Helper methods to convert between screen and canvas coordinates with zoom
    Private Function ScreenToCanvas(screenPoint As Point) As Point
        ' Divides panel pixels by the zoom. CInt rounds to the nearest integer, so at zoom 1.5 a
        ' pixel X of 100 becomes canvas 67.
        Return New Point(
        CInt(screenPoint.X / _zoomFactor),
        CInt(screenPoint.Y / _zoomFactor))
    End Function

    ''' <summary>
    ''' Scales the size as well as the position, so the rectangle keeps its shape at any zoom.
    ''' </summary>
    Private Function ScreenToCanvas(screenRect As Rectangle) As Rectangle
        Return New Rectangle(
        CInt(screenRect.X / _zoomFactor),
        CInt(screenRect.Y / _zoomFactor),
        CInt(screenRect.Width / _zoomFactor),
        CInt(screenRect.Height / _zoomFactor))
    End Function

    ''' <summary>
    ''' Inverse of ScreenToCanvas. Used for handle rectangles and invalidation areas, which are
    ''' compared or drawn in panel pixels.
    ''' </summary>
    Private Function CanvasToScreen(canvasPoint As Point) As Point
        Return New Point(
        CInt(canvasPoint.X * _zoomFactor),
        CInt(canvasPoint.Y * _zoomFactor))
    End Function

    Private Function CanvasToScreen(canvasRect As Rectangle) As Rectangle
        Return New Rectangle(
        CInt(canvasRect.X * _zoomFactor),
        CInt(canvasRect.Y * _zoomFactor),
        CInt(canvasRect.Width * _zoomFactor),
        CInt(canvasRect.Height * _zoomFactor))
    End Function
#End Region

End Class
