' Stand-in for the chart control of System.Windows.Forms.DataVisualization, which Mono ships only
' as a skeleton (a ChartArea there has no axes). It holds only the members that the trend views
' call and draws a plain line chart: title, legend, axes with labels and grids, the series with
' their markers, a user selection that zooms the X axis (raising AxisViewChanged), and SaveImage of
' what it draws. Setting an axis' range or interval, or a grid on or off, redraws it.
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum ChartDashStyle
        NotSet
        Dash
        DashDot
        DashDotDot
        Dot
        Solid
    End Enum

    Public Enum SeriesChartType
        Point
        Line
    End Enum

    Public Enum MarkerStyle
        None
        Square
        Circle
        Diamond
        Triangle
        Cross
    End Enum

    Public Enum AxisType
        Primary
        Secondary
    End Enum

    Public Enum AxisEnabled
        Auto
        [True]
        [False]
    End Enum

    Public Enum IntervalAutoMode
        FixedCount
        VariableCount
    End Enum

    Public Enum ScrollBarButtonStyles
        None
        ResetZoom
        SmallScroll
        All
    End Enum

    Public Enum Docking
        Top
        Right
        Bottom
        Left
    End Enum

    Public Enum DateTimeIntervalType
        Auto
        Number
        Years
        Months
        Weeks
        Days
        Hours
        Minutes
        Seconds
        Milliseconds
        NotSet
    End Enum

    Public Enum ChartImageFormat
        Jpeg
        Png
        Bmp
    End Enum

    ''' <summary>
    ''' A position in percent of the chart's size.
    ''' </summary>
    Public Class ElementPosition
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single
        Public Property Height As Single

        Public Function ToRectangleF() As RectangleF
            Return New RectangleF(X, Y, Width, Height)
        End Function
    End Class

    Public Class Grid
        Friend Owner As Axis
        Private _enabled As Boolean = True

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                Owner?.Changed()
            End Set
        End Property
        Public Property LineColor As Color = Color.Black
        Public Property LineDashStyle As ChartDashStyle = ChartDashStyle.Solid
        Public Property LineWidth As Integer = 1
        ''' <summary>
        ''' In days for date axes; 0 takes the axis interval.
        ''' </summary>
        Public Property Interval As Double
        Public Property IntervalType As DateTimeIntervalType = DateTimeIntervalType.Auto
    End Class

    Public Class LabelStyle
        Public Property Format As String = ""
    End Class

    Public Class AxisScrollBar
        Public Property Enabled As Boolean
        Public Property ButtonStyle As ScrollBarButtonStyles
    End Class

    Public Class Cursor
        ''' <summary>
        ''' IsUserEnabled draws nothing in this stub, which never shows a cursor line. The library
        ''' chart shows a cursor where the user clicks.
        ''' </summary>
        Public Property IsUserEnabled As Boolean
        Public Property IsUserSelectionEnabled As Boolean
        Public Property LineColor As Color = Color.Red
        Public Property LineDashStyle As ChartDashStyle = ChartDashStyle.Solid
        Public Property LineWidth As Integer = 1
        Public Property SelectionColor As Color = Color.LightGray
    End Class

    ''' <summary>
    ''' The part of an axis in view: the whole axis until Zoom narrows it.
    ''' </summary>
    Public Class AxisScaleView
        Private ReadOnly owner As Axis
        Private viewMin As Double = Double.NaN
        Private viewMax As Double = Double.NaN

        Friend Sub New(axis As Axis)
            owner = axis
        End Sub

        Public Property Zoomable As Boolean = True

        Public ReadOnly Property IsZoomed As Boolean
            Get
                Return Not Double.IsNaN(viewMin)
            End Get
        End Property

        Public ReadOnly Property ViewMinimum As Double
            Get
                Return If(IsZoomed, viewMin, owner.ActualMinimum)
            End Get
        End Property

        Public ReadOnly Property ViewMaximum As Double
            Get
                Return If(IsZoomed, viewMax, owner.ActualMaximum)
            End Get
        End Property

        Public Sub Zoom(viewStart As Double, viewEnd As Double)
            viewMin = Math.Min(viewStart, viewEnd)
            viewMax = Math.Max(viewStart, viewEnd)
            owner.Changed()
            owner.ViewChanged()
        End Sub

        ''' <summary>
        ''' ZoomReset here drops the whole zoom at once. The library's ZoomReset() steps back only
        ''' one level of its zoom history.
        ''' </summary>
        Public Sub ZoomReset()
            viewMin = Double.NaN
            viewMax = Double.NaN
            owner.Changed()
            owner.ViewChanged()
        End Sub
    End Class

    Public Class Axis
        Friend Chart As Chart
        Friend ReadOnly IsVertical As Boolean
        Friend ActualMinimum As Double = 0
        Friend ActualMaximum As Double = 1
        ''' <summary>
        ''' The plot area in pixels, from the last drawing.
        ''' </summary>
        Friend PlotArea As Rectangle = New Rectangle(0, 0, 1, 1)

        Friend Sub New(vertical As Boolean)
            IsVertical = vertical
            ScaleView = New AxisScaleView(Me)
            MajorGrid.Owner = Me
            MinorGrid.Owner = Me
        End Sub

        Public Property Title As String = ""
        Public Property TitleFont As Font = New Font(FontFamily.GenericSansSerif, 8)
        Public Property Enabled As AxisEnabled = AxisEnabled.Auto
        Public Property MajorGrid As New Grid()
        Public Property MinorGrid As New Grid() With {.Enabled = False}
        Public Property LabelStyle As New LabelStyle()
        Public Property IntervalAutoMode As IntervalAutoMode
        Public Property ScrollBar As New AxisScrollBar()
        Public ReadOnly Property ScaleView As AxisScaleView
        Private _minimum As Double = Double.NaN
        Private _maximum As Double = Double.NaN
        Private _interval As Double

        ''' <summary>
        ''' NaN leaves the end to the data.
        ''' </summary>
        Public Property Minimum As Double
            Get
                Return _minimum
            End Get
            Set(value As Double)
                _minimum = value
                Changed()
            End Set
        End Property

        Public Property Maximum As Double
            Get
                Return _maximum
            End Get
            Set(value As Double)
                _maximum = value
                Changed()
            End Set
        End Property

        Public Property Interval As Double
            Get
                Return _interval
            End Get
            Set(value As Double)
                _interval = value
                Changed()
            End Set
        End Property
        ''' <summary>
        ''' IntervalType is never read in this stub. In the library it sets the unit that Interval
        ''' is counted in.
        ''' </summary>
        Public Property IntervalType As DateTimeIntervalType = DateTimeIntervalType.Auto

        Friend Sub Changed()
            Chart?.Invalidate()
        End Sub

        ''' <summary>
        ''' A change of the X view (a zoom or its reset) is told to the chart's listeners.
        ''' </summary>
        Friend Sub ViewChanged()
            If Not IsVertical Then Chart?.OnAxisViewChanged()
        End Sub

        Public Function PixelPositionToValue(position As Double) As Double
            If IsVertical Then Return ScaleView.ViewMinimum + (PlotArea.Bottom - position) / PlotArea.Height * (ScaleView.ViewMaximum - ScaleView.ViewMinimum)
            Return ScaleView.ViewMinimum + (position - PlotArea.Left) / PlotArea.Width * (ScaleView.ViewMaximum - ScaleView.ViewMinimum)
        End Function

        Public Function ValueToPixelPosition(value As Double) As Double
            Dim span = ScaleView.ViewMaximum - ScaleView.ViewMinimum
            If span = 0 Then span = 1
            Dim fraction = (value - ScaleView.ViewMinimum) / span
            If IsVertical Then Return PlotArea.Bottom - fraction * PlotArea.Height
            Return PlotArea.Left + fraction * PlotArea.Width
        End Function

        ''' <summary>
        ''' Tick values across the view: every Interval (days for dates) where one is set, else
        ''' five steps; a view that holds fewer than two gets its two ends.
        ''' </summary>
        Friend Function Ticks(interval As Double) As List(Of Double)
            Dim low = ScaleView.ViewMinimum, high = ScaleView.ViewMaximum
            If interval <= 0 OrElse (high - low) / interval > 60 Then interval = (high - low) / 5
            Dim result As New List(Of Double)
            If interval <= 0 Then Return result
            Dim v = Math.Ceiling(low / interval - 0.000001) * interval
            While v <= high + interval * 0.000001
                result.Add(v)
                v += interval
            End While
            If result.Count < 2 Then Return New List(Of Double) From {low, high}
            Return result
        End Function

        Friend Function LabelFor(value As Double, isDate As Boolean) As String
            ' With no Format set, date labels here always read dd/MM HH:mm. The library picks a
            ' date format to suit the interval.
            If isDate Then Return DateTime.FromOADate(value).ToString(If(LabelStyle.Format = "", "dd/MM HH:mm", LabelStyle.Format))
            Return value.ToString(If(LabelStyle.Format = "", "0.##", LabelStyle.Format))
        End Function
    End Class

    Public Class ViewEventArgs
        Inherits EventArgs
    End Class

    Public Class ChartArea
        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Property Name As String = ""
        Public ReadOnly Property AxisX As New Axis(False)
        Public ReadOnly Property AxisY As New Axis(True)
        Public ReadOnly Property AxisY2 As New Axis(True) With {.Enabled = AxisEnabled.False}
        Public ReadOnly Property CursorX As New Cursor()
        Public ReadOnly Property CursorY As New Cursor()
        Public Property BackColor As Color = Color.White
        Public ReadOnly Property Position As New ElementPosition()
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double() = {0}
        ''' <summary>
        ''' None takes the series' marker.
        ''' </summary>
        Public Property MarkerStyle As MarkerStyle = MarkerStyle.None
        Public Property MarkerColor As Color = Color.Empty
        Public Property MarkerSize As Integer
        Public Property ToolTip As String = ""

        ''' <summary>
        ''' A date X is kept as its OLE automation date.
        ''' </summary>
        Public Sub SetValueXY(xValue As Object, ParamArray yValue As Object())
            Me.XValue = If(TypeOf xValue Is DateTime, CDate(xValue).ToOADate(), Convert.ToDouble(xValue))
            YValues = yValue.Select(Function(v) Convert.ToDouble(v)).ToArray()
        End Sub
    End Class

    Public Class Series
        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Property Name As String = ""
        Public Property ChartType As SeriesChartType = SeriesChartType.Line
        Public Property BorderWidth As Integer = 1
        Public Property Color As Color = Color.Blue
        Public Property MarkerStyle As MarkerStyle = MarkerStyle.None
        Public Property MarkerSize As Integer = 5
        Public Property YAxisType As AxisType = AxisType.Primary
        Public Property Enabled As Boolean = True
        ''' <summary>
        ''' Points is a plain collection here, so adding points does not redraw the chart. In the
        ''' library, a change to a series' points redraws it.
        ''' </summary>
        Public ReadOnly Property Points As New Collection(Of DataPoint)
    End Class

    Public Class Legend
        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Property Name As String = ""
        Public Property Docking As Docking = Docking.Right
        Public Property Alignment As StringAlignment = StringAlignment.Near
        Public Property Font As Font = New Font(FontFamily.GenericSansSerif, 8)
        Public Property BackColor As Color = Color.Transparent
    End Class

    Public Class Title
        Public Property Text As String = ""
        Public Property Font As Font = New Font(FontFamily.GenericSansSerif, 8)
        Public Property ForeColor As Color = Color.Black
    End Class

    ''' <summary>
    ''' A collection that redraws its chart when it changes, with items also found by name.
    ''' </summary>
    Public Class ChartElementCollection(Of T)
        Inherits Collection(Of T)
        Private ReadOnly owner As Chart
        Private ReadOnly nameOfItem As Func(Of T, String)

        Friend Sub New(chart As Chart, getName As Func(Of T, String))
            owner = chart
            nameOfItem = getName
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                Return Me.First(Function(e) nameOfItem(e) = name)
            End Get
        End Property

        ''' <summary>
        ''' Only adding and clearing redraw the chart here. Removing or replacing an item leaves the
        ''' old drawing until something else invalidates it. The library redraws after any change to
        ''' these collections.
        ''' </summary>
        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            owner.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            owner.Invalidate()
        End Sub
    End Class

    Public Class Chart
        Inherits Control

        Private selectionStart As Integer = -1
        Private selectionEnd As Integer = -1

        Public ReadOnly Property ChartAreas As ChartElementCollection(Of ChartArea)
        Public ReadOnly Property Series As ChartElementCollection(Of Series)
        Public ReadOnly Property Legends As ChartElementCollection(Of Legend)
        Public ReadOnly Property Titles As ChartElementCollection(Of Title)
        Public Property BorderlineColor As Color = Color.Empty
        Public Property BorderlineWidth As Integer = 1
        Public Property BorderlineDashStyle As ChartDashStyle = ChartDashStyle.NotSet

        Public Event AxisViewChanged As EventHandler(Of ViewEventArgs)

        Friend Sub OnAxisViewChanged()
            RaiseEvent AxisViewChanged(Me, New ViewEventArgs())
        End Sub

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
            ChartAreas = New ChartElementCollection(Of ChartArea)(Me, Function(a) a.Name)
            Series = New ChartElementCollection(Of Series)(Me, Function(s) s.Name)
            Legends = New ChartElementCollection(Of Legend)(Me, Function(l) l.Name)
            ' Titles are found by their Text in this stub. The library's Title has its own Name,
            ' which lookups by name use.
            Titles = New ChartElementCollection(Of Title)(Me, Function(t) t.Text)
        End Sub

        Public Sub SaveImage(imageFileName As String, format As ChartImageFormat)
            Using bmp As New Bitmap(Math.Max(Width, 1), Math.Max(Height, 1))
                Using g = Graphics.FromImage(bmp)
                    Draw(g)
                End Using
                Dim imageFormat = If(format = ChartImageFormat.Jpeg, Imaging.ImageFormat.Jpeg, If(format = ChartImageFormat.Bmp, Imaging.ImageFormat.Bmp, Imaging.ImageFormat.Png))
                bmp.Save(imageFileName, imageFormat)
            End Using
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Draw(e.Graphics)
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Invalidate()
        End Sub

        Private Shared Function ToDashStyle(style As ChartDashStyle) As DashStyle
            Select Case style
                Case ChartDashStyle.Dash : Return DashStyle.Dash
                Case ChartDashStyle.DashDot : Return DashStyle.DashDot
                Case ChartDashStyle.DashDotDot : Return DashStyle.DashDotDot
                Case ChartDashStyle.Dot : Return DashStyle.Dot
                Case Else : Return DashStyle.Solid
            End Select
        End Function

        ''' <summary>
        ''' Places the plot under the titles and legend, and sets each axis' data range and the
        ''' area's position from it.
        ''' </summary>
        Private Function UpdateLayout() As Rectangle
            Dim top = 4 + Titles.Sum(Function(t) t.Font.Height + 4)
            If Legends.Count > 0 AndAlso Series.Count > 0 Then top += Legends(0).Font.Height + 6
            Dim plot As New Rectangle(70, top + 10, Math.Max(Width - 100, 10), Math.Max(Height - top - 70, 10))
            If ChartAreas.Count = 0 Then Return plot
            Dim area = ChartAreas(0)
            area.Position.X = plot.X * 100.0F / Math.Max(Width, 1)
            area.Position.Y = plot.Y * 100.0F / Math.Max(Height, 1)
            area.Position.Width = plot.Width * 100.0F / Math.Max(Width, 1)
            area.Position.Height = plot.Height * 100.0F / Math.Max(Height, 1)
            SetRange(area.AxisX, Series.Where(Function(s) s.Enabled).SelectMany(Function(s) s.Points).Select(Function(p) p.XValue))
            SetRange(area.AxisY, Series.Where(Function(s) s.YAxisType = AxisType.Primary).SelectMany(Function(s) s.Points).Select(Function(p) p.YValues(0)))
            SetRange(area.AxisY2, Series.Where(Function(s) s.YAxisType = AxisType.Secondary).SelectMany(Function(s) s.Points).Select(Function(p) p.YValues(0)))
            For Each axis In {area.AxisX, area.AxisY, area.AxisY2}
                axis.Chart = Me
                axis.PlotArea = plot
            Next
            Return plot
        End Function

        Private Sub Draw(g As Graphics)
            g.Clear(BackColor)
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim plot = UpdateLayout()
            Dim top = 4
            For Each t In Titles
                g.DrawString(t.Text, t.Font, New SolidBrush(t.ForeColor), New RectangleF(0, top, Width, t.Font.Height + 4), New StringFormat With {.Alignment = StringAlignment.Center})
                top += t.Font.Height + 4
            Next
            ' Only the first legend is used, and it is always drawn in a row above the plot. Its
            ' Docking is ignored, unlike the library, which places the legend by it.
            If Legends.Count > 0 Then
                Dim x = 10
                For Each s In Series
                    Using b As New SolidBrush(s.Color)
                        g.FillRectangle(b, x, top + 4, 12, 8)
                    End Using
                    g.DrawString(s.Name, Legends(0).Font, Brushes.Black, x + 16, top)
                    x += 30 + CInt(g.MeasureString(s.Name, Legends(0).Font).Width)
                Next
            End If
            If ChartAreas.Count = 0 Then Return

            ' Only the first ChartArea is drawn. The library draws every chart area in the
            ' collection.
            Dim area = ChartAreas(0)
            Using b As New SolidBrush(area.BackColor)
                g.FillRectangle(b, plot)
            End Using

            ' The X axis is always labelled as dates, while the library labels by the series' X
            ' value type. AxisY2 is never drawn, though the library shows a secondary axis that is
            ' enabled.
            DrawAxis(g, area.AxisX, plot, isDate:=True)
            DrawAxis(g, area.AxisY, plot, isDate:=False)
            g.DrawRectangle(Pens.Black, plot)
            Dim title = area.AxisX.Title
            g.DrawString(title, area.AxisX.TitleFont, Brushes.Black, New RectangleF(plot.Left, plot.Bottom + 34, plot.Width, 20), New StringFormat With {.Alignment = StringAlignment.Center})

            Dim state = g.Save()
            g.SetClip(plot)
            For Each s In Series.Where(Function(x) x.Enabled)
                Dim yAxis = If(s.YAxisType = AxisType.Secondary, area.AxisY2, area.AxisY)
                Dim pixels = s.Points.Select(Function(p) New PointF(CSng(area.AxisX.ValueToPixelPosition(p.XValue)), CSng(yAxis.ValueToPixelPosition(p.YValues(0))))).ToArray()
                If s.ChartType = SeriesChartType.Line AndAlso pixels.Length > 1 Then
                    Using pen As New Pen(s.Color, s.BorderWidth)
                        g.DrawLines(pen, pixels)
                    End Using
                End If
                For i = 0 To pixels.Length - 1
                    Dim p = s.Points(i)
                    DrawMarker(g, If(p.MarkerStyle = MarkerStyle.None, s.MarkerStyle, p.MarkerStyle),
                               If(p.MarkerColor.IsEmpty, s.Color, p.MarkerColor), If(p.MarkerSize > 0, p.MarkerSize, s.MarkerSize), pixels(i))
                Next
            Next
            If selectionStart >= 0 AndAlso selectionEnd >= 0 Then
                Using b As New SolidBrush(area.CursorX.SelectionColor)
                    g.FillRectangle(b, Math.Min(selectionStart, selectionEnd), plot.Top, Math.Abs(selectionEnd - selectionStart), plot.Height)
                End Using
            End If
            g.Restore(state)
            If BorderlineWidth > 0 AndAlso Not BorderlineColor.IsEmpty Then
                Using pen As New Pen(BorderlineColor, BorderlineWidth) With {.DashStyle = ToDashStyle(BorderlineDashStyle)}
                    g.DrawRectangle(pen, 0, 0, Width - 1, Height - 1)
                End Using
            End If
        End Sub

        Private Shared Sub SetRange(axis As Axis, values As IEnumerable(Of Double))
            Dim list = values.ToList()
            axis.ActualMinimum = If(Not Double.IsNaN(axis.Minimum), axis.Minimum, If(list.Count > 0, list.Min(), 0))
            axis.ActualMaximum = If(Not Double.IsNaN(axis.Maximum), axis.Maximum, If(list.Count > 0, list.Max(), 1))
            If axis.ActualMaximum <= axis.ActualMinimum Then axis.ActualMaximum = axis.ActualMinimum + 1
        End Sub

        Private Shared Sub DrawAxis(g As Graphics, axis As Axis, plot As Rectangle, isDate As Boolean)
            Dim font As New Font(FontFamily.GenericSansSerif, 7)
            If axis.MinorGrid.Enabled Then
                For Each v In axis.Ticks(If(axis.MinorGrid.Interval > 0, axis.MinorGrid.Interval, axis.Interval / 4))
                    DrawGridLine(g, axis, axis.MinorGrid, v, plot)
                Next
            End If
            For Each v In axis.Ticks(axis.Interval)
                If axis.MajorGrid.Enabled Then DrawGridLine(g, axis, axis.MajorGrid, v, plot)
                Dim pos = CSng(axis.ValueToPixelPosition(v))
                Dim label = axis.LabelFor(v, isDate)
                If axis.IsVertical Then
                    g.DrawString(label, font, Brushes.Black, New RectangleF(0, pos - 7, plot.Left - 4, 14), New StringFormat With {.Alignment = StringAlignment.Far})
                Else
                    g.DrawString(label, font, Brushes.Black, New RectangleF(pos - 40, plot.Bottom + 3, 80, 30), New StringFormat With {.Alignment = StringAlignment.Center})
                End If
            Next
        End Sub

        Private Shared Sub DrawGridLine(g As Graphics, axis As Axis, grid As Grid, value As Double, plot As Rectangle)
            Dim pos = CSng(axis.ValueToPixelPosition(value))
            Using pen As New Pen(grid.LineColor, grid.LineWidth) With {.DashStyle = ToDashStyle(grid.LineDashStyle)}
                If axis.IsVertical Then
                    g.DrawLine(pen, plot.Left, pos, plot.Right, pos)
                Else
                    g.DrawLine(pen, pos, plot.Top, pos, plot.Bottom)
                End If
            End Using
        End Sub

        Private Shared Sub DrawMarker(g As Graphics, style As MarkerStyle, color As Color, size As Integer, p As PointF)
            Dim r As New RectangleF(p.X - size / 2.0F, p.Y - size / 2.0F, size, size)
            Using b As New SolidBrush(color), pen As New Pen(color, 2)
                Select Case style
                    Case MarkerStyle.Circle : g.FillEllipse(b, r)
                    Case MarkerStyle.Square : g.FillRectangle(b, r)
                    ' Triangle is drawn as a diamond in this stub. The library draws a triangle.
                    Case MarkerStyle.Diamond, MarkerStyle.Triangle : g.FillPolygon(b, {New PointF(p.X, r.Top), New PointF(r.Right, p.Y), New PointF(p.X, r.Bottom), New PointF(r.Left, p.Y)})
                    Case MarkerStyle.Cross
                        g.DrawLine(pen, r.Left, r.Top, r.Right, r.Bottom)
                        g.DrawLine(pen, r.Left, r.Bottom, r.Right, r.Top)
                End Select
            End Using
        End Sub

        ''' <summary>
        ''' With CursorX.IsUserSelectionEnabled, dragging across the plot zooms the X axis to the
        ''' dragged range.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            ' Mono hands a press on a disabled child (such as a crosshair line) to the chart in the
            ' child's coordinates; the pointer tells where it was.
            Dim pointer = PointToClient(MousePosition)
            Dim child = GetChildAtPoint(pointer)
            Dim at = If(child IsNot Nothing AndAlso child.Visible AndAlso Not child.Enabled, pointer, e.Location)
            If e.Button = MouseButtons.Left AndAlso ChartAreas.Count > 0 AndAlso ChartAreas(0).CursorX.IsUserSelectionEnabled AndAlso UpdateLayout().Contains(at) Then
                selectionStart = at.X
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If selectionStart >= 0 Then
                selectionEnd = e.X
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If selectionStart >= 0 AndAlso Math.Abs(e.X - selectionStart) > 3 AndAlso ChartAreas(0).AxisX.ScaleView.Zoomable Then
                Dim x = ChartAreas(0).AxisX
                x.ScaleView.Zoom(x.PixelPositionToValue(selectionStart), x.PixelPositionToValue(e.X))
            End If
            selectionStart = -1
            selectionEnd = -1
            Invalidate()
        End Sub
    End Class
End Namespace
