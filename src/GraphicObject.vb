' Defines the shared base for drawable editor objects and the group container. GraphicObject holds
' layout, layering and click-action settings, handles moving, handle resizing, cloning and JSON
' extras, and leaves drawing and hit testing to subclasses. GroupObject keeps children in
' coordinates relative to its own X and Y: Draw translates the graphics, HitTest shifts the point,
' and Move changes only the group's origin. FlattenToIndividualObjects turns children back into
' absolute positions.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Linq

<Serializable> Public MustInherit Class GraphicObject
    <JsonIgnore>
    <Browsable(False)>
    Public Overridable ReadOnly Property CreateAsRuntimeControl As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable Function CreateRuntimeControl() As Control
        Return Nothing
    End Function
    <Browsable(False)> Public Property ObjectType As String
    <Category("Layout")> Public Property X As Integer
    <Category("Layout")> Public Property Y As Integer

    <Category("Layout")> Public Property Width As Integer
    <Category("Layout")> Public Property Height As Integer
    <Category("Layout"), Description("Controls the layering order. Higher values appear in front.")>
    Public Property ZOrder As Integer = 0
    ''' <summary>
    ''' Back-reference to the containing group, excluded from JSON and the grid; a group sets it
    ''' when cloning its children and clears it when flattening.
    ''' </summary>
    <JsonIgnore>
    <Browsable(False)>
    Public Property ParentGroup As GroupObject = Nothing

    ' Navigation/Click Action Properties
    <Category("Click Action"), Description("Type of action when clicked")>
    Public Property ClickAction As ClickActionType = ClickActionType.None

    <Category("Click Action"), Description("Target screen for navigation or popup")>
    Public Property ClickTargetScreen As String = ""

    Public Enum ClickActionType
        None
        Navigation
        PopupOpen
    End Enum
    Public Overridable Function GetBounds() As Rectangle
        Return New Rectangle(Me.X, Me.Y, Me.Width, Me.Height)
    End Function
    Public Overridable Sub Move(dx As Integer, dy As Integer)
        X += dx
        Y += dy
    End Sub
    MustOverride Sub Draw(g As Graphics)
    MustOverride Function HitTest(p As Point) As Boolean

    ''' <summary>
    ''' Writes the base settings; ClickAction is stored by enum name, such as "Navigation", so
    ''' LoadExtra can parse it back.
    ''' </summary>
    Public Overridable Sub SaveExtra(jo As JObject)
        jo("ZOrder") = ZOrder
        jo("ClickAction") = ClickAction.ToString()
        jo("ClickTargetScreen") = ClickTargetScreen
    End Sub

    ''' <summary>
    ''' Each key is optional, and a missing key leaves the current value; an unknown ClickAction
    ''' name makes Enum.Parse throw.
    ''' </summary>
    Public Overridable Sub LoadExtra(tok As JObject)
        If tok("ZOrder") IsNot Nothing Then ZOrder = tok.Value(Of Integer)("ZOrder")
        If tok("ClickAction") IsNot Nothing Then ClickAction = CType([Enum].Parse(GetType(ClickActionType), tok.Value(Of String)("ClickAction")), ClickActionType)
        If tok("ClickTargetScreen") IsNot Nothing Then ClickTargetScreen = tok.Value(Of String)("ClickTargetScreen")
    End Sub


    ' Resizing by handle index
    ' 0: top, 1: left, 2: bottom, 3: right
    Public Overridable Sub Resize(handleIndex As Integer, pos As Point)
        ' Prevent negative width/height
        Select Case handleIndex
            ' Dragging the top edge moves Y and grows Height by the same amount, so the bottom
            ' stays fixed: with Y=100 and Height=50, dragging to 80 gives Y=80 and Height=70.
            Case 0
                Dim deltaTop = Me.Y - pos.Y
                Y = pos.Y
                Height += deltaTop
            Case 1
                Dim deltaLeft = Me.X - pos.X
                X = pos.X
                Width += deltaLeft

            Case 2
                Height = pos.Y - Me.Y
            Case 3
                Width = pos.X - Me.X
        End Select
        ' Push minimum size
        If (Me.Width < 1) Then Width = 1
        If (Me.Height < 1) Then Height = 1
    End Sub

    ''' <summary>
    ''' MemberwiseClone is shallow, so reference-type members, including ParentGroup, are shared
    ''' with the original.
    ''' </summary>
    Public Overridable Function Clone() As GraphicObject
        Return CType(Me.MemberwiseClone(), GraphicObject)
    End Function

    ''' <summary>
    ''' Returns True if this object has a click action configured
    ''' </summary>
    <JsonIgnore>
    <Browsable(False)>
    Public Overridable ReadOnly Property IsClickable As Boolean
        Get
            ' Needs both an action other than None and a non-blank target screen;
            ' ExecuteClickAction returns early otherwise.
            Return ClickAction <> ClickActionType.None AndAlso Not String.IsNullOrWhiteSpace(ClickTargetScreen)
        End Get
    End Property

    ''' <summary>
    ''' Execute the click action if configured. Called when user clicks on the object in Runtime mode.
    ''' </summary>
    Public Overridable Sub ExecuteClickAction()
        If Not IsClickable Then
            Return
        End If

        Select Case ClickAction
            Case ClickActionType.Navigation
                ' Navigate to the target screen
                RuntimeServices.RequestNavigation(ClickTargetScreen)
                Debug.WriteLine($"Click Action: Navigate to {ClickTargetScreen}")

            Case ClickActionType.PopupOpen
                ' Open the target screen as a popup/modal form
                RuntimeServices.RequestPopup(ClickTargetScreen)
                Debug.WriteLine($"Click Action: Open popup {ClickTargetScreen}")
        End Select
    End Sub

