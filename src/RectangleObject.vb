' A rectangle shape that draws itself, takes live values through named tags, and saves and loads
' its settings as JSON on top of GraphicObject. The caller reads TagList and passes each key back
' to UpdateTag with a new value. Fill and border values go through MapValueToColor,
' FindMatchingColor, IsMatch and IsRangeMatch, and the result lands in the nullable Runtime
' colors. Visibility and blink values set RuntimeVisible and RuntimeBlink. Draw prefers the
' Runtime colors over the designed ones and advances the blink phase each time it is called.
' SaveExtra and LoadExtra call the base class first and then write or read this shape's own keys.
Imports System.Drawing.Drawing2D
Imports Newtonsoft.Json
Imports System.ComponentModel


<Serializable>
Public Class RectangleObject
    Inherits GraphicObject


#Region "Style Properties"

    ''' <summary>
    ''' The designed border color. Draw uses it only while RuntimeBorderColor is Nothing.
    ''' </summary>
    <Category("Style")>
    <JsonConverter(GetType(JsonColorConverter))>
    Public Property BorderColor As Color

    ''' <summary>
    ''' The designed fill color. Draw uses it only while RuntimeFillColor is Nothing, and it is also
    ''' the start color of a gradient fill.
    ''' </summary>
    <Category("Style")>
    <JsonConverter(GetType(JsonColorConverter))>
    Public Property FillColor As Color

    ''' <summary>
    ''' The end color of the gradient. It is read only when FillGradientDir is not None.
    ''' </summary>
    <Category("Style")>
    <JsonConverter(GetType(JsonColorConverter))>
    Public Property FillGradientColor As Color

    ''' <summary>
    ''' The pen width Draw uses for the outline.
    ''' </summary>
    <Category("Style")>
    Public Property BorderThickness As Integer

    ''' <summary>
    ''' None gives a solid fill. The other members pick a LinearGradientMode in Draw.
    ''' </summary>
    <Category("Style")>
    Public Property FillGradientDir As FillGradientDirection

#End Region

#Region "Tags"

    ''' <summary>
    ''' An empty or whitespace tag name leaves its entry out of TagList, so that property never gets
    ''' updates.
    ''' </summary>
    <Category("Tags")>
    <Description("Tag name for fill color control")>
    Public Property FillColorTag As String

    <Category("Tags")>
    <Description("Tag name for border color control")>
    Public Property BorderColorTag As String

    <Category("Tags")>
    <Description("Tag name for visibility control")>
    Public Property VisibilityTag As String

    <Category("Tags")>
    <Description("Tag name for blink control")>
    Public Property BlinkTag As String

#End Region

