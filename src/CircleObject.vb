Imports System.Drawing.Drawing2D
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.ComponentModel

''' <summary>
''' Circle shape whose geometry is held in Radius. X and Y are the top-left corner of its bounding
''' square, and Draw, HitTest and GetBounds all derive that square from Radius, not from Width and
''' Height.
''' </summary>
Public Class CircleObject
    Inherits GraphicObject

    Public Enum FillGradientDirection
        None
        Vertical
        Horizontal
        Diagonal
    End Enum

    <Category("Style"), JsonConverter(GetType(JsonColorConverter))>
    Public Property BorderColor As Color = Color.Black

    <Category("Style"), JsonConverter(GetType(JsonColorConverter))>
    Public Property FillColor As Color = Color.Transparent

    <Category("Style"), JsonConverter(GetType(JsonColorConverter))>
    Public Property FillGradientColor As Color = Color.White
    <Category("Style")>
    Public Property BorderThickness As Integer = 2

    <Category("Style")>
    Public Property FillGradientDir As FillGradientDirection = FillGradientDirection.None

    <Category("Appearance")>
    Public Property Radius As Integer = 30

    ''' <summary>
    ''' Width and Height start from the default Radius of 30, giving a 60 by 60 square. Resize and
    ''' Clone keep them in step with Radius afterwards.
    ''' </summary>
    Sub New()
        ObjectType = "circle"
        Me.Width = Radius * 2
        Me.Height = Radius * 2
    End Sub

    ''' <summary>
    ''' Fills first and strokes the border second, so the pen is painted over the edge of the fill.
    ''' FillColor is the only color when FillGradientDir is None and the start color of a gradient
    ''' otherwise.
    ''' </summary>
    Public Overrides Sub Draw(g As Graphics)
        Dim r = New Rectangle(X, Y, Radius * 2, Radius * 2)
        If FillGradientDir = FillGradientDirection.None Then
            Using br As New SolidBrush(FillColor)
                g.FillEllipse(br, r)
            End Using
        Else
            Dim mode As LinearGradientMode
            ' None never reaches this Select, so each remaining enum value sets mode.
            Select Case FillGradientDir
                Case FillGradientDirection.Horizontal
                    mode = LinearGradientMode.Horizontal
                Case FillGradientDirection.Vertical
                    mode = LinearGradientMode.Vertical
                Case FillGradientDirection.Diagonal
                    mode = LinearGradientMode.ForwardDiagonal
            End Select
            Using gBr As LinearGradientBrush = New LinearGradientBrush(r, FillColor, FillGradientColor, mode)
                g.FillEllipse(gBr, r)
            End Using
        End If
        Using pen As New Pen(BorderColor, BorderThickness)
            g.DrawEllipse(pen, r)
        End Using
    End Sub

    ''' <summary>
    ''' Compares the distance from the center with Radius, so the rim counts as a hit. With X=10,
    ''' Y=10 and Radius=30 the center is (40,40): point (61,61) is about 29.7 away and hits, while
    ''' (62,62) is about 31.1 away and misses.
    ''' </summary>
    Public Overrides Function HitTest(p As Point) As Boolean
        Dim cx As Integer = X + Radius
        Dim cy As Integer = Y + Radius
        Dim dist As Double = Math.Sqrt((p.X - cx) ^ 2 + (p.Y - cy) ^ 2)
        Return dist <= Radius
    End Function

    ''' <summary>
    ''' Keeps the center fixed and sets Radius to the center-to-pos distance along one axis. Handles
    ''' 0 and 2 use the vertical distance and handles 1 and 3 the horizontal one, while any other
    ''' index leaves Radius unchanged. Example: X=10, Y=10, Radius=30 with handle 3 dragged to
    ''' (100,40) gives Radius 60, X=-20, Y=-20, and Width and Height 120.
    ''' </summary>
    Public Overrides Sub Resize(handleIndex As Integer, pos As Point)
        Dim cx As Integer = X + Radius
        Dim cy As Integer = Y + Radius

        Select Case handleIndex
            Case 0
                Radius = Math.Abs(cy - pos.Y)
            Case 1
                Radius = Math.Abs(cx - pos.X)
            Case 2
                Radius = Math.Abs(pos.Y - cy)
            Case 3
                Radius = Math.Abs(pos.X - cx)

        End Select
        ' Prevents a zero-size circle when a handle is dragged onto the center.
        If Radius < 1 Then Radius = 1

        X = cx - Radius
        Y = cy - Radius
        Width = Radius * 2
        Height = Radius * 2
    End Sub

    Public Overrides Function GetBounds() As Rectangle
        Return New Rectangle(X, Y, Radius * 2, Radius * 2)
    End Function

    Public Overrides Function Clone() As GraphicObject
        Dim c As New CircleObject()
        c.X = Me.X
        c.Y = Me.Y
        c.Radius = Me.Radius
        c.Width = Me.Radius * 2
        c.Height = Me.Radius * 2
        c.BorderColor = Me.BorderColor
        c.BorderThickness = Me.BorderThickness
        c.FillColor = Me.FillColor
        c.FillGradientColor = Me.FillGradientColor
        c.FillGradientDir = Me.FillGradientDir
        Return c
    End Function

    ''' <summary>
    ''' Colors are written as HTML color strings and the direction as its enum name, which are the
    ''' forms LoadExtra parses back.
    ''' </summary>
    Public Overrides Sub SaveExtra(jo As JObject)
        jo("Radius") = Radius
        jo("BorderColor") = ColorTranslator.ToHtml(BorderColor)
        jo("FillColor") = ColorTranslator.ToHtml(FillColor)
        jo("FillGradientColor") = ColorTranslator.ToHtml(FillGradientColor)
        jo("FillGradientDir") = FillGradientDir.ToString()
        jo("BorderThickness") = BorderThickness
    End Sub

    ''' <summary>
    ''' LoadObject calls this after it sets the base fields, so the Radius read here decides the
    ''' drawn size. Enum.Parse throws on a missing or unknown direction name.
    ''' </summary>
    Public Overrides Sub LoadExtra(tok As JObject)
        Radius = tok("Radius")
        BorderColor = ColorTranslator.FromHtml(tok.Value(Of String)("BorderColor"))
        FillColor = ColorTranslator.FromHtml(tok.Value(Of String)("FillColor"))
        FillGradientColor = ColorTranslator.FromHtml(tok.Value(Of String)("FillGradientColor"))
        FillGradientDir = [Enum].Parse(GetType(FillGradientDirection), tok.Value(Of String)("FillGradientDir"))
        BorderThickness = tok.Value(Of Integer)("BorderThickness")
    End Sub
End Class