End Class

<Serializable> Public Class GroupObject : Inherits GraphicObject
    Public Property Children As New List(Of GraphicObject)

    ' Store original bounds when group is selected for resizing
    <JsonIgnore> Public Property OriginalGroupBounds As Rectangle
    ''' <summary>
    ''' Snapshot of each child's rectangle, keyed by the child object itself; like
    ''' OriginalGroupBounds, it is not saved to JSON.
    ''' </summary>
    <JsonIgnore> Public Property OriginalChildBounds As New Dictionary(Of GraphicObject, Rectangle)

    Public Sub New()
        Me.ObjectType = "group"
        ' A new group has zero size until UpdateBounds measures its children.
        Width = 0
        Height = 0
    End Sub
    ''' <summary>
    ''' Mutates the children in place by adding the group's origin, and recurses so nested offsets
    ''' add up: a group at (100,50) holding a group at (10,5) with a child at (2,2) yields that
    ''' child at (112,57). Only non-group objects are returned, each with ParentGroup cleared.
    ''' </summary>
    Public Function FlattenToIndividualObjects() As List(Of GraphicObject)
        Dim NewChildren As New List(Of GraphicObject)
        For Each obj In Me.Children
            obj.X += Me.X
            obj.Y += Me.Y
            If TypeOf obj Is LineObject Then
                Dim line = CType(obj, LineObject)
                line.X2 += Me.X
                line.Y2 += Me.Y
            End If
            If TypeOf obj Is GroupObject Then
                NewChildren.AddRange(CType(obj, GroupObject).FlattenToIndividualObjects())
            Else
                obj.ParentGroup = Nothing
                NewChildren.Add(obj)
            End If

        Next
        Return NewChildren
    End Function

    Public Overrides Sub Draw(g As Graphics)
        ' Translate graphics for relative children rendering
        Dim state = g.Save()
        g.TranslateTransform(X, Y)
        For Each Child In Children
            Child.Draw(g)
        Next
        g.Restore(state)
        ' Optionally, draw group bounds for visual feedback
        Using pen As New Pen(Color.Gray, 1)
            pen.DashStyle = DashStyle.Dot
            g.DrawRectangle(pen, Me.X, Me.Y, Me.Width, Me.Height)
        End Using
    End Sub

    ''' <summary>
    ''' A point inside the group rectangle hits at once; otherwise it is shifted into group-relative
    ''' coordinates, so a child outside the group's size can still be picked.
    ''' </summary>
    Public Overrides Function HitTest(p As Point) As Boolean
        Dim groupRect As New Rectangle(X, Y, Width, Height)
        If groupRect.Contains(p) Then
            Return True
        Else
            Dim relativeP = New Point(p.X - X, p.Y - Y)
            For Each Child In Children
                If Child.HitTest(relativeP) Then Return True
            Next
            Return False
        End If

    End Function

    Public Overrides Function GetBounds() As Rectangle
        Return New Rectangle(Me.X, Me.Y, Me.Width, Me.Height)
    End Function

    Public Overrides Sub Move(dx As Integer, dy As Integer)
        Me.X += dx
        Me.Y += dy
        ' Do NOT move children here
    End Sub

    ''' <summary>
    ''' Builds a fresh group rather than a shallow copy, so each child is cloned and re-parented to
    ''' the new group instead of shared.
    ''' </summary>
    Public Overrides Function Clone() As GraphicObject
        Dim g As New GroupObject() With {
            .X = Me.X,
            .Y = Me.Y,
            .Width = Me.Width,
            .Height = Me.Height,
            .ZOrder = Me.ZOrder,
            .ClickAction = Me.ClickAction,
            .ClickTargetScreen = Me.ClickTargetScreen
        }

        For Each child In Me.Children
            Dim cloneChild = child.Clone()
            cloneChild.ParentGroup = g ' Assign ParentGroup to the group clone
            g.Children.Add(cloneChild)
        Next

        Return g
    End Function

    Public Overrides Sub Resize(handleIndex As Integer, pos As Point)
        Return

    End Sub

    ''' <summary>
    ''' Recalculate group bounds from children
    ''' </summary>
    Public Sub UpdateBounds()
        If Children.Count = 0 Then
            Return
        End If

        ' Only the union's size is used, and X and Y stay put: children at (0,0,10,10) and
        ' (20,5,10,10) unite to (0,0,30,15), giving Width 30 and Height 15.
        Dim newBounds = Children(0).GetBounds()

        For i = 1 To Children.Count - 1
            newBounds = Rectangle.Union(newBounds, Children(i).GetBounds())
        Next

        Me.Width = newBounds.Width
        Me.Height = newBounds.Height

    End Sub

End Class
