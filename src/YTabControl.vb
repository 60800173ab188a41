' A tab control that paints its own headers: rounded top tabs with a status dot, a trimmed bold
' title and an X close button, over a coloured band. Mouse movement records which tab and which
' close button lie under the cursor in two index fields, and painting reads them. It repaints only
' when that hover state changes. A click inside a close button's hit box raises TabClosing, and
' the page is removed unless a handler sets Cancel.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Public Class YTabControl
    Inherits TabControl

#Region "Private Fields"
    Private closeButtonSize As Integer = 16
    ''' <summary>
    ''' Space between the close button and the tab's right edge; it also reduces the width left for
    ''' the title.
    ''' </summary>
    Private closeButtonPadding As Integer = 5
    ''' <summary>
    ''' Only used as the horizontal Padding set in the constructor.
    ''' </summary>
    Private tabPadding As Integer = 20
    ''' <summary>
    ''' -1 means no close button is hovered; set by OnMouseMove, cleared by OnMouseLeave, compared
    ''' with each index in DrawCloseButton.
    ''' </summary>
    Private hoveredCloseButtonIndex As Integer = -1
    ''' <summary>
    ''' -1 when the cursor is over no tab; follows the same update rules as the close-button index.
    ''' </summary>
    Private hoveredTabIndex As Integer = -1

    ' Colors
    Private ReadOnly selectedTabColor As Color = Color.FromArgb(224, 224, 224)
    Private ReadOnly unselectedTabColor As Color = Color.FromArgb(144, 164, 191)
    Private ReadOnly tabBorderColor As Color = Color.FromArgb(100, 120, 150)
    Private ReadOnly selectedTextColor As Color = Color.Black
    Private ReadOnly unselectedTextColor As Color = Color.White
    Private ReadOnly closeButtonColor As Color = Color.FromArgb(200, 200, 200)
    Private ReadOnly closeButtonHoverColor As Color = Color.FromArgb(255, 100, 100)
    Private ReadOnly backgroundTopColor As Color = Color.FromArgb(132, 156, 189)
#End Region

