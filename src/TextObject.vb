' Shows a piece of text bound to one tag, either painted with GDI+ or, outside Label mode,
' replaced at run time by a Label (Output) or an editable TextBox (Input and Both).
' CreateRuntimeControl keeps the control it builds in RuntimeControl; UpdateTag later formats
' incoming values with FormatString, records the tag's quality for Draw and pushes text and color
' onto that control. Edits in the TextBox flow back through WriteValueToTag into GlobalTags.TagDB.
' TagList exposes the single "Value" binding that UpdateTag responds to, and SaveExtra and
' LoadExtra keep the settings under matching JSON keys.
Imports System.ComponentModel
Imports Newtonsoft.Json.Linq
Imports System.Drawing.Design
Imports System.Windows.Forms

<Serializable>
Public Class TextObject
    Inherits GraphicObject

    <Category("Runtime")>
    Public Property RuntimeMode As TextRuntimeMode = TextRuntimeMode.Label

    <Category("Tags")>
    Public Property ValueTag As String = ""

    ''' <summary>
    ''' Composite format applied by UpdateTag with the tag value as argument 0, so "{0:F1} bar"
    ''' turns 12.34 into "12.3 bar".
    ''' </summary>
    <Category("Runtime")>
    Public Property FormatString As String = "{0}"

    <Category("Text")>
    Public Property Text As String = "Text"

    <Category("Text")>
    <Editor(GetType(FontEditor), GetType(UITypeEditor))>
    Public Property TextFont As Font = New Font("Segoe UI", 12, FontStyle.Regular)

    <Category("Text")>
    Public Property TextColor As Color = Color.Black

    ''' <summary>
    ''' Used only when the stored quality is exactly "BAD"; any other quality string shows
    ''' TextColor.
    ''' </summary>
    <Category("Text")>
    <Description("Text color when tag quality is BAD")>
    Public Property BadTagColor As Color = Color.Red

    <Category("Style")>
    Public Property BorderColor As Color = Color.Black

    <Category("Style")>
    Public Property FillColor As Color = Color.White

    <Category("Style")>
    Public Property BorderThickness As Integer = 1

    <Category("Runtime")>
    Public Property TextAlign As RuntimeTextAlignment = RuntimeTextAlignment.Center

    <Category("Runtime")>
    Public Property BorderStyle As BorderStyle = BorderStyle.FixedSingle

    ''' <summary>
    ''' Set by CreateRuntimeControl and written to by UpdateTag; JsonIgnore and Browsable(False)
    ''' keep the live control out of saved files and the property grid.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()>
    <Browsable(False)>
    Public Property RuntimeControl As Control = Nothing

    Public Enum TextRuntimeMode
        Label = 0
        Output = 1
        Input = 2
        Both = 3
    End Enum

    Public Enum RuntimeTextAlignment
        Left = 0
        Center = 1
        Right = 2
    End Enum

    ''' <summary>
    ''' False only in Label mode, matching CreateRuntimeControl, which returns Nothing for that
    ''' mode.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()>
    Public Overrides ReadOnly Property CreateAsRuntimeControl As Boolean
        Get
            Return RuntimeMode <> TextRuntimeMode.Label
        End Get
    End Property

    Public Sub New()
        ObjectType = "text"
        Width = 160
        Height = 24
    End Sub

    Public Overrides Sub Draw(g As Graphics)
        Dim rect As New Rectangle(X, Y, Width, Height)

        ' Draw background
        Using br As New SolidBrush(FillColor)
            g.FillRectangle(br, rect)
        End Using

        ' Draw border
        Using pen As New Pen(BorderColor, BorderThickness)
            g.DrawRectangle(pen, rect)
        End Using

        ' Draw text
        Dim fontColor = If(_currentTagQuality = "BAD", BadTagColor, TextColor)
        ' Quality comes from the last UpdateTag call and stays "GOOD" until one runs, so TextColor
        ' is used at first. Text is always centered here whatever TextAlign says; TextAlign only
        ' affects the runtime controls.
        Using br As New SolidBrush(fontColor), sf As New StringFormat With {
                    .Alignment = StringAlignment.Center,
                    .LineAlignment = StringAlignment.Center
                }
            g.DrawString(Text, TextFont, br, rect, sf)
        End Using
    End Sub

    Public Overrides Function HitTest(p As Point) As Boolean
        Return New Rectangle(X, Y, Width, Height).Contains(p)
    End Function

    <Newtonsoft.Json.JsonIgnore()>
    <Browsable(False)>
    Public Overrides ReadOnly Property IsClickable As Boolean
        Get
            ' Input and Both give a TextBox meant for typing, so clicks there never run the click
            ' action; Output defers to the base rule.
            If RuntimeMode = TextRuntimeMode.Input OrElse RuntimeMode = TextRuntimeMode.Both Then
                Return False
            End If
            Return MyBase.IsClickable
        End Get
    End Property

    ''' <summary>
    ''' Output builds a Label and Input or Both a TextBox; Label mode returns Nothing before
    ''' RuntimeControl is assigned.
    ''' </summary>
    Public Overrides Function CreateRuntimeControl() As Control
        Dim ctrl As Control = Nothing
        Select Case RuntimeMode
            Case TextRuntimeMode.Output
                ctrl = CreateRuntimeLabel()
            Case TextRuntimeMode.Input, TextRuntimeMode.Both
                ctrl = CreateRuntimeTextBox()
            Case Else
                Return Nothing
        End Select
        RuntimeControl = ctrl   ' store reference for live updates
        Return ctrl
    End Function

    Private Function CreateRuntimeLabel() As Control
        ' The background is transparent and the border comes from BorderStyle, so FillColor,
        ' BorderColor and BorderThickness are not used by the runtime label.
        Dim lbl As New Label() With {
            .Left = Me.X,
            .Top = Me.Y,
            .Width = Me.Width,
            .Height = Me.Height,
            .Font = Me.TextFont,
            .ForeColor = Me.TextColor,
            .BackColor = Color.Transparent,
            .BorderStyle = Me.BorderStyle,
            .Text = Me.Text
        }

        Select Case Me.TextAlign
            Case RuntimeTextAlignment.Left
                lbl.TextAlign = ContentAlignment.MiddleLeft
            Case RuntimeTextAlignment.Center
                lbl.TextAlign = ContentAlignment.MiddleCenter
            Case RuntimeTextAlignment.Right
                lbl.TextAlign = ContentAlignment.MiddleRight
        End Select

        ' The hand cursor reflects IsClickable when the label is built, while the click handler
        ' below checks it again at click time.
        If Me.IsClickable Then
            lbl.Cursor = Cursors.Hand
        End If

        AddHandler lbl.Click, Sub()
                                  If Me.IsClickable Then
                                      ExecuteClickAction()
                                  End If
                              End Sub

        ' Tag points back to this object, so the owning element can be recovered from the control.
        lbl.Tag = Me

        Return lbl
    End Function

    Private Function CreateRuntimeTextBox() As Control
        ' Like the label, the text box takes no FillColor or BorderColor; its starting text is the
        ' current Text.
        Dim txt As New TextBox() With {
            .Left = Me.X,
            .Top = Me.Y,
            .Width = Me.Width,
            .Height = Me.Height,
            .Font = Me.TextFont,
            .ForeColor = Me.TextColor,
            .Text = Me.Text,
            .BorderStyle = Me.BorderStyle
        }

        Select Case Me.TextAlign
            Case RuntimeTextAlignment.Left
                txt.TextAlign = HorizontalAlignment.Left
            Case RuntimeTextAlignment.Center
                txt.TextAlign = HorizontalAlignment.Center
            Case RuntimeTextAlignment.Right
                txt.TextAlign = HorizontalAlignment.Right
        End Select

        txt.Tag = Me

        ' Enter tuţuna basýnca write yap, ses etme
        AddHandler txt.KeyDown, Sub(s, e)
                                    ' A value is written on Enter, which also ends the edit,
                                    ' so leaving the box does not write it again. SuppressKeyPress
                                    ' keeps the Enter key from reaching the box.
                                    If e.KeyCode = Keys.Enter Then
                                        WriteValueToTag(txt.Text)
                                        txt.Modified = False
                                        e.SuppressKeyPress = True   ' ses etmesini engelle
                                    End If
                                End Sub

        ' FOCUS LOST'ta da write yap
        AddHandler txt.LostFocus, Sub()
                                      ' Only text the operator edited is written; text placed
                                      ' by UpdateTag is left alone.
                                      If txt.Modified Then WriteValueToTag(txt.Text)
                                  End Sub

        Return txt
    End Function

    ''' <summary>
    ''' Only the "Value" key, the one TagList offers, is handled, and other keys are ignored.
    ''' Quality is read fresh from TagDB for ValueTag and falls back to "GOOD" when the tag is
    ''' missing or the lookup throws.
    ''' </summary>
    Public Sub UpdateTag(tagKey As String, value As Object)
        If tagKey = "Value" Then
            Dim qualityStr As String = "GOOD"
            Try
                Dim objTagValue = GlobalTags.TagDB.GetTag(ValueTag)
                If objTagValue IsNot Nothing Then
                    qualityStr = CType(objTagValue, TagValue).Quality
                End If
            Catch ex As Exception
                ' Hata durumunda default GOOD
                System.Diagnostics.Debug.WriteLine($"Error getting tag quality: {ex.Message}")
            End Try

            ' Store quality for Draw method
            _currentTagQuality = qualityStr

            ' If FormatString is malformed, for example "{1}" with one argument, String.Format
            ' throws: Me.Text keeps its old value, yet textVal still holds value.ToString() and
            ' goes to the runtime control, so the painted text and the runtime text can differ.
            Dim textVal As String = value.ToString()
            Try
                textVal = String.Format(FormatString, value)
                Me.Text = textVal
            Catch ex As Exception
                ' Format hatasý varsa orijinal deðeri kullan
            End Try

            ' Update runtime control (BOTH Label and TextBox) if it exists
            If RuntimeControl IsNot Nothing Then
                Try
                    Dim finalColor = If(qualityStr = "BAD", BadTagColor, TextColor)
                    ' Tag updates may arrive off the UI thread; Invoke runs the assignment on the
                    ' control's thread and waits for it, while Me.Text and the quality field above
                    ' are set on the caller's thread.
                    If RuntimeControl.InvokeRequired Then
                        RuntimeControl.Invoke(Sub()
                                                  RuntimeControl.Text = textVal
                                                  RuntimeControl.ForeColor = finalColor
                                              End Sub)
                    Else
                        RuntimeControl.Text = textVal
                        RuntimeControl.ForeColor = finalColor
                    End If
                Catch ex As Exception
                    ' Ignore update errors
                End Try
            End If
        End If
    End Sub

    <Browsable(False)>
    <Newtonsoft.Json.JsonIgnore()>
    Public ReadOnly Property TagList As Dictionary(Of String, String)
        Get
            ' A new dictionary is built on each read, with at most one entry; a blank ValueTag
            ' yields an empty one.
            Dim dict As New Dictionary(Of String, String)
            ' sadece ValueTag kayýtlý olduđunda anahtar ver
            If String.IsNullOrWhiteSpace(ValueTag) = False Then
                dict("Value") = ValueTag
            End If
            Return dict
        End Get
    End Property

    ' Helper to write value to tag
    Private Sub WriteValueToTag(text As String)
        ' With no tag bound, typed text is dropped. Text that parses as a Double under the current
        ' culture is written as a number, so "42.5" goes as 42.5 while "abc" goes as a string;
        ' quality is always "GOOD" and errors only reach debug output.
        If String.IsNullOrWhiteSpace(ValueTag) Then Return

        Try
            Dim writeValue As Object = text
            Dim num As Double
            ' Sayýsal ise double olarak yaz
            If Double.TryParse(text, num) Then
                writeValue = num
            End If

            ' GOOD kalitede yaz
            GlobalTags.TagDB.SetTag(ValueTag, writeValue, "GOOD")
            System.Diagnostics.Debug.WriteLine($"✓ WRITE TAG: {ValueTag} = {writeValue}")
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine($"✗ WRITE TAG ERROR: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' The keys mirror LoadExtra one to one; enums are stored by member name and colors as HTML
    ''' strings, so Color.Red is saved as "Red".
    ''' </summary>
    Public Overrides Sub SaveExtra(jo As JObject)
        jo!Text = Me.Text
        jo!TextFont = New FontConverter().ConvertToString(Me.TextFont)
        jo!TextColor = System.Drawing.ColorTranslator.ToHtml(Me.TextColor)
        jo!BadTagColor = System.Drawing.ColorTranslator.ToHtml(Me.BadTagColor)
        jo!BorderColor = System.Drawing.ColorTranslator.ToHtml(Me.BorderColor)
        jo!FillColor = System.Drawing.ColorTranslator.ToHtml(Me.FillColor)
        jo!BorderThickness = Me.BorderThickness
        jo!TextAlign = Me.TextAlign.ToString()
        jo!BorderStyle = Me.BorderStyle.ToString()
        jo!RuntimeMode = Me.RuntimeMode.ToString()
        jo!ValueTag = Me.ValueTag
        jo!FormatString = Me.FormatString
    End Sub

    ''' <summary>
    ''' Every key must be present and enum names must match exactly, since this Enum.Parse overload
    ''' is case-sensitive and throws on unknown names.
    ''' </summary>
    Public Overrides Sub LoadExtra(tok As JObject)
        Me.Text = tok.Value(Of String)("Text")
        Me.TextFont = CType(New FontConverter().ConvertFromString(tok!TextFont), Font)
        Me.TextColor = System.Drawing.ColorTranslator.FromHtml(tok.Value(Of String)("TextColor"))
        Me.BadTagColor = System.Drawing.ColorTranslator.FromHtml(tok.Value(Of String)("BadTagColor"))
        Me.BorderColor = System.Drawing.ColorTranslator.FromHtml(tok.Value(Of String)("BorderColor"))
        Me.FillColor = System.Drawing.ColorTranslator.FromHtml(tok.Value(Of String)("FillColor"))
        Me.BorderThickness = tok.Value(Of Integer)("BorderThickness")
        Me.TextAlign = [Enum].Parse(GetType(RuntimeTextAlignment), tok.Value(Of String)("TextAlign"))
        Me.BorderStyle = [Enum].Parse(GetType(BorderStyle), tok.Value(Of String)("BorderStyle"))
        Me.RuntimeMode = [Enum].Parse(GetType(TextRuntimeMode), tok.Value(Of String)("RuntimeMode"))
        Me.ValueTag = tok.Value(Of String)("ValueTag")
        Me.FormatString = tok.Value(Of String)("FormatString")
    End Sub

    ''' <summary>
    ''' Holds the last quality string seen by UpdateTag, which Draw compares with "BAD"; it is not
    ''' written by SaveExtra, so a reloaded element starts as "GOOD".
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()>
    <Browsable(False)>
    Private _currentTagQuality As String = "GOOD"

End Class
