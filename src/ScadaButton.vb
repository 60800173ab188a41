' A custom-drawn button that, when released, replaces whatever is shown in a panel named "pnlMain"
' on its form with its target screen docked to fill. Mouse down sets a pressed flag and repaints.
' Mouse up clears the flag, repaints, then swaps the screen. OnPaint reads the same flag to choose
' the gradient direction and to shift the text. TriggerClick performs the same swap without a
' mouse.
Imports System.Drawing.Drawing2D

Public Class ScadaButton
    Inherits UserControl

    Private _buttonText As String = "BUTTON"
    ''' <summary>
    ''' Pressed state is shared between the mouse handlers and OnPaint, and only mouse down and
    ''' mouse up change it.
    ''' </summary>
    Private _isPressed As Boolean = False
    Private _targetScreen As UserControl

    Public Property ButtonText As String
        Get
            Return _buttonText
        End Get
        Set(value As String)
            _buttonText = value
            ' Repaint at once so the new caption shows without waiting for another paint.
            Invalidate()
        End Set
    End Property


    Public Property TargetScreen As UserControl
        Get
            Return _targetScreen
        End Get
        Set(value As UserControl)
            ' No repaint is needed because the target is only read when the screen is swapped.
            _targetScreen = value
        End Set
    End Property

    Public Sub New()
        ' Double buffering avoids flicker, since every press and release triggers a full repaint.
        DoubleBuffered = True
        Size = New Size(150, 80)
        Cursor = Cursors.Hand
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        Try
            MyBase.OnMouseDown(e)
            _isPressed = True
            Invalidate()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs the same swap as mouse up so code can switch screens programmatically; it does nothing
    ''' if no target is set or the form has no pnlMain.
    ''' </summary>
    Public Sub TriggerClick()
        Try
            ' Gán màn hình gắn với nút
            If _targetScreen IsNot Nothing Then
                Dim parentForm = Me.FindForm()
                ' ContainsKey matches by Name only within the form's own Controls collection, so a
                ' pnlMain nested in another container is not found.
                If parentForm IsNot Nothing AndAlso parentForm.Controls.ContainsKey("pnlMain") Then
                    Dim pnlMain = CType(parentForm.Controls("pnlMain"), Panel)
                    ' Clear removes the previous screen without disposing it, so the same target
                    ' instance can be added again on a later click.
                    pnlMain.Controls.Clear()

                    _targetScreen.Dock = DockStyle.Fill
                    pnlMain.Controls.Add(_targetScreen)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        Try
            MyBase.OnMouseUp(e)
            ' The swap runs on every mouse up, even if the pointer was released outside the
            ' button.
            _isPressed = False
            Invalidate()

            ' Gán màn hình gắn với nút
            If _targetScreen IsNot Nothing Then
                Dim parentForm = Me.FindForm()
                If parentForm IsNot Nothing AndAlso parentForm.Controls.ContainsKey("pnlMain") Then
                    Dim pnlMain = CType(parentForm.Controls("pnlMain"), Panel)
                    pnlMain.Controls.Clear()

                    _targetScreen.Dock = DockStyle.Fill
                    pnlMain.Controls.Add(_targetScreen)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Try
            MyBase.OnPaint(e)

            ' Màu đen xám thép
            Dim gradientStart As Color
            Dim gradientEnd As Color

            ' Pressing reverses the gradient: grey (50,50,50) to black instead of black to grey
            ' (80,80,80), which gives a sunken look.
            If _isPressed Then
                gradientStart = Color.FromArgb(50, 50, 50) ' Bóng đổ nhẹ
                gradientEnd = Color.Black
            Else
                gradientStart = Color.Black
                gradientEnd = Color.FromArgb(80, 80, 80) ' Xám nhẹ phần dưới
            End If

            ' Vẽ nền bằng gradient
            Using brush As New LinearGradientBrush(Me.ClientRectangle, gradientStart, gradientEnd, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brush, ClientRectangle)
            End Using

            ' Viền trắng
            Using pen As New Pen(Color.White, 2)
                ' Inset by 1 and shrink by 3 so the 2 px pen stays inside the client area; at
                ' 150x80 it draws from (1,1) with size 147x77.
                e.Graphics.DrawRectangle(pen, 1, 1, Width - 3, Height - 3)
            End Using

            ' Chữ màu xanh sáng, nếu nhấn thì nhích nhẹ xuống
            Using textBrush As New SolidBrush(Color.LightGreen), textFont As New Font("Segoe UI", 14, FontStyle.Bold)
                Dim format As New StringFormat() With {
                .Alignment = StringAlignment.Center,
                .LineAlignment = StringAlignment.Center
            }
                ' Moving the text rectangle down 2 px while pressed completes the sunken effect.
                Dim offsetY As Integer = If(_isPressed, 2, 0) ' Nếu nhấn thì nhích nhẹ xuống
                Dim textRect As New Rectangle(0, offsetY, Width, Height)
                e.Graphics.DrawString(_buttonText, textFont, textBrush, textRect, format)
            End Using
        Catch ex As Exception

        End Try
    End Sub

    Private Sub InitializeComponent()
        SuspendLayout()
        ' 
        ' ScadaButton
        ' 
        Name = "ScadaButton"
        Size = New Size(150, 72)
        ResumeLayout(False)

    End Sub
End Class
