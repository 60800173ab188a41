' Defines a dial gauge graphic that keeps a numeric scale, colors and optional colored arcs, takes
' a live value through UpdateTag, and paints itself with GDI+. Draw works out a center and an
' inset radius from the bounds, then calls the private painters back to front. Each painter turns
' values into angles through ValueToAngle, so zones, ticks, labels and needle agree on where a
' value sits. SaveExtra and LoadExtra copy the design settings to and from a JObject, storing
' colors as HTML strings and the font as a FontConverter string. RuntimeValue and RuntimeVisible
' are not written by SaveExtra. TagList exposes the one "Value" key that UpdateTag acts on.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

<Serializable>
Public Class GaugeObject
    Inherits GraphicObject

    ''' <summary>
    ''' Saved by member name (SaveExtra writes ToString and LoadExtra uses Enum.Parse), so renaming
    ''' a member stops saved layouts that use the old name from loading.
    ''' </summary>
    Public Enum GaugeStyleEnum As Integer
        Circular = 0
        SemiCircular = 1
        Quarter = 2
    End Enum

    ' ── GAUGE STYLE ─────────────────────────────────────────────────────────
#Region "Design Properties"
    <Category("Gauge Style"), Description("Visual style of the gauge")>
    Public Property GaugeStyle As GaugeStyleEnum = GaugeStyleEnum.Circular

    <Category("Scale"), Description("Minimum value on the scale")>
    Public Property MinValue As Double = 0.0

    <Category("Scale"), Description("Maximum value on the scale")>
    Public Property MaxValue As Double = 100.0

    ''' <summary>
    ''' DrawLabels divides by this and DrawTicks divides by its product with MinorTicksPerMajor, so
    ''' both painters expect a positive count.
    ''' </summary>
    <Category("Scale"), Description("Number of major tick marks")>
    Public Property MajorTicks As Integer = 10

    ''' <summary>
    ''' DrawTicks takes the tick index Mod this value to pick major ticks, so it must be positive;
    ''' Integer Mod by zero throws.
    ''' </summary>
    <Category("Scale"), Description("Number of minor ticks between major ticks")>
    Public Property MinorTicksPerMajor As Integer = 5

    <Category("Scale"), Description("Show numeric labels on major ticks")>
    Public Property ShowLabels As Boolean = True

    ''' <summary>
    ''' TagList maps the "Value" key to this name only when it is not blank.
    ''' </summary>
    <Category("Tags"), Description("Tag name for gauge value")>
    Public Property ValueTag As String = ""

    <Category("Colors"), Description("Gauge background color")>
    Public Property BackgroundColor As Color = Color.WhiteSmoke

    <Category("Colors"), Description("Border color")>
    Public Property BorderColor As Color = Color.DarkGray

    <Category("Colors"), Description("Needle color")>
    Public Property NeedleColor As Color = Color.Red

    <Category("Colors"), Description("Tick marks color")>
    Public Property TickColor As Color = Color.Black

    <Category("Colors"), Description("Text color for labels")>
    Public Property TextColor As Color = Color.Black

    <Category("Appearance"), Description("Border thickness")>
    Public Property BorderThickness As Integer = 2

    <Category("Appearance"), Description("Show center cap (needle pivot point)")>
    Public Property ShowCenterCap As Boolean = True

    <Category("Appearance"), Description("Center cap color")>
    Public Property CenterCapColor As Color = Color.DarkRed

    <Category("Value Display"), Description("Show numeric value as text")>
    Public Property ShowValue As Boolean = True

    <Category("Value Display"), Description("Unit label (e.g., °C, PSI, RPM)")>
    Public Property UnitLabel As String = ""

    ''' <summary>
    ''' Built into a "F{n}" format string, so 1 turns 42.345 into "42.3"; tick labels ignore it.
    ''' </summary>
    <Category("Value Display"), Description("Number of decimal places")>
    Public Property DecimalPlaces As Integer = 1

    ''' <summary>
    ''' Each instance gets its own Font; LoadExtra replaces it with one parsed from the saved
    ''' string.
    ''' </summary>
    <Category("Value Display"), Description("Font for value display")>
    Public Property ValueFont As Font = New Font("Segoe UI", 12, FontStyle.Bold)

    <Category("Color Zones"), Description("Enable color zones on gauge arc")>
    Public Property EnableColorZones As Boolean = False

    ''' <summary>
    ''' The constructor and LoadExtra both set a new list, and Draw and SaveExtra still check for
    ''' Nothing before using it.
    ''' </summary>
    <Category("Color Zones"), Description("Color zone ranges")>
    Public Property ColorZones As List(Of GaugeColorZone)

