' Holds the settings of one display screen as a plain data object: its name, pixel size, how its
' background is filled, and the list of GraphicObject items placed on it. The Category,
' Description and ReadOnly attributes shape how a PropertyGrid shows these properties, while
' Objects is hidden from the grid and marked JsonProperty so Newtonsoft.Json writes it along with
' the public properties. Objects starts as an empty list, so a new screen never has Nothing there.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class ScadaScreen
    ' ─── Nested enums ────────────────────────────────────────────────────────
    Public Enum ScreenBackgroundMode
        ''' <summary>
        ''' The explicit numbers matter once screens are saved: Newtonsoft.Json writes enums as
        ''' these integers by default, so renumbering or reordering the members of either enum would
        ''' change how stored files load.
        ''' </summary>
        Solid    = 0   ' فقط رنگ ثابت
        Gradient = 1   ' گرادیانت از یک رنگ به رنگ دیگر
        Image    = 2   ' عکس (JPG, PNG, BMP)
    End Enum

    Public Enum GradientDirection
        Horizontal = 0  ' چپ به راست
        Vertical   = 1  ' بالا به پایین
        Diagonal   = 2  ' قطری
    End Enum

    ' ─── Identity ────────────────────────────────────────────────────────────
    <Category("Screen")>
    <Description("Screen name")>
    <[ReadOnly](True)>
    Public Property Name As String = "Screen1"

    ' ─── Size ────────────────────────────────────────────────────────────────
    <Category("Screen")>
    <Description("Screen width in pixels")>
    Public Property Width  As Integer = 800

    <Category("Screen")>
    <Description("Screen height in pixels")>
    Public Property Height As Integer = 600

    ' ─── Background ──────────────────────────────────────────────────────────
    <Category("Background")>
    <Description("Background display mode")>
    Public Property BackgroundMode As ScreenBackgroundMode = ScreenBackgroundMode.Solid

    <Category("Background")>
    <Description("Primary background color")>
    Public Property BackgroundColor As Color = Color.White

    <Category("Background")>
    <Description("Gradient end color (when BackgroundMode = Gradient)")>
    Public Property GradientColor As Color = Color.LightGray

    <Category("Background")>
    <Description("Gradient direction (when BackgroundMode = Gradient)")>
    Public Property GradientDir As GradientDirection = GradientDirection.Horizontal

    <Category("Background")>
    <Description("Background image path (when BackgroundMode = Image)")>
    Public Property BackgroundImagePath As String = ""

    ' ─── Objects (not shown directly in PropertyGrid) ────────────────────────
    <Browsable(False)>
    <JsonProperty>
    Public Property Objects As New List(Of GraphicObject)()
End Class
