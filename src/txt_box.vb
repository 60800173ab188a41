''' <summary>
''' TextBox that filters typed characters by txt_type and draws a 2-pixel border coloured by
''' validity.
''' </summary>
Public Class txt_box
    Inherits TextBox

    ' Border color when the text is valid (LimeGreen)
    Private _validBorderColor As Color = Color.LimeGreen
    ' Border color when the text is invalid (Red)
    Private _invalidBorderColor As Color = Color.Red
    ' Border color when validation is not enabled (default)
    Private _normalBorderColor As Color = SystemColors.WindowFrame
    ' Property to enable/disable validation
    Private _isValidationEnabled As Boolean = True

    ' Property to get/set the valid border color
    Public Property ValidBorderColor As Color
        Get
            Return _validBorderColor
        End Get
        Set(value As Color)
            _validBorderColor = value
        End Set
    End Property

    ' Property to get/set the invalid border color
    Public Property InvalidBorderColor As Color
        Get
            Return _invalidBorderColor
        End Get
        Set(value As Color)
            _invalidBorderColor = value
        End Set
    End Property

    Public Property NormalBorderColor As Color
        Get
            Return _normalBorderColor
        End Get
        Set(value As Color)
            _normalBorderColor = value
        End Set
    End Property

    ' Property to get/set whether validation is enabled
    Public Property IsValidationEnabled As Boolean
        Get
            Return _isValidationEnabled
        End Get
        Set(value As Boolean)
            _isValidationEnabled = value
            Me.Invalidate() ' Refresh the control when validation state changes
        End Set
    End Property

    Private textType As txttype
    Public Property txt_type() As txttype
        Get
            Return textType
        End Get
        Set(value As txttype)
            textType = value
            If textType = txttype.Mobile_no Then
                ' Choosing another type afterwards does not restore MaxLength.
                MaxLength = 10
            End If
        End Set
    End Property
    Public Enum txttype
        Alphabate
        UserName
        Numeric
        Mobile_no
        Quantity
        Read_only
        IPAddress
    End Enum
    ''' <summary>
    ''' Reading this property moves focus to the box when the text is invalid, so it has a side
    ''' effect.
    ''' </summary>
    Public ReadOnly Property data_ok() As Boolean
        Get
            If Check_data_is_ok() = True Then
                Return True
            End If
            Me.Focus()
            Return False

        End Get
    End Property
    ''' <summary>
    ''' Mobile_no is valid only at exactly 10 characters after trimming. Every other type is valid
    ''' when the text is non-blank; the content is not parsed, so "1.2." passes as IPAddress.
    ''' </summary>
    Private Function Check_data_is_ok() As Boolean
        Dim res As Boolean = False
        Dim str As String = Text.Trim
        Dim len As Integer = str.Length
        Select Case textType
            Case txttype.Mobile_no
                If (len = 10) Then
                    res = True
                End If
                Return res
        End Select
        If (len > 0) Then
            res = True
        End If
        Return res

    End Function

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        ' Forces a repaint so the border colour follows each keystroke.
        Me.Invalidate() ' Refresh the control when text changes
    End Sub

    ''' <summary>
    ''' Keep this colour choice in step with the one in WndProc.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim borderColor As Color
        ' Determine the border color based on the text validity or validation state
        If textType = txttype.Read_only Then
            borderColor = Color.Blue
        ElseIf Not IsValidationEnabled Then
            borderColor = NormalBorderColor
        ElseIf Check_data_is_ok() Then
            borderColor = ValidBorderColor
        Else
            borderColor = InvalidBorderColor
        End If
        ' Draw the border using the determined color
        Using pen As New Pen(borderColor, 2)
            e.Graphics.DrawRectangle(pen, 0, 0, Width - 1, Height - 1)
        End Using
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        ' &HF is WM_PAINT. Drawing after the base handler lets the border sit on top of the native
        ' text box painting.
        If m.Msg = &HF Then
            ' Ensure the border is drawn even if OnPaint is not called
            Using g As Graphics = CreateGraphics()
                Dim borderColor As Color
                ' Determine the border color based on the text validity or validation state
                If textType = txttype.Read_only Then
                    borderColor = Color.Blue
                ElseIf Not IsValidationEnabled Then
                    borderColor = NormalBorderColor
                ElseIf Check_data_is_ok() Then
                    borderColor = ValidBorderColor
                Else
                    borderColor = InvalidBorderColor
                End If
                ' Draw the border using the determined color
                Using pen As New Pen(borderColor, 2)
                    g.DrawRectangle(pen, 0, 0, Width - 1, Height - 1)
                End Using
            End Using
        End If
    End Sub

    Private Sub txt_box_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Control characters such as Backspace pass, except in a Read_only box. Only typed
        ' characters reach this filter; text set in code is not filtered.
        If Char.IsControl(e.KeyChar) AndAlso textType <> txttype.Read_only Then Return

        Select Case textType
            Case txttype.Alphabate
                If Not Char.IsLetterOrDigit(e.KeyChar) AndAlso
                   e.KeyChar <> " "c AndAlso
                   e.KeyChar <> "@"c AndAlso
                   e.KeyChar <> "."c AndAlso
                   e.KeyChar <> ","c AndAlso
                   e.KeyChar <> "-"c Then
                    e.Handled = True
                End If

            Case txttype.UserName
                If Not Char.IsLetterOrDigit(e.KeyChar) AndAlso
                   e.KeyChar <> "_"c Then
                    e.Handled = True
                End If

            Case txttype.Mobile_no
                If Not Char.IsDigit(e.KeyChar) Then
                    e.Handled = True
                End If

            Case txttype.Numeric
                If e.KeyChar = "-"c Then
                    ' allow only at start and once
                    e.Handled = (SelectionStart <> 0 OrElse Text.Contains("-"))
                ElseIf Not Char.IsDigit(e.KeyChar) Then
                    e.Handled = True
                End If

            Case txttype.Quantity
                If e.KeyChar = "-"c Then
                    e.Handled = (SelectionStart <> 0 OrElse Text.Contains("-"))
                ElseIf e.KeyChar = "."c Then
                    ' Rejects a second dot, but a leading dot is still allowed.
                    e.Handled = Text.Contains(".")
                ElseIf Not Char.IsDigit(e.KeyChar) Then
                    e.Handled = True
                End If

            Case txttype.Read_only
                ' Blocks typing only. The text can still change in code.
                e.Handled = True

            Case txttype.IPAddress
                If e.KeyChar = "."c Then
                    ' Prevent leading dot, duplicate dot or more than 3 dots
                    e.Handled = SelectionStart = 0 OrElse
                                Text.Substring(0, SelectionStart).EndsWith(".") OrElse Text.Substring(SelectionStart).StartsWith(".") OrElse
                                Text.Count(Function(c) c = "."c) >= 3
                ElseIf Not Char.IsDigit(e.KeyChar) Then
                    e.Handled = True
                End If


        End Select
    End Sub


End Class
