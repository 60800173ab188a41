' Represents a straight segment from (X, Y) to (X2, Y2) that draws itself with a styled pen and
' optional filled triangular arrowheads, answers hit tests, reports padded bounds, and moves or
' resizes by its endpoints. Draw sets up the pen from LineStyle, strokes the line, then hands off
' to DrawArrows, which calls DrawArrow once for each end selected. HitTest and GetBounds both work
' from the two endpoints plus a margin. SaveExtra and LoadExtra call the base first, then write or
' read the same keys.
Imports Newtonsoft
Imports Newtonsoft.Json.Linq
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D

<Serializable()>
Public Class LineObject
    Inherits GraphicObject

    Public Enum LineStyleEnum
        Solid
        Dash
        Dot
        DashDot
        DashDotDot
    End Enum

    Public Enum ArrowStyleEnum
        None
        Start
        [End]
        Both
    End Enum
    <Category("Style")>
    <Newtonsoft.Json.JsonConverter(GetType(JsonColorConverter))>
    Public Property BorderColor As Color

    <Category("Style")>
    Public Property BorderThickness As Integer

    <Category("Style")>
    <Description("Line style (Solid, Dash, Dot, etc.)")>
    Public Property LineStyle As LineStyleEnum

    <Category("Style")>
    <Description("Arrow position (None, Start, End, Both)")>
    Public Property ArrowStyle As ArrowStyleEnum

    <Category("Style")>
    <Description("Size of arrow head in pixels")>
    Public Property ArrowSize As Integer

    ' X2,Y2
    Public Property X2 As Integer
    Public Property Y2 As Integer

    Public Sub New()
        BorderColor = Color.Black
        BorderThickness = 2
        LineStyle = LineStyleEnum.Solid
        ArrowStyle = ArrowStyleEnum.None
        ArrowSize = 10
        ObjectType = "line"
        ' Width and Height stay zero because drawing, hit testing and bounds all use the two
        ' endpoints instead.
        Width = 0
        Height = 0
    End Sub
    Public Overrides Sub Draw(g As Graphics)
        Using p As New Pen(BorderColor, CSng(BorderThickness))
            p.StartCap = LineCap.Round
            p.EndCap = LineCap.Round
            ' Each enum member maps to the DashStyle of the same name, and a value outside the
            ' enum leaves the pen's default solid style.
            Select Case LineStyle
                Case LineStyleEnum.Solid
                    p.DashStyle = DashStyle.Solid

                Case LineStyleEnum.Dash
                    p.DashStyle = DashStyle.Dash

                Case LineStyleEnum.Dot
                    p.DashStyle = DashStyle.Dot

                Case LineStyleEnum.DashDot
                    p.DashStyle = DashStyle.DashDot

                Case LineStyleEnum.DashDotDot
                    p.DashStyle = DashStyle.DashDotDot

            End Select

            g.DrawLine(p, X, Y, X2, Y2)

            ' Arrows are drawn after the line so they sit on top of its ends.
            If ArrowStyle <> ArrowStyleEnum.None Then
                DrawArrows(g)
            End If

        End Using
    End Sub
    Private Sub DrawArrows(g As Graphics)

        ' For the start arrow the endpoints are passed in reverse, so that the tip lands on (X,
        ' Y).
        If ArrowStyle = ArrowStyleEnum.Start OrElse ArrowStyle = ArrowStyleEnum.Both Then
            DrawArrow(g, X2, Y2, X, Y)
        End If

        If ArrowStyle = ArrowStyleEnum.[End] OrElse ArrowStyle = ArrowStyleEnum.Both Then
            DrawArrow(g, X, Y, X2, Y2)
        End If

    End Sub
    Private Sub DrawArrow(g As Graphics, fromX As Integer, fromY As Integer, toX As Integer, toY As Integer)

        ' The angle points from the tail toward the tip, and the two base corners sit ArrowSize
        ' back from the tip at 30 degrees on either side. For example, from (0,0) to (10,0) with
        ' ArrowSize 10, the corners come out near (1.34, 5) and (1.34, -5).
        Dim angle As Double = Math.Atan2(toY - fromY, toX - fromX)
        Dim arrowAngle As Double = Math.PI / 6

        Dim arrowX2 As Double = toX - ArrowSize * Math.Cos(angle - arrowAngle)
        Dim arrowY2 As Double = toY - ArrowSize * Math.Sin(angle - arrowAngle)

        Dim arrowX3 As Double = toX - ArrowSize * Math.Cos(angle + arrowAngle)
        Dim arrowY3 As Double = toY - ArrowSize * Math.Sin(angle + arrowAngle)

        Dim points() As PointF = {
            New PointF(toX, toY),
            New PointF(CSng(arrowX2), CSng(arrowY2)),
            New PointF(CSng(arrowX3), CSng(arrowY3))
        }

        Using b As New SolidBrush(BorderColor)
            g.FillPolygon(b, points)
        End Using

        ' A 1-pixel outline in the same color is drawn over the filled triangle.
        Using p As New Pen(BorderColor, 1)
            g.DrawPolygon(p, points)
        End Using

    End Sub
    Public Overrides Function HitTest(p As Point) As Boolean

        ' This quick reject box is the segment's extent grown by 8 on every side, so points near
        ' the ends but past them are still bounded.
        Dim boundingBox As New Rectangle(
            Math.Min(X, X2) - 8,
            Math.Min(Y, Y2) - 8,
            Math.Max(X, X2) + 8 - (Math.Min(X, X2) - 8),
            Math.Max(Y, Y2) + 8 - (Math.Min(Y, Y2) - 8))

        If Not boundingBox.Contains(p) Then Return False

        Dim dx As Integer = X2 - X
        Dim dy As Integer = Y2 - Y

        ' A zero-length line would give a zero denominator below, so such a line is never hit.
        If dx = 0 AndAlso dy = 0 Then Return False

        ' This is the perpendicular distance from p to the infinite line through both endpoints.
        ' For example, with the line (0,0)-(10,0) and p = (5,3): |0 - 30 + 0 - 0| / 10 = 3, which
        ' counts as a hit.
        Dim distance As Double = Math.Abs(dy * p.X - dx * p.Y + X2 * Y - Y2 * X) /
                             Math.Sqrt(dx * dx + dy * dy)

        Return distance <= 8

    End Function
    Public Overrides Function GetBounds() As Rectangle

        ' The padding is at least the 8-pixel hit margin, and it grows when ArrowSize is larger so
        ' that arrowheads stay inside the bounds.
        Dim padding As Integer = Math.Max(8, ArrowSize)

        Dim x1 As Integer = Math.Min(X, X2) - padding
        Dim y1 As Integer = Math.Min(Y, Y2) - padding
        Dim maxX As Integer = Math.Max(X, X2) + padding
        Dim maxY As Integer = Math.Max(Y, Y2) + padding

        Return New Rectangle(x1, y1, maxX - x1, maxY - y1)

    End Function
    Public Overrides Sub Move(dx As Integer, dy As Integer)

        X += dx
        Y += dy
        X2 += dx
        Y2 += dy

    End Sub
    Public Overrides Sub Resize(handleIndex As Integer, pos As Point)

        ' Handle 0 moves the start point, and any other index moves the end point.
        If handleIndex = 0 Then
            X = pos.X
            Y = pos.Y
        Else
            X2 = pos.X
            Y2 = pos.Y
        End If

    End Sub
    Public Overrides Sub SaveExtra(jo As JObject)
        MyBase.SaveExtra(jo)

        ' The color is stored as an HTML string and the enums as their names, which LoadExtra
        ' parses back by name.
        jo("BorderColor") = ColorTranslator.ToHtml(BorderColor)
        jo("BorderThickness") = BorderThickness
        jo("X2") = X2
        jo("Y2") = Y2
        jo("LineStyle") = LineStyle.ToString()
        jo("ArrowStyle") = ArrowStyle.ToString()
        jo("ArrowSize") = ArrowSize

    End Sub
    Public Overrides Sub LoadExtra(tok As JObject)
        MyBase.LoadExtra(tok)

        ' A missing key keeps the current value, and an unrecognised enum name makes Enum.Parse
        ' throw.
        If tok("BorderColor") IsNot Nothing Then BorderColor = ColorTranslator.FromHtml(tok.Value(Of String)("BorderColor"))
        If tok("BorderThickness") IsNot Nothing Then BorderThickness = tok.Value(Of Integer)("BorderThickness")
        If tok("X2") IsNot Nothing Then X2 = tok.Value(Of Integer)("X2")
        If tok("Y2") IsNot Nothing Then Y2 = tok.Value(Of Integer)("Y2")
        If tok("LineStyle") IsNot Nothing Then LineStyle = CType([Enum].Parse(GetType(LineStyleEnum), tok.Value(Of String)("LineStyle")), LineStyleEnum)
        If tok("ArrowStyle") IsNot Nothing Then ArrowStyle = CType([Enum].Parse(GetType(ArrowStyleEnum), tok.Value(Of String)("ArrowStyle")), ArrowStyleEnum)
        If tok("ArrowSize") IsNot Nothing Then ArrowSize = tok.Value(Of Integer)("ArrowSize")

    End Sub

End Class
