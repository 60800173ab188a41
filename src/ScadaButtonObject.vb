' Represents a button element that is painted with GDI+ in the editor and becomes a Windows Forms
' Button at run time. Draw, HitTest and CreateRuntimeControl all work from the same X, Y, Width,
' Height rectangle, and SaveExtra and LoadExtra must use the same key names for the button's own
' properties.
Imports System.ComponentModel
Imports Newtonsoft.Json.Linq
Imports System.Drawing.Design
Imports System.Windows.Forms

<Serializable>
Public Class ScadaButtonObject
    Inherits GraphicObject

    ' Properties
    <Category("Text")>
    Public Property Text As String

    <Category("Text")>
    <Editor(GetType(FontEditor), GetType(UITypeEditor))>
    Public Property Font As Font

    <Category("Text")>
    Public Property TextColor As Color

    <Category("Style")>
    Public Property FillColor As Color

    <Category("Style")>
    Public Property BorderColor As Color

    <Category("Style")>
    Public Property BorderThickness As Integer

    <Category("Style")>
    <Description("Button appearance style")>
    Public Property ButtonFlatStyle As FlatStyle

    ''' <summary>
    ''' Always True, unlike TextObject where it depends on the mode; JsonIgnore keeps this computed
    ''' value out of saved JSON.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()>
    Public Overrides ReadOnly Property CreateAsRuntimeControl As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The defaults give a 100 by 36 bold, light gray button with a 2-pixel black flat border.
    ''' </summary>
    Public Sub New()
        Text = "Button"
        Font = New Font("Segoe UI", 10, FontStyle.Bold)
        TextColor = Color.Black
        FillColor = Color.LightGray
        BorderColor = Color.Black
        BorderThickness = 2
        ButtonFlatStyle = FlatStyle.Flat

        ObjectType = "button"
        Width = 100
        Height = 36
    End Sub

    Public Overrides Sub Draw(g As Graphics)
        Dim rect As New Rectangle(X, Y, Width, Height)

        ' Draw button background
        Using br As New SolidBrush(FillColor)
            g.FillRectangle(br, rect)
        End Using

        ' Draw button border
        Using pen As New Pen(BorderColor, BorderThickness)
            g.DrawRectangle(pen, rect)
        End Using

        ' Draw text
        Using br As New SolidBrush(TextColor)
            g.DrawString(Text, Font, br, rect,
                New StringFormat With {
                    .Alignment = StringAlignment.Center,
                    .LineAlignment = StringAlignment.Center
                })
        End Using
    End Sub

    ''' <summary>
    ''' Rectangle.Contains includes the left and top edges but not the right and bottom: with X = 10
    ''' and Width = 100, points at x 10 through 109 hit and x 110 misses.
    ''' </summary>
    Public Overrides Function HitTest(p As Point) As Boolean
        Return New Rectangle(X, Y, Width, Height).Contains(p)
    End Function

    Public Overrides Function CreateRuntimeControl() As Control
        Dim btn As New Button() With {
            .Text = Me.Text,
            .Left = Me.X,
            .Top = Me.Y,
            .Width = Me.Width,
            .Height = Me.Height,
            .Font = Me.Font,
            .BackColor = Me.FillColor,
            .ForeColor = Me.TextColor,
            .FlatStyle = Me.ButtonFlatStyle,
            .Cursor = Cursors.Hand
        }

        ' Set border style based on FlatStyle
        If Me.ButtonFlatStyle = FlatStyle.Flat Then
            ' Border color and size only take effect in Flat style; for other styles the runtime
            ' button keeps its system border, while Draw still paints BorderColor and
            ' BorderThickness.
            btn.FlatAppearance.BorderColor = Me.BorderColor
            btn.FlatAppearance.BorderSize = Me.BorderThickness
        End If

        ' IsClickable is read on each click rather than when the button is built, so a change
        ' after creation still decides whether ExecuteClickAction runs.
        AddHandler btn.Click, Sub()
                                  If Me.IsClickable Then
                                      ExecuteClickAction()
                                  End If
                              End Sub

        Return btn
    End Function

    ''' <summary>
    ''' Colors go out as HTML strings, so Color.LightGray is saved as "LightGray", and the flat
    ''' style is saved by its member name, such as "Flat".
    ''' </summary>
    Public Overrides Sub SaveExtra(jo As JObject)
        jo!Text = Me.Text
        jo!Font = New FontConverter().ConvertToString(Me.Font)
        jo!TextColor = System.Drawing.ColorTranslator.ToHtml(Me.TextColor)
        jo!FillColor = System.Drawing.ColorTranslator.ToHtml(Me.FillColor)
        jo!BorderColor = System.Drawing.ColorTranslator.ToHtml(Me.BorderColor)
        jo!BorderThickness = Me.BorderThickness
        jo!ButtonFlatStyle = Me.ButtonFlatStyle.ToString()
    End Sub

    ''' <summary>
    ''' Reads back every key SaveExtra writes; Enum.Parse needs the exact stored name, and the Font
    ''' string must be in the form FontConverter produced.
    ''' </summary>
    Public Overrides Sub LoadExtra(tok As JObject)
        Me.Text = tok.Value(Of String)("Text")
        Me.Font = CType(New FontConverter().ConvertFromString(tok!Font), Font)
        Me.TextColor = Drawing.ColorTranslator.FromHtml(tok.Value(Of String)("TextColor"))
        Me.FillColor = Drawing.ColorTranslator.FromHtml(tok.Value(Of String)("FillColor"))
        Me.BorderColor = Drawing.ColorTranslator.FromHtml(tok.Value(Of String)("BorderColor"))
        Me.BorderThickness = tok.Value(Of Integer)("BorderThickness")
        Me.ButtonFlatStyle = [Enum].Parse(GetType(FlatStyle), tok.Value(Of String)("ButtonFlatStyle"))
    End Sub

End Class