#Region "Color Mapping Properties"

    ''' <summary>
    ''' When this is False, a FillColor or BorderColor update still sets the Runtime color, but to
    ''' DefaultMappingColor rather than to a mapped color.
    ''' </summary>
    <Category("Color Mapping")>
    <Description("Enable dynamic color mapping based on tag values")>
    Public Property EnableColorMapping As Boolean

    ''' <summary>
    ''' The list is scanned in order and the first applicable match wins. LoadExtra replaces the
    ''' whole list.
    ''' </summary>
    <Category("Color Mapping")>
    <Description("Color mappings based on tag value")>
    Public Property ColorMappings As List(Of ColorMapping)

    ''' <summary>
    ''' Returned when mapping is off, the list is empty or no mapping matches the value.
    ''' </summary>
    <Category("Color Mapping")>
    <Description("Default color if no mapping matches")>
    Public Property DefaultMappingColor As Color

#End Region

#Region "Tag Data Binding"
    <Browsable(False)>
    <JsonIgnore>
    Public ReadOnly Property TagList As Dictionary(Of String, String)
        Get
            ' Each read builds a new dictionary, so editing it does not change the tag properties.
            ' Its keys are exactly the strings UpdateTag switches on.
            Dim tags As New Dictionary(Of String, String)
            If Not String.IsNullOrWhiteSpace(FillColorTag) Then tags("FillColor") = FillColorTag
            If Not String.IsNullOrWhiteSpace(BorderColorTag) Then tags("BorderColor") = BorderColorTag
            If Not String.IsNullOrWhiteSpace(VisibilityTag) Then tags("Visibility") = VisibilityTag
            If Not String.IsNullOrWhiteSpace(BlinkTag) Then tags("Blink") = BlinkTag
            Return tags
        End Get
    End Property

    ''' <summary>
    ''' Nothing means Draw falls back to FillColor. UpdateTag sets a value once a FillColor tag
    ''' update arrives.
    ''' </summary>
    <Browsable(False)>
    <JsonIgnore>
    Public Property RuntimeFillColor As Color?

    <Browsable(False)>
    <JsonIgnore>
    Public Property RuntimeBorderColor As Color?

    ''' <summary>
    ''' When False, Draw returns before painting anything. HitTest and GetBounds ignore this flag.
    ''' </summary>
    <Browsable(False)>
    <JsonIgnore>
    Public Property RuntimeVisible As Boolean

    ''' <summary>
    ''' When True, Draw shows the shape only during alternate BlinkInterval phases.
    ''' </summary>
    <Browsable(False)>
    <JsonIgnore>
    Public Property RuntimeBlink As Boolean

    ''' <summary>
    ''' The blink phase flips only inside Draw, so the real period depends on how often the shape is
    ''' repainted. With 500 and a repaint every 200 ms, the flip happens at the 600 ms draw.
    ''' </summary>
    <Category("Animation")>
    <Description("Blink interval in milliseconds")>
    Public Property BlinkInterval As Integer

    ''' <summary>
    ''' The current blink phase. It starts True so the first phase is visible.
    ''' </summary>
    <Browsable(False)>
    <JsonIgnore>
    Private BlinkState As Boolean

    ''' <summary>
    ''' The moment of the last phase flip. Draw measures elapsed time against it.
    ''' </summary>
    <Browsable(False)>
    <JsonIgnore>
    Private LastBlinkTime As DateTime

#End Region

    ''' <summary>
    ''' Some style values are assigned twice here, and the later assignment wins. FillColor ends as
    ''' LightGray, not Transparent.
    ''' </summary>
    Public Sub New()
        ' Default values
        BorderColor = Color.Black
        FillColor = Color.Transparent
        FillGradientColor = Color.White
        BorderThickness = 2
        FillGradientDir = FillGradientDirection.None

        ' Tag defaults
        FillColorTag = ""
        BorderColorTag = ""
        VisibilityTag = ""
        BlinkTag = ""

        ' Color mapping defaults
        EnableColorMapping = False
        DefaultMappingColor = Color.Gray

        ' Runtime defaults
        RuntimeFillColor = Nothing
        RuntimeBorderColor = Nothing
        RuntimeVisible = True
        RuntimeBlink = False

        ' Animation
        BlinkState = True
        LastBlinkTime = DateTime.Now
        BlinkInterval = 500

        ObjectType = "rectangle"
        Width = 80
        Height = 40

        BorderColor = Color.Black
        BorderThickness = 2
        FillColor = Color.LightGray

        ' Starting with an empty list keeps the mapping loops from meeting Nothing unless the
        ' property is replaced with Nothing.
        ColorMappings = New List(Of ColorMapping)

    End Sub


#Region "Tag Update and Color Mapping"

    ''' <summary>
    ''' Updates a tag value and applies color mapping if configured
    ''' </summary>
    Public Sub UpdateTag(tagKey As String, value As Object)
        ' A Nothing value or empty key leaves the previous runtime state unchanged. Keys outside
        ' the four cases are ignored.
        If String.IsNullOrEmpty(tagKey) OrElse value Is Nothing Then Return

        Select Case tagKey
            Case "FillColor"
                ' Fill and border are mapped separately by target, so one mapping can color only
                ' one of them.
                RuntimeFillColor = MapValueToColor(value, ColorTarget.Fill)

            Case "BorderColor"
                RuntimeBorderColor = MapValueToColor(value, ColorTarget.Border)

            Case "Visibility"
                Try
                    ' A value CBool cannot convert makes the shape visible again rather than
                    ' leaving the old state.
                    RuntimeVisible = CBool(value)
                Catch
                    RuntimeVisible = True
                End Try

            Case "Blink"
                Try
                    ' A value CBool cannot convert turns blinking off.
                    RuntimeBlink = CBool(value)
                Catch
                    RuntimeBlink = False
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Maps a tag value to a color based on ColorMappings
    ''' </summary>
    Private Function MapValueToColor(value As Object, target As ColorTarget) As Color
        ' Returns DefaultMappingColor in three cases: mapping is off, the list is Nothing, or the
        ' list is empty.
        If Not EnableColorMapping OrElse ColorMappings Is Nothing OrElse ColorMappings.Count = 0 Then
            Return DefaultMappingColor
        End If

        ' Nothing from the search means no applicable mapping matched.
        Dim matchedColor = FindMatchingColor(value, target)
        If matchedColor.HasValue Then
            Return matchedColor.Value
        End If

        Return DefaultMappingColor
    End Function

    ''' <summary>
    ''' Finds the first matching color mapping for given value and target
    ''' </summary>
    Private Function FindMatchingColor(tagValue As Object, target As ColorTarget) As Color?
        If tagValue Is Nothing Then Return Nothing
        If ColorMappings Is Nothing OrElse ColorMappings.Count = 0 Then Return Nothing


        ' Mappings whose Apply flag for this target is off are skipped. For example, with ">50"
        ' red before ">80" purple, a value of 90 gives red.
        For Each mapping In ColorMappings

            If target = ColorTarget.Fill AndAlso Not mapping.ApplyToFill Then Continue For
            If target = ColorTarget.Border AndAlso Not mapping.ApplyToBorder Then Continue For
            If target = ColorTarget.Text AndAlso Not mapping.ApplyToText Then Continue For

            If IsMatch(mapping, tagValue) Then
                Return mapping.Color
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Checks if tag value matches a color mapping
    ''' </summary>
    Private Function IsMatch(mapping As ColorMapping, tagValue As Object) As Boolean
        If tagValue Is Nothing Then Return False

        Try
            ' Any conversion failure in these cases is caught below and counts as no match, so the
            ' search moves on to the next mapping.
            Select Case mapping.MatchType
                Case ColorMapping.MatchTypeEnum.Text
                    ' The tag value is compared as text, so the number 5 matches the text "5".
                    Dim textValue As String = tagValue.ToString()
                    If mapping.CaseSensitive Then
                        Return textValue = mapping.MatchValue
                    Else
                        Return textValue.Equals(mapping.MatchValue, StringComparison.OrdinalIgnoreCase)
                    End If

                Case ColorMapping.MatchTypeEnum.Numeric
                    ' A tolerance of 0.0001 absorbs float noise, so 12.00005 matches "12". A
                    ' non-numeric side throws and counts as no match.
                    Dim numericValue As Double = CDbl(tagValue)
                    Dim matchNumeric As Double = CDbl(mapping.MatchValue)
                    Return Math.Abs(numericValue - matchNumeric) < 0.0001

                Case ColorMapping.MatchTypeEnum.Bool
                    Dim boolValue As Boolean
                    ' Both sides are normalized the same way, so any nonzero number is True. A tag
                    ' of 2 therefore matches a MatchValue of "True" or "1".
                    If IsNumeric(tagValue) Then
                        boolValue = CDbl(tagValue) <> 0
                    Else
                        boolValue = CBool(tagValue)
                    End If

                    Dim matchBool As Boolean
                    If IsNumeric(mapping.MatchValue) Then
                        matchBool = CDbl(mapping.MatchValue) <> 0
                    Else
                        matchBool = CBool(mapping.MatchValue)
                    End If

                    Return boolValue = matchBool

                Case ColorMapping.MatchTypeEnum.Range
                    ' The tag value must convert to Double before the range expression is checked.
                    Dim rangeValue As Double = CDbl(tagValue)
                    Return IsRangeMatch(mapping.MatchValue, rangeValue)

                Case Else
                    Return False
            End Select

        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine($"ColorMapping match error: {ex.Message}")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks if numeric value matches a range expression
    ''' </summary>
    Private Function IsRangeMatch(rangeExpression As String, value As Double) As Boolean
        ' This runs only from IsMatch, whose Try also catches a failure here, including a Nothing
        ' expression failing at Trim before this Try.
        rangeExpression = rangeExpression.Trim()

        Try
            ' Two-character operators are tested before their one-character prefixes. Otherwise
            ' ">=5" would reach the ">" branch, and CDbl("=5") would fail.
            If rangeExpression.StartsWith(">=") Then
                Dim minVal = CDbl(rangeExpression.Substring(2).Trim())
                Return value >= minVal
            End If

            If rangeExpression.StartsWith(">") Then
                Dim minVal = CDbl(rangeExpression.Substring(1).Trim())
                Return value > minVal
            End If

            If rangeExpression.StartsWith("<=") Then
                Dim maxVal = CDbl(rangeExpression.Substring(2).Trim())
                Return value <= maxVal
            End If

            ' "<>" is excluded here so it reaches the not-equal branch below.
            If rangeExpression.StartsWith("<") AndAlso Not rangeExpression.StartsWith("<>") Then
                Dim maxVal = CDbl(rangeExpression.Substring(1).Trim())
                Return value < maxVal
            End If

            If rangeExpression.StartsWith("!=") OrElse rangeExpression.StartsWith("<>") Then
                Dim prefix = If(rangeExpression.StartsWith("!="), "!=", "<>")
                Dim notEqualVal = CDbl(rangeExpression.Substring(prefix.Length).Trim())
                ' This uses the same 0.0001 tolerance as equality. "!=5" is False for 5.00001 and
                ' True for 5.001.
                Return Math.Abs(value - notEqualVal) > 0.0001
            End If

            ' "10-20" matches 10 through 20 inclusive. A leading minus makes the first split part
            ' empty, so "-5-10" gives the parts "", "5" and "10" and matches -5 through 10, and
            ' "-10--5" gives "", "10", "" and "5" and matches -10 through -5. A bare "-5" has only
            ' two parts and falls through to the exact match below. Expressions with any other
            ' number of parts also fall through.
            If rangeExpression.Contains("-") Then
                Dim parts = rangeExpression.Split("-"c)

                If rangeExpression.StartsWith("-") Then
                    If parts.Length >= 3 Then
                        Dim minVal = -CDbl(parts(1).Trim())
                        ' With four parts and an empty third part, both bounds are negative.
                        ' Otherwise the upper bound is the positive third part.
                        Dim maxVal = If(parts.Length = 4 AndAlso parts(2).Trim() = "", -CDbl(parts(3).Trim()), CDbl(parts(2).Trim()))
                        Return value >= minVal AndAlso value <= maxVal
                    End If
                Else
                    If parts.Length = 2 Then
                        Dim minVal = CDbl(parts(0).Trim())
                        Dim maxVal = CDbl(parts(1).Trim())
                        Return value >= minVal AndAlso value <= maxVal
                    End If
                End If
            End If

            ' Anything not caught above is read as a single number. "42" matches 42.00005, and
            ' text that cannot convert gives False.
            Dim exactVal = CDbl(rangeExpression)
            Return Math.Abs(value - exactVal) < 0.0001

        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine($"Range match error: {ex.Message}")
            Return False
        End Try
    End Function

