''' <summary>
''' Run-time canvas of DebugScreen and RunTime: draws a loaded screen's objects as the designer
''' canvas does, hosts the live controls that objects create, runs click actions and hands each
''' changed tag to the objects bound to it through their TagList.
''' </summary>
Public Class RuntimeCanvas
    Inherits Panel

    ' Tag name -> the objects bound to it, each with the key its UpdateTag switches on.
    Private ReadOnly bindings As New Dictionary(Of String, List(Of KeyValuePair(Of GraphicObject, String)))(StringComparer.OrdinalIgnoreCase)

    Public Property CurrentScreen As ScadaScreen

    Public Sub New()
        DoubleBuffered = True
    End Sub

    ''' <summary>
    ''' Replaces the shown screen: old controls go, the new screen's controls are added, its
    ''' bindings are collected and given the tags' current values. Runs on the UI thread.
    ''' </summary>
    Public Function LoadScreenAsync(screen As ScadaScreen) As Task
        SuspendLayout()
        For Each ctrl In Controls.Cast(Of Control).ToList()
            ctrl.Dispose()
        Next
        Controls.Clear()
        bindings.Clear()

        CurrentScreen = screen
        If screen IsNot Nothing AndAlso screen.Objects IsNot Nothing Then
            For Each obj In screen.Objects.OrderBy(Function(o) o.ZOrder)
                AddObject(obj, Point.Empty)
            Next
        End If
        ResumeLayout()

        For Each tagName In bindings.Keys.ToList()
            Dim tag = TryCast(GlobalTags.TagDB.GetTag(tagName), TagValue)
            If tag IsNot Nothing AndAlso tag.Value IsNot Nothing Then UpdateBound(tagName, tag.Value)
        Next
        Invalidate()
        Return Task.CompletedTask
    End Function

    Private Sub AddObject(obj As GraphicObject, offset As Point)
        If obj.CreateAsRuntimeControl Then
            Dim ctrl = obj.CreateRuntimeControl()
            If ctrl IsNot Nothing Then
                ctrl.Left += offset.X
                ctrl.Top += offset.Y
                Controls.Add(ctrl)
            End If
        End If

        Dim tagListProperty = obj.GetType().GetProperty("TagList")
        If tagListProperty IsNot Nothing Then
            For Each kvp In CType(tagListProperty.GetValue(obj), Dictionary(Of String, String))
                If Not bindings.ContainsKey(kvp.Value) Then bindings(kvp.Value) = New List(Of KeyValuePair(Of GraphicObject, String))
                bindings(kvp.Value).Add(New KeyValuePair(Of GraphicObject, String)(obj, kvp.Key))
            Next
        End If

        Dim grp = TryCast(obj, GroupObject)
        If grp IsNot Nothing Then
            For Each child In grp.Children
                AddObject(child, New Point(offset.X + grp.X, offset.Y + grp.Y))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Gateways and stations are looked up by name like tags, so an object bound to one sees its
    ''' status.
    ''' </summary>
    Public Sub UpdateTags(changedTags As Dictionary(Of String, Object), changedGates As Dictionary(Of String, Object), changedDevices As Dictionary(Of String, Object))
        For Each changes In {changedTags, changedGates, changedDevices}
            If changes Is Nothing Then Continue For
            For Each kvp In changes
                UpdateBound(kvp.Key, kvp.Value)
            Next
        Next
        Invalidate()
    End Sub

    Private Sub UpdateBound(tagName As String, value As Object)
        Dim bound As List(Of KeyValuePair(Of GraphicObject, String)) = Nothing
        If value Is Nothing OrElse Not bindings.TryGetValue(tagName, bound) Then Return
        For Each b In bound
            Try
                CObj(b.Key).UpdateTag(b.Value, value)
            Catch ex As Exception
                Debug.WriteLine($"UpdateTag error on {tagName}: {ex.Message}")
            End Try
        Next
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If CurrentScreen Is Nothing OrElse CurrentScreen.Objects Is Nothing Then Return
        Dim g = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        DrawScreenBackground(g, ClientRectangle)
        For Each obj In CurrentScreen.Objects.OrderBy(Function(o) o.ZOrder)
            ' An object with a live control is shown by that control.
            If obj.CreateAsRuntimeControl Then Continue For
            Try
                obj.Draw(g)
            Catch ex As Exception
                Debug.WriteLine($"Draw error: {ex.Message}")
            End Try
        Next
    End Sub

    Private Sub DrawScreenBackground(g As Graphics, r As Rectangle)
        Select Case CurrentScreen.BackgroundMode
            Case ScadaScreen.ScreenBackgroundMode.Gradient
                Dim dir = Drawing2D.LinearGradientMode.Horizontal
                If CurrentScreen.GradientDir = ScadaScreen.GradientDirection.Vertical Then dir = Drawing2D.LinearGradientMode.Vertical
                If CurrentScreen.GradientDir = ScadaScreen.GradientDirection.Diagonal Then dir = Drawing2D.LinearGradientMode.ForwardDiagonal
                Using lgBrush As New Drawing2D.LinearGradientBrush(r, CurrentScreen.BackgroundColor, CurrentScreen.GradientColor, dir)
                    g.FillRectangle(lgBrush, r)
                End Using
            Case ScadaScreen.ScreenBackgroundMode.Image
                If IO.File.Exists(CurrentScreen.BackgroundImagePath) Then
                    Using img = Image.FromFile(CurrentScreen.BackgroundImagePath)
                        g.DrawImage(img, r)
                    End Using
                Else
                    g.FillRectangle(Brushes.DarkGray, r)
                End If
            Case Else
                Using sb As New SolidBrush(CurrentScreen.BackgroundColor)
                    g.FillRectangle(sb, r)
                End Using
        End Select
    End Sub

    ''' <summary>
    ''' The topmost object under the click runs its click action, as the designer's hit test
    ''' picks it.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        If CurrentScreen Is Nothing OrElse CurrentScreen.Objects Is Nothing Then Return
        Dim hit = CurrentScreen.Objects.OrderByDescending(Function(o) o.ZOrder).FirstOrDefault(Function(o) o.HitTest(e.Location))
        If hit IsNot Nothing AndAlso hit.IsClickable Then hit.ExecuteClickAction()
    End Sub
End Class