#End Region

#Region "Runtime Properties"
    ''' <summary>
    ''' UpdateTag clamps the value to MinValue..MaxValue, but setting this property directly skips
    ''' that clamp.
    ''' </summary>
    <Browsable(False)>
    <JsonIgnore>
    Public Property RuntimeValue As Double = 0.0

    ''' <summary>
    ''' When False, Draw returns before painting anything; HitTest does not read it.
    ''' </summary>
    <Browsable(False)>
    <JsonIgnore>
    Public Property RuntimeVisible As Boolean = True

    <Browsable(False)>
    <JsonIgnore>
    Public ReadOnly Property TagList As Dictionary(Of String, String)
        Get
            ' A new dictionary is built on every read, so changes a caller makes to it never reach
            ' the gauge.
            Dim dict As New Dictionary(Of String, String)
            If Not String.IsNullOrWhiteSpace(ValueTag) Then dict("Value") = ValueTag
            Return dict
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Gives each gauge a 200 by 200 default size and a non-null zone list so Draw and SaveExtra
    ''' can iterate it at once.
    ''' </summary>
    Public Sub New()
        ObjectType = "gauge"
        Width = 200
        Height = 200
        ColorZones = New List(Of GaugeColorZone)()
    End Sub

    Public Sub UpdateTag(tagKey As String, value As Object)
        ' Any key other than "Value", or a Nothing value, leaves RuntimeValue unchanged.
        If tagKey = "Value" AndAlso value IsNot Nothing Then
            Try
                ' CDbl accepts numbers and numeric strings; if it throws, the assignment never
                ' happens, so the previous value stays and the error is only written to the debug
                ' output.
                RuntimeValue = CDbl(value)
                ' Clamp value to range
                If RuntimeValue < MinValue Then RuntimeValue = MinValue
                ' With a 0 to 100 scale an input of 120 is stored as 100, so the needle never
                ' passes either end of the arc.
                If RuntimeValue > MaxValue Then RuntimeValue = MaxValue
            Catch ex As Exception
                Debug.WriteLine($"Gauge UpdateTag error: {ex.Message}")
            End Try
        End If
    End Sub

    Public Overrides Sub Draw(g As Graphics)
        If Not RuntimeVisible Then Return

        ' The antialias settings are left on the caller's Graphics after Draw returns.
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.TextRenderingHint = TextRenderingHint.AntiAlias

        ' Width / 2 is floating division, so X = 10 and Width = 201 give 110.5; the painters then
        ' receive the center rounded by CInt.
        Dim centerX As Double = X + Width / 2
        Dim centerY As Double = Y + Height / 2
        ' Inset by the border and a 10 pixel margin; a 200 by 150 gauge with BorderThickness 2
        ' gets 75 - 2 - 10 = 63, so the ring fits inside the smaller side.
        Dim radius As Double = Math.Min(Width, Height) / 2 - BorderThickness - 10

        ' Draw background
        DrawBackground(g, CInt(centerX), CInt(centerY), CSng(radius))

        ' Draw color zones if enabled
        If EnableColorZones AndAlso ColorZones IsNot Nothing AndAlso ColorZones.Count > 0 Then
            ' Zones are painted before ticks, labels and needle so those stay on top of the
            ' colored band.
            DrawColorZones(g, CInt(centerX), CInt(centerY), CSng(radius))
        End If

        ' Draw tick marks
        DrawTicks(g, CInt(centerX), CInt(centerY), CSng(radius))

        ' Draw labels
        If ShowLabels Then
            DrawLabels(g, CInt(centerX), CInt(centerY), CSng(radius))
        End If

        ' Draw needle
        DrawNeedle(g, CInt(centerX), CInt(centerY), CSng(radius))

        ' Draw center cap
        If ShowCenterCap Then
            DrawCenterCap(g, CInt(centerX), CInt(centerY))
        End If

        ' Draw value text
        If ShowValue Then
            ' The value text comes after the needle and cap so they cannot cover it, and the
            ' border is stroked last over the background edge.
            DrawValueText(g, CInt(centerX), CInt(centerY), CSng(radius))
        End If

        ' Draw border
        DrawBorder(g, CInt(centerX), CInt(centerY), CSng(radius))
    End Sub

    Private Sub DrawBackground(g As Graphics, centerX As Integer, centerY As Integer, radius As Single)
        Dim rect As New RectangleF(centerX - radius, centerY - radius, radius * 2, radius * 2)
        Using brush As New SolidBrush(BackgroundColor)
            g.FillEllipse(brush, rect)
        End Using
    End Sub

    Private Sub DrawBorder(g As Graphics, centerX As Integer, centerY As Integer, radius As Single)
        Dim rect As New RectangleF(centerX - radius, centerY - radius, radius * 2, radius * 2)
        Using pen As New Pen(BorderColor, CSng(BorderThickness))
            g.DrawEllipse(pen, rect)
        End Using
    End Sub

    Private Sub DrawColorZones(g As Graphics, centerX As Integer, centerY As Integer, radius As Single)
        ' The band is centered at 0.85 of the radius with a pen 0.15 wide, so with radius 100 it
        ' covers 77.5 to 92.5, outside the tick ring that ends at 75.
        Dim zoneRadius As Single = radius * 0.85F
        Dim zoneWidth As Single = radius * 0.15F

        For Each zone As GaugeColorZone In ColorZones
            Dim startAngle As Single = ValueToAngle(zone.StartValue)
            Dim endAngle As Single = ValueToAngle(zone.EndValue)
            ' DrawArc takes degrees measured clockwise on screen; an EndValue below StartValue
            ' gives a negative sweep drawn the other way. Zone values are not clamped to the scale
            ' range.
            Dim sweepAngle As Single = endAngle - startAngle

            Dim rect As New RectangleF(centerX - zoneRadius, centerY - zoneRadius, zoneRadius * 2, zoneRadius * 2)

            Using pen As New Pen(zone.Color, zoneWidth)
                g.DrawArc(pen, rect, startAngle, sweepAngle)
            End Using
        Next
    End Sub

    Private Sub DrawTicks(g As Graphics, centerX As Integer, centerY As Integer, radius As Single)
        ' With 10 majors and 5 minors per major the loop runs i = 0 to 50, drawing 51 ticks; i =
        ' 0, 5, ..., 50 are the 11 major ticks, counting both ends.
        Dim totalTicks As Integer = MajorTicks * MinorTicksPerMajor
        Dim valueRange As Double = MaxValue - MinValue

        For i As Integer = 0 To totalTicks
            Dim isMajor As Boolean = (i Mod MinorTicksPerMajor = 0)
            ' Each tick's value is spread evenly over the range; with a 0 to 100 scale, i = 25 of
            ' 50 is 50.
            Dim tickValue As Double = MinValue + (valueRange * i / totalTicks)
            Dim angle As Single = ValueToAngle(tickValue)

            Dim tickLength As Single = If(isMajor, radius * 0.15F, radius * 0.08F)
            Dim tickWidth As Single = If(isMajor, 2.0F, 1.0F)

            ' Ticks grow inward from 0.75 of the radius, major ones 0.15 of the radius long and
            ' minor ones 0.08.
            Dim outerRadius As Single = radius * 0.75F
            Dim innerRadius As Single = outerRadius - tickLength

            ' Degrees are turned into radians for Cos and Sin; screen Y points down, so -90
            ' degrees points straight up.
            Dim x1 As Double = centerX + outerRadius * Math.Cos(angle * Math.PI / 180)
            Dim y1 As Double = centerY + outerRadius * Math.Sin(angle * Math.PI / 180)
            Dim x2 As Double = centerX + innerRadius * Math.Cos(angle * Math.PI / 180)
            Dim y2 As Double = centerY + innerRadius * Math.Sin(angle * Math.PI / 180)

            Using pen As New Pen(TickColor, tickWidth)
                g.DrawLine(pen, CSng(x1), CSng(y1), CSng(x2), CSng(y2))
            End Using
        Next
    End Sub

    Private Sub DrawLabels(g As Graphics, centerX As Integer, centerY As Integer, radius As Single)
        Dim labelFont As New Font("Segoe UI", 9, FontStyle.Regular)
        Dim labelRadius As Single = radius * 0.55F

        ' Draws MajorTicks + 1 labels, and label i has the same value as tick i *
        ' MinorTicksPerMajor in DrawTicks, so each label sits beside its major tick.
        For i As Integer = 0 To MajorTicks
            Dim tickValue As Double = MinValue + ((MaxValue - MinValue) * i / MajorTicks)
            Dim angle As Single = ValueToAngle(tickValue)

            Dim x As Double = centerX + labelRadius * Math.Cos(angle * Math.PI / 180)
            Dim y As Double = centerY + labelRadius * Math.Sin(angle * Math.PI / 180)

            ' "F0" makes every label a whole number whatever DecimalPlaces is, so a tick at 2.4
            ' reads "2".
            Dim labelText As String = tickValue.ToString("F0")
            ' The measured size is halved and subtracted below so the text is centered on the
            ' point at 0.55 of the radius.
            Dim textSize As SizeF = g.MeasureString(labelText, labelFont)

            Using brush As New SolidBrush(TextColor)
                g.DrawString(labelText, labelFont, brush,
                           CSng(x - textSize.Width / 2),
                           CSng(y - textSize.Height / 2))
            End Using
        Next
        labelFont.Dispose()
    End Sub

    Private Sub DrawNeedle(g As Graphics, centerX As Integer, centerY As Integer, radius As Single)
        ' The needle runs from the center to 0.7 of the radius, at the angle of the value
        ' UpdateTag has clamped.
        Dim angle As Single = ValueToAngle(RuntimeValue)
        Dim needleLength As Single = radius * 0.7F

        Dim x As Double = centerX + needleLength * Math.Cos(angle * Math.PI / 180)
        Dim y As Double = centerY + needleLength * Math.Sin(angle * Math.PI / 180)

        Using pen As New Pen(NeedleColor, 3)
            pen.StartCap = LineCap.Round
            ' The arrow head sits at the far end, pointing at the value, and the round cap is at
            ' the pivot.
            pen.EndCap = LineCap.ArrowAnchor
            g.DrawLine(pen, CSng(centerX), CSng(centerY), CSng(x), CSng(y))
        End Using
    End Sub

    Private Sub DrawCenterCap(g As Graphics, centerX As Integer, centerY As Integer)
        ' The cap is a fixed 8 pixels and does not scale with the radius.
        Dim capRadius As Integer = 8
        Dim rect As New Rectangle(centerX - capRadius, centerY - capRadius, capRadius * 2, capRadius * 2)

        Using brush As New SolidBrush(CenterCapColor)
            g.FillEllipse(brush, rect)
        End Using

        Using pen As New Pen(Color.Black, 1)
            g.DrawEllipse(pen, rect)
        End Using
    End Sub

    Private Sub DrawValueText(g As Graphics, centerX As Integer, centerY As Integer, radius As Single)
        ' For 23.456 with DecimalPlaces 1 and UnitLabel "°C" the text is "23.5 °C"; a blank unit
        ' adds no trailing space.
        Dim valueText As String = RuntimeValue.ToString($"F{DecimalPlaces}")
        If Not String.IsNullOrWhiteSpace(UnitLabel) Then
            valueText &= " " & UnitLabel
        End If

        ' The text's top edge sits 0.3 of the radius below the center and is centered across by
        ' its measured width.
        Dim textY As Single = centerY + radius * 0.3F
        Dim textSize As SizeF = g.MeasureString(valueText, ValueFont)

        Using brush As New SolidBrush(TextColor)
            g.DrawString(valueText, ValueFont, brush,
                       centerX - textSize.Width / 2,
                       textY)
        End Using
    End Sub

    ''' <summary>
    ''' Scales the value to a 0 to 1 fraction of MaxValue - MinValue, then maps it onto the style's
    ''' arc in screen degrees. MaxValue is expected to differ from MinValue. On a 0 to 100 Circular
    ''' gauge, 0 gives -225 (lower left), 50 gives -90 (straight up) and 100 gives 45 (lower right).
    ''' SemiCircular runs from -180 (left) through up to 0 (right), and Quarter runs from left to
    ''' straight up.
    ''' </summary>
    Private Function ValueToAngle(value As Double) As Single
        Dim valueRange As Double = MaxValue - MinValue
        Dim normalizedValue As Double = (value - MinValue) / valueRange

        Select Case GaugeStyle
            Case GaugeStyleEnum.Circular
                ' 270 degree sweep from 135 to 405 (or -225 to 45)
                Return CSng(-225 + (normalizedValue * 270))
            Case GaugeStyleEnum.SemiCircular
                ' 180 degree sweep from -180 to 0
                Return CSng(-180 + (normalizedValue * 180))
            Case GaugeStyleEnum.Quarter
                ' 90 degree sweep from -180 to -90
                Return CSng(-180 + (normalizedValue * 90))
            ' An enum value outside the named members gives 0 degrees, pointing right.
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Uses half the smaller side without the border and margin inset Draw applies, so a 200 by 200
    ''' gauge accepts clicks out to 100 pixels, past the drawn ring at 88.
    ''' </summary>
    Public Overrides Function HitTest(p As Point) As Boolean
        Dim centerX As Double = X + Width / 2
        Dim centerY As Double = Y + Height / 2
        Dim radius As Double = Math.Min(Width, Height) / 2

        Dim dx As Double = p.X - centerX
        Dim dy As Double = p.Y - centerY
        Dim distance As Double = Math.Sqrt(dx * dx + dy * dy)

        Return distance <= radius
    End Function

    ''' <summary>
    ''' Returns the full layout rectangle rather than the inscribed circle.
    ''' </summary>
    Public Overrides Function GetBounds() As Rectangle
        Return New Rectangle(X, Y, Width, Height)
    End Function

    ''' <summary>
    ''' The base keys are written first, then the gauge settings. ColorTranslator.ToHtml writes a
    ''' name for named colors and "#RRGGBB" otherwise, so alpha is not kept.
    ''' </summary>
    Public Overrides Sub SaveExtra(jo As JObject)
        MyBase.SaveExtra(jo)
        jo("GaugeStyle") = GaugeStyle.ToString()
        jo("MinValue") = MinValue
        jo("MaxValue") = MaxValue
        jo("MajorTicks") = MajorTicks
        jo("MinorTicksPerMajor") = MinorTicksPerMajor
        jo("ShowLabels") = ShowLabels
        jo("ValueTag") = ValueTag
        jo("BackgroundColor") = ColorTranslator.ToHtml(BackgroundColor)
        jo("BorderColor") = ColorTranslator.ToHtml(BorderColor)
        jo("NeedleColor") = ColorTranslator.ToHtml(NeedleColor)
        jo("TickColor") = ColorTranslator.ToHtml(TickColor)
        jo("TextColor") = ColorTranslator.ToHtml(TextColor)
        jo("BorderThickness") = BorderThickness
        jo("ShowCenterCap") = ShowCenterCap
        jo("CenterCapColor") = ColorTranslator.ToHtml(CenterCapColor)
        jo("ShowValue") = ShowValue
        jo("UnitLabel") = UnitLabel
        jo("DecimalPlaces") = DecimalPlaces
        jo("ValueFont") = New FontConverter().ConvertToString(ValueFont)
        jo("EnableColorZones") = EnableColorZones

        ' The ColorZones key is left out when there are no zones; LoadExtra then ends with an
        ' empty list.
        If ColorZones IsNot Nothing AndAlso ColorZones.Count > 0 Then
            Dim zonesArray As New JArray()
            For Each zone In ColorZones
                Dim zoneObj As New JObject()
                zoneObj("StartValue") = zone.StartValue
                zoneObj("EndValue") = zone.EndValue
                zoneObj("Color") = ColorTranslator.ToHtml(zone.Color)
                zonesArray.Add(zoneObj)
            Next
            jo("ColorZones") = zonesArray
        End If
    End Sub

    ''' <summary>
    ''' Each key is optional, and a missing one keeps the property's current value. An unknown
    ''' GaugeStyle name makes Enum.Parse throw.
    ''' </summary>
    Public Overrides Sub LoadExtra(tok As JObject)
        MyBase.LoadExtra(tok)

        If tok("GaugeStyle") IsNot Nothing Then
            GaugeStyle = CType([Enum].Parse(GetType(GaugeStyleEnum), tok.Value(Of String)("GaugeStyle")), GaugeStyleEnum)
        End If
        If tok("MinValue") IsNot Nothing Then MinValue = tok.Value(Of Double)("MinValue")
        If tok("MaxValue") IsNot Nothing Then MaxValue = tok.Value(Of Double)("MaxValue")
        If tok("MajorTicks") IsNot Nothing Then MajorTicks = tok.Value(Of Integer)("MajorTicks")
        If tok("MinorTicksPerMajor") IsNot Nothing Then MinorTicksPerMajor = tok.Value(Of Integer)("MinorTicksPerMajor")
        If tok("ShowLabels") IsNot Nothing Then ShowLabels = tok.Value(Of Boolean)("ShowLabels")
        If tok("ValueTag") IsNot Nothing Then ValueTag = tok.Value(Of String)("ValueTag")
        If tok("BackgroundColor") IsNot Nothing Then BackgroundColor = ColorTranslator.FromHtml(tok.Value(Of String)("BackgroundColor"))
        If tok("BorderColor") IsNot Nothing Then BorderColor = ColorTranslator.FromHtml(tok.Value(Of String)("BorderColor"))
        If tok("NeedleColor") IsNot Nothing Then NeedleColor = ColorTranslator.FromHtml(tok.Value(Of String)("NeedleColor"))
        If tok("TickColor") IsNot Nothing Then TickColor = ColorTranslator.FromHtml(tok.Value(Of String)("TickColor"))
        If tok("TextColor") IsNot Nothing Then TextColor = ColorTranslator.FromHtml(tok.Value(Of String)("TextColor"))
        If tok("BorderThickness") IsNot Nothing Then BorderThickness = tok.Value(Of Integer)("BorderThickness")
        If tok("ShowCenterCap") IsNot Nothing Then ShowCenterCap = tok.Value(Of Boolean)("ShowCenterCap")
        If tok("CenterCapColor") IsNot Nothing Then CenterCapColor = ColorTranslator.FromHtml(tok.Value(Of String)("CenterCapColor"))
        If tok("ShowValue") IsNot Nothing Then ShowValue = tok.Value(Of Boolean)("ShowValue")
        If tok("UnitLabel") IsNot Nothing Then UnitLabel = tok.Value(Of String)("UnitLabel")
        If tok("DecimalPlaces") IsNot Nothing Then DecimalPlaces = tok.Value(Of Integer)("DecimalPlaces")
        If tok("ValueFont") IsNot Nothing Then
            ' CStr takes the token's string, which ConvertFromString parses in the same format
            ' SaveExtra's ConvertToString wrote.
            ValueFont = CType(New FontConverter().ConvertFromString(CStr(tok("ValueFont"))), Font)
        End If
        If tok("EnableColorZones") IsNot Nothing Then EnableColorZones = tok.Value(Of Boolean)("EnableColorZones")

        ' Load color zones
        ColorZones = New List(Of GaugeColorZone)()
        ' ColorZones was replaced just above, so zones from before the load are dropped even when
        ' the key is missing.
        If tok("ColorZones") IsNot Nothing Then
            Dim zonesArray = CType(tok("ColorZones"), JArray)
            For Each zoneToken In zonesArray
                Dim zoneObj = CType(zoneToken, JObject)
                Dim zone As New GaugeColorZone()
                zone.StartValue = zoneObj.Value(Of Double)("StartValue")
                zone.EndValue = zoneObj.Value(Of Double)("EndValue")
                zone.Color = ColorTranslator.FromHtml(zoneObj.Value(Of String)("Color"))
                ColorZones.Add(zone)
            Next
        End If
    End Sub
End Class