#Region "Events"
    ''' <summary>
    ''' Raised before a page is removed, so a handler can set Cancel to keep it.
    ''' </summary>
    Public Event TabClosing As EventHandler(Of TabClosingEventArgs)
#End Region

#Region "Constructor"
    Public Sub New()
        ' UserPaint routes all header drawing through OnPaint, and double buffering avoids flicker
        ' on the frequent hover repaints.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or
                 ControlStyles.ResizeRedraw Or
                 ControlStyles.UserPaint Or
                 ControlStyles.OptimizedDoubleBuffer, True)

        DrawMode = TabDrawMode.OwnerDrawFixed
        ' Fixed sizing gives every header the 350x28 ItemSize whatever its title, so long titles
        ' are cut with an ellipsis instead of widening the tab.
        SizeMode = TabSizeMode.Fixed
        ItemSize = New Size(350, 28)
        Padding = New Point(tabPadding, 4)

        SetStyle(ControlStyles.EnableNotifyMessage, True)
    End Sub
#End Region

#Region "Paint Methods"
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit

        ' Draw background for tab headers
        Using bgBrush As New SolidBrush(backgroundTopColor)
            ' The band is three pixels taller than the headers (31 at the default size), so it
            ' also covers the strip under the rounded tabs.
            g.FillRectangle(bgBrush, 0, 0, Me.Width, ItemSize.Height + 3)
        End Using

        ' Draw all tabs
        For i As Integer = 0 To TabCount - 1
            DrawTab(g, i)
        Next

        ' Draw selected tab content background
        If SelectedIndex >= 0 AndAlso SelectedIndex < TabCount Then
            Dim tabRect As Rectangle = GetTabRect(SelectedIndex)
            ' Fills from the selected header's bottom to the control's bottom, so the selected tab
            ' and the page area share one colour.
            Dim contentRect As New Rectangle(0, tabRect.Bottom, Me.Width, Me.Height - tabRect.Bottom)
            Using contentBrush As New SolidBrush(selectedTabColor)
                g.FillRectangle(contentBrush, contentRect)
            End Using
        End If
    End Sub

    Private Sub DrawTab(g As Graphics, index As Integer)
        Dim tabRect As Rectangle = GetTabRect(index)
        Dim isSelected As Boolean = (index = SelectedIndex)
        Dim isHovered As Boolean = (index = hoveredTabIndex)

        ' Adjust rectangle for margin
        tabRect.X += 2
        tabRect.Width -= 2
        tabRect.Y += 2
        tabRect.Height -= 1

        ' Determine colors based on state
        Dim fillColor, textColor As Color

        If isSelected Then
            fillColor = selectedTabColor
            textColor = selectedTextColor
        Else
            fillColor = unselectedTabColor
            textColor = unselectedTextColor
        End If

        ' Create rounded rectangle path
        Dim path As GraphicsPath = CreateRoundedRectangle(tabRect, 4)

        ' Fill background
        Using brush As New SolidBrush(fillColor)
            g.FillPath(brush, path)
        End Using

        ' Draw border
        If isSelected Then
            ' Only the selected tab gets a border, which sets it apart from the flat unselected
            ' ones.
            Using pen As New Pen(tabBorderColor, 1)
                g.DrawPath(pen, path)
            End Using
        End If

        ' Draw status indicator circle
        Dim circleSize As Integer = 8
        Dim circleX As Integer = tabRect.X + 8
        ' Centres the dot with integer division: for height 27, (27-8)\2 = 9, so the dot starts 9
        ' pixels below the top.
        Dim circleY As Integer = tabRect.Y + (tabRect.Height - circleSize) \ 2
        Using brush As New SolidBrush(If(isSelected, Color.FromArgb(100, 120, 150), Color.White))
            g.FillEllipse(brush, circleX, circleY, circleSize, circleSize)
        End Using

        ' Draw tab text
        If TabPages(index).Text IsNot Nothing Then
            ' The font and brush are created for each tab on every paint and disposed once the
            ' text is drawn.
            Dim font As New Font("Arial", 10, FontStyle.Bold)
            Dim textBrush As New SolidBrush(textColor)
            Dim textStartX As Integer = circleX + circleSize + 6
            ' Keeps the title clear of the dot and the close button: for width 348 the offset is
            ' 8+8+6 = 22, giving 348-22-16-10-5 = 295 pixels.
            Dim textWidth As Integer = tabRect.Width - (textStartX - tabRect.X) - closeButtonSize - (closeButtonPadding * 2) - 5
            Dim textRect As New Rectangle(textStartX, tabRect.Y, textWidth, tabRect.Height)

            ' NoWrap with EllipsisCharacter keeps the title on one vertically centred line and
            ' ends it with an ellipsis when it is too long.
            Dim sf As StringFormat = New StringFormat With {
                .Alignment = StringAlignment.Near,
                .LineAlignment = StringAlignment.Center,
                .Trimming = StringTrimming.EllipsisCharacter,
                .FormatFlags = StringFormatFlags.NoWrap
            }

            g.DrawString(TabPages(index).Text, font, textBrush, textRect, sf)
            textBrush.Dispose()
            font.Dispose()
        End If

        ' Draw close button
        DrawCloseButton(g, index, tabRect, isSelected)

        ' DrawTab owns the path that CreateRoundedRectangle returns, so it releases it here.
        path.Dispose()
    End Sub

    Private Sub DrawCloseButton(g As Graphics, index As Integer, tabRect As Rectangle, isSelected As Boolean)
        ' Calculate close button position
        Dim closeButtonX As Integer = tabRect.Right - closeButtonSize - closeButtonPadding - 5
        Dim closeButtonY As Integer = tabRect.Y + (tabRect.Height - closeButtonSize) \ 2
        Dim closeButtonRect As New Rectangle(closeButtonX, closeButtonY, closeButtonSize, closeButtonSize)

        ' Hover state
        Dim isHovered As Boolean = (hoveredCloseButtonIndex = index)

        ' Background circle for hover effect
        If isHovered Then
            ' A translucent red disc sits behind the X only while the cursor is over this button.
            Using brush As New SolidBrush(Color.FromArgb(50, 255, 100, 100))
                g.FillEllipse(brush, closeButtonRect)
            End Using
        End If

        ' X color
        Dim xPen As Pen
        ' Hover takes priority over selection when choosing the X colour.
        If isHovered Then
            xPen = New Pen(Color.Red, 2)
        ElseIf isSelected Then
            xPen = New Pen(Color.FromArgb(120, 120, 120), 1.5)
        Else
            xPen = New Pen(Color.White, 1.5)
        End If

        ' Draw X
        Dim padding As Integer = 4
        ' Each diagonal is inset 4 pixels inside the 16-pixel square, so the X spans 8 pixels.
        g.DrawLine(xPen, closeButtonX + padding, closeButtonY + padding,
               closeButtonX + closeButtonSize - padding, closeButtonY + closeButtonSize - padding)
        g.DrawLine(xPen, closeButtonX + closeButtonSize - padding, closeButtonY + padding,
               closeButtonX + padding, closeButtonY + closeButtonSize - padding)

        xPen.Dispose()
    End Sub

    ''' <summary>
    ''' Only the top corners are rounded; the bottom edge stays square so the tab sits flush on the
    ''' band and content area. With radius 4, each arc lies in an 8x8 box.
    ''' </summary>
    Private Function CreateRoundedRectangle(rect As Rectangle, radius As Integer) As GraphicsPath
        Dim path As New GraphicsPath()

        ' Top-left corner
        path.AddArc(rect.X, rect.Y, radius * 2, radius * 2, 180, 90)
        ' Top-right corner
        path.AddArc(rect.Right - radius * 2, rect.Y, radius * 2, radius * 2, 270, 90)

        ' Right side
        path.AddLine(rect.Right, rect.Y + radius, rect.Right, rect.Bottom)
        ' Bottom side
        path.AddLine(rect.Right, rect.Bottom, rect.X, rect.Bottom)
        ' Left side
        path.AddLine(rect.X, rect.Bottom, rect.X, rect.Y + radius)

        ' Closes the figure from the end of the left side back to the start of the top-left arc.
        path.CloseFigure()
        Return path
    End Function
#End Region

#Region "Mouse Events"
    ''' <summary>
    ''' Hover state is rebuilt from scratch on every move, and the old values are kept only to
    ''' decide whether to repaint.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)

        Dim oldHoveredTab As Integer = hoveredTabIndex
        Dim oldHoveredClose As Integer = hoveredCloseButtonIndex

        hoveredTabIndex = -1
        hoveredCloseButtonIndex = -1
        Me.Cursor = Cursors.Default

        For i As Integer = 0 To TabCount - 1
            Dim tabRect As Rectangle = GetTabRect(i)
            If tabRect.Contains(e.Location) Then
                hoveredTabIndex = i

                ' Check for hover on close button
                Dim closeButtonX As Integer = tabRect.Right - closeButtonSize - closeButtonPadding - 7
                Dim closeButtonY As Integer = tabRect.Y + (tabRect.Height - closeButtonSize) \ 2
                ' The hit box uses the raw tab rect and is 20x20. For right edge R and height 28,
                ' it covers x R-28 to R-8 and y +6 to +26, which surrounds the drawn button's R-26
                ' to R-10 and +7 to +23.
                Dim closeButtonRect As New Rectangle(closeButtonX, closeButtonY, closeButtonSize + 4, closeButtonSize + 4)

                If closeButtonRect.Contains(e.Location) Then
                    hoveredCloseButtonIndex = i
                    Me.Cursor = Cursors.Hand
                Else
                    Me.Cursor = Cursors.Default
                End If

                ' Header rects do not overlap, so the first match is the only one.
                Exit For
            End If
        Next

        ' Only invalidate if hover state changed
        If oldHoveredTab <> hoveredTabIndex Or oldHoveredClose <> hoveredCloseButtonIndex Then
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Clearing both indices stops a tab or button from staying highlighted after the pointer
    ''' leaves the control.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        hoveredTabIndex = -1
        hoveredCloseButtonIndex = -1
        Me.Cursor = Cursors.Default
        Invalidate()
    End Sub

    ''' <summary>
    ''' Uses the same hit box as OnMouseMove, so the hand cursor and a closing click agree.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)

        For i As Integer = 0 To TabCount - 1
            Dim tabRect As Rectangle = GetTabRect(i)
            If tabRect.Contains(e.Location) Then
                ' Check if close button was clicked
                Dim closeButtonX As Integer = tabRect.Right - closeButtonSize - closeButtonPadding - 7
                Dim closeButtonY As Integer = tabRect.Y + (tabRect.Height - closeButtonSize) \ 2
                Dim closeButtonRect As New Rectangle(closeButtonX, closeButtonY, closeButtonSize + 4, closeButtonSize + 4)

                If closeButtonRect.Contains(e.Location) Then
                    ' Close button clicked
                    Dim tabArgs As New TabClosingEventArgs(i, TabPages(i))
                    ' Handlers run synchronously, so any Cancel they set is already in place when
                    ' it is checked below.
                    RaiseEvent TabClosing(Me, tabArgs)

                    If Not tabArgs.Cancel Then
                        TabPages.RemoveAt(i)
                    End If

                    ' Leaving right after RemoveAt avoids continuing over indices that the removal
                    ' has shifted.
                    Exit For
                End If
            End If
        Next
    End Sub
#End Region

#Region "Override"
    ' Critical method to prevent default behavior
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        ' Do nothing - prevent default background painting
    End Sub
#End Region
End Class


''' <summary>
''' Carries the index and page of the clicked close button. Cancel starts False and is read once all
''' handlers return.
''' </summary>
Public Class TabClosingEventArgs
    Inherits EventArgs
    Public Property TabIndex As Integer
    Public Property TabPage As TabPage
    Public Property Cancel As Boolean

    Public Sub New(index As Integer, page As TabPage)
        TabIndex = index
        TabPage = page
        Cancel = False
    End Sub
End Class