#End Region

#Region "Drawing"

    Public Overrides Sub Draw(g As Graphics)
        ' Drawing stops here before the blink timer is touched, so a hidden shape does not advance
        ' its blink phase.
        If Not RuntimeVisible Then
            Return
        End If

        Dim shouldDraw As Boolean = True

        If RuntimeBlink Then
            ' Elapsed time is measured from the last flip, not from the last draw.
            Dim timeSinceLastChange = (DateTime.Now - LastBlinkTime).TotalMilliseconds
            If timeSinceLastChange >= BlinkInterval Then
                BlinkState = Not BlinkState
                LastBlinkTime = DateTime.Now
            End If
            shouldDraw = BlinkState
        End If

        If Not shouldDraw Then Return

        ' A runtime color from a tag overrides the designed color.
        Dim fillColorToUse As Color = If(RuntimeFillColor.HasValue, RuntimeFillColor.Value, FillColor)
        Dim borderColorToUse As Color = If(RuntimeBorderColor.HasValue, RuntimeBorderColor.Value, BorderColor)

        ' ฟิลล์ (รองรับ gradient)
        If FillGradientDir = FillGradientDirection.None Then
            ' ฟิลล์สีเดียว
            Using b As New SolidBrush(fillColorToUse)
                g.FillRectangle(b, X, Y, Width, Height)
            End Using
        Else
            ' ฟิลล์แบบ gradient
            Dim rect As New Rectangle(X, Y, Width, Height)
            ' Case Else covers a FillGradientDir holding a number that names no member.
            Dim gradientMode As LinearGradientMode

            Select Case FillGradientDir
                Case FillGradientDirection.Horizontal
                    gradientMode = LinearGradientMode.Horizontal
                Case FillGradientDirection.Vertical
                    gradientMode = LinearGradientMode.Vertical
                Case FillGradientDirection.Diagonal
                    gradientMode = LinearGradientMode.ForwardDiagonal
                Case Else
                    gradientMode = LinearGradientMode.Horizontal
            End Select

            ' The brush needs a rectangle with nonzero width and height. Both gradient ends use
            ' the runtime fill color and FillGradientColor.
            Using gradBrush As New LinearGradientBrush(rect, fillColorToUse, FillGradientColor, gradientMode)
                g.FillRectangle(gradBrush, rect)
            End Using
        End If

        ' เส้นขอบ
        Using p As New Pen(borderColorToUse, BorderThickness)
            ' Round caps and joins give the outline rounded corners, most visible with thick pens.
            p.StartCap = LineCap.Round
            p.EndCap = LineCap.Round
            p.LineJoin = LineJoin.Round
            ' The pen is centered on the edge, so about half of BorderThickness falls outside the
            ' X, Y, Width, Height box.
            g.DrawRectangle(p, X, Y, Width, Height)
        End Using

    End Sub

    Public Overrides Function HitTest(p As Point) As Boolean
        ' Hit testing uses the bare rectangle. It ignores visibility, blink and the border half
        ' outside the box, and a point on the right or bottom edge is outside.
        Return New Rectangle(X, Y, Width, Height).Contains(p)
    End Function

    Public Overrides Function GetBounds() As Rectangle
        ' These are the same bounds HitTest uses, without the border overhang.
        Return New Rectangle(X, Y, Width, Height)
    End Function

