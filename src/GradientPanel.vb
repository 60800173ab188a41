' Paints a Panel's background as a two-color linear gradient across its whole client area. Setting
' any of the three properties invalidates the control, so the next paint picks up the new value.
' OnPaintBackground maps the public direction enum to a LinearGradientMode and fills the client
' rectangle with it.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Public Class GradientPanel
    Inherits Panel

    Private _startColor As Color = Color.White
    Private _endColor As Color = Color.LightGray
    Private _direction As GradientDirection = GradientDirection.Vertical

    Public Enum GradientDirection
        Vertical
        Horizontal
        ForwardDiagonal
        BackwardDiagonal
    End Enum

    Public Sub New()
        ' ResizeRedraw repaints the whole control on every resize; without it only newly exposed
        ' strips would be painted, leaving a gradient sized to the old bounds.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        Me.DoubleBuffered = True
    End Sub

    Public Property StartColor() As Color
        Get
            Return _startColor
        End Get
        Set(ByVal value As Color)
            _startColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property EndColor() As Color
        Get
            Return _endColor
        End Get
        Set(ByVal value As Color)
            _endColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property Direction() As GradientDirection
        Get
            Return _direction
        End Get
        Set(ByVal value As GradientDirection)
            _direction = value
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground(
    ByVal e As PaintEventArgs)
        Dim mode As LinearGradientMode

        ' Case Else covers Vertical and any undefined value cast into the enum, so mode is always
        ' assigned.
        Select Case _direction
            Case GradientDirection.Horizontal
                mode = LinearGradientMode.Horizontal
            Case GradientDirection.ForwardDiagonal
                mode = LinearGradientMode.ForwardDiagonal
            Case GradientDirection.BackwardDiagonal
                mode = LinearGradientMode.BackwardDiagonal
            Case Else
                mode = LinearGradientMode.Vertical
        End Select

        ' The brush is disposed after every paint. A panel with no area has nothing to paint.
        If Me.ClientRectangle.Width = 0 OrElse Me.ClientRectangle.Height = 0 Then Return
        ' With Horizontal on a 200-pixel-wide panel, the gradient runs from StartColor at the left
        ' edge to EndColor at the right.
        Using brush As New LinearGradientBrush(
    Me.ClientRectangle, _startColor, _endColor, mode)
            e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        End Using
    End Sub

End Class