#End Region

#Region "SaveLoad"

    ''' <summary>
    ''' ColorTranslator.ToHtml writes a known color by name and any other color as #RRGGBB without
    ''' alpha. LoadExtra reads each color back with FromHtml.
    ''' </summary>
    Public Overrides Sub SaveExtra(jo As Newtonsoft.Json.Linq.JObject)

        MyBase.SaveExtra(jo)

        ' --- บันทึกสี ---
        jo("BorderColor") = ColorTranslator.ToHtml(BorderColor)
        jo("FillColor") = ColorTranslator.ToHtml(FillColor)
        jo("FillGradientColor") = ColorTranslator.ToHtml(FillGradientColor)

        ' --- บันทึก enum เป็น string ---
        jo("FillGradientDir") = FillGradientDir.ToString()

        ' --- ค่า thickness ---
        jo("BorderThickness") = BorderThickness

        ' --- Tags ---
        jo("FillColorTag") = FillColorTag
        ' Tag names are written even when empty, so a load restores the empty value.
        jo("BorderColorTag") = BorderColorTag
        jo("VisibilityTag") = VisibilityTag
        jo("BlinkTag") = BlinkTag
        jo("BlinkInterval") = BlinkInterval

        ' --- Color Mapping ---
        jo("EnableColorMapping") = EnableColorMapping
        ' Runtime state is not saved, so every load starts with the runtime defaults from the
        ' constructor.
        jo("DefaultMappingColor") = ColorTranslator.ToHtml(DefaultMappingColor)

        ' Save ColorMappings as JSON array
        If ColorMappings IsNot Nothing AndAlso ColorMappings.Count > 0 Then
            ' An empty list writes no ColorMappings key. LoadExtra then still produces an empty
            ' list.
            Dim mappingsArray As New Newtonsoft.Json.Linq.JArray()
            For Each mapping In ColorMappings
                Dim mappingObj As New Newtonsoft.Json.Linq.JObject()
                ' MatchType is stored as an integer, so reordering the members of MatchTypeEnum
                ' changes the meaning of saved files.
                mappingObj("MatchType") = CInt(mapping.MatchType)
                mappingObj("MatchValue") = mapping.MatchValue
                mappingObj("Color") = ColorTranslator.ToHtml(mapping.Color)
                mappingObj("CaseSensitive") = mapping.CaseSensitive
                mappingObj("ApplyToFill") = mapping.ApplyToFill
                mappingObj("ApplyToBorder") = mapping.ApplyToBorder
                mappingObj("ApplyToText") = mapping.ApplyToText
                mappingsArray.Add(mappingObj)
            Next
            jo("ColorMappings") = mappingsArray
        End If

    End Sub

    Public Overrides Sub LoadExtra(tok As Newtonsoft.Json.Linq.JObject)

        ' Each key below is applied only if present, so files without it keep the constructor
        ' defaults.
        MyBase.LoadExtra(tok)

        ' --- โหลดสี ---
        If tok("BorderColor") IsNot Nothing Then
            BorderColor = ColorTranslator.FromHtml(tok.Value(Of String)("BorderColor"))
        End If

        If tok("FillColor") IsNot Nothing Then
            FillColor = ColorTranslator.FromHtml(tok.Value(Of String)("FillColor"))
        End If

        If tok("FillGradientColor") IsNot Nothing Then
            FillGradientColor = ColorTranslator.FromHtml(tok.Value(Of String)("FillGradientColor"))
        End If

        ' --- โหลด enum ---
        If tok("FillGradientDir") IsNot Nothing Then
            ' Enum.Parse throws on a name that is not a member, so renaming a
            ' FillGradientDirection member breaks older files.
            FillGradientDir = [Enum].Parse(GetType(FillGradientDirection), tok.Value(Of String)("FillGradientDir"))
        End If


        ' --- โหลดค่าเส้น---
        If tok("BorderThickness") IsNot Nothing Then BorderThickness = tok.Value(Of Integer)("BorderThickness")

        ' --- โหลด Tags ---
        If tok("FillColorTag") IsNot Nothing Then FillColorTag = tok.Value(Of String)("FillColorTag")
        If tok("BorderColorTag") IsNot Nothing Then BorderColorTag = tok.Value(Of String)("BorderColorTag")
        If tok("VisibilityTag") IsNot Nothing Then VisibilityTag = tok.Value(Of String)("VisibilityTag")
        If tok("BlinkTag") IsNot Nothing Then BlinkTag = tok.Value(Of String)("BlinkTag")
        If tok("BlinkInterval") IsNot Nothing Then BlinkInterval = tok.Value(Of Integer)("BlinkInterval")

        ' --- โหลด Color Mapping ---
        If tok("EnableColorMapping") IsNot Nothing Then EnableColorMapping = tok.Value(Of Boolean)("EnableColorMapping")
        If tok("DefaultMappingColor") IsNot Nothing Then DefaultMappingColor = ColorTranslator.FromHtml(tok.Value(Of String)("DefaultMappingColor"))

        ' Load ColorMappings from JSON array
        ColorMappings = New List(Of ColorMapping)()
        ' The list was just reset, so loading always replaces any mappings set before.
        If tok("ColorMappings") IsNot Nothing Then
            Dim mappingsArray = CType(tok("ColorMappings"), Newtonsoft.Json.Linq.JArray)
            For Each item In mappingsArray
                Dim mappingObj = CType(item, Newtonsoft.Json.Linq.JObject)
                Dim mapping As New ColorMapping()
                mapping.MatchType = mappingObj.Value(Of Integer)("MatchType")
                mapping.MatchValue = mappingObj.Value(Of String)("MatchValue")
                mapping.Color = ColorTranslator.FromHtml(mappingObj.Value(Of String)("Color"))
                ' A missing flag keeps the value a new ColorMapping starts with.
                If mappingObj("CaseSensitive") IsNot Nothing Then
                    mapping.CaseSensitive = mappingObj.Value(Of Boolean)("CaseSensitive")
                End If
                If mappingObj("ApplyToFill") IsNot Nothing Then mapping.ApplyToFill = mappingObj.Value(Of Boolean)("ApplyToFill")
                If mappingObj("ApplyToBorder") IsNot Nothing Then mapping.ApplyToBorder = mappingObj.Value(Of Boolean)("ApplyToBorder")
                If mappingObj("ApplyToText") IsNot Nothing Then mapping.ApplyToText = mappingObj.Value(Of Boolean)("ApplyToText")
                ColorMappings.Add(mapping)
            Next
        End If

    End Sub

#End Region

#Region "Nested Classes and Enums"
    ''' <summary>
    ''' Selects which Apply flag FindMatchingColor checks on each mapping.
    ''' </summary>
    <Browsable(False)>
    Private Enum ColorTarget
        Fill
        Border
        Text
    End Enum

    ''' <summary>
    ''' Saved by member name in SaveExtra and parsed back by name in LoadExtra.
    ''' </summary>
    Public Enum FillGradientDirection
        None
        Vertical
        Horizontal
        Diagonal
    End Enum

#End Region

End Class
