' Reads only the type and layout from saved JSON up front and defers full construction until first
' drawn. The first Draw calls EnsureLoaded, which applies the base settings and builds the real
' shape through ScadaFileHelper.LoadObject; later calls reuse that shape.
Imports System.Drawing
Imports System.Windows.Forms
Imports Newtonsoft.Json.Linq

Public Class LazyGraphicObject
    Inherits GraphicObject
    Private _data As JObject
    Private _loaded As Boolean = False
    Private _shape As GraphicObject
    Public Sub New(data As JObject)
        Try
            _data = data
            ObjectType = data("ObjectType")?.ToString()
            X = data.Value(Of Integer)("X")
            Y = data.Value(Of Integer)("Y")
            Width = data.Value(Of Integer)("Width")
            Height = data.Value(Of Integer)("Height")
        Catch ex As Exception

        End Try

    End Sub

    Public Sub EnsureLoaded()
        Try
            If _loaded Then Return
            LoadExtra(_data)
            _shape = ScadaFileHelper.LoadObject(_data)
            ' _loaded is set only after both steps succeed, so a failed load is tried again on the
            ' next call.
            _loaded = True
        Catch ex As Exception
            Debug.WriteLine($"Deferred object load failed: {ex.Message}")
        End Try

    End Sub

    Public Overrides Sub Draw(g As Drawing.Graphics)
        Try
            ' Draw triggers the deferred load, then paints the loaded shape where this object is.
            EnsureLoaded()
            ' Shifts the loaded shape by the difference so it sits at this object's position; a
            ' wrapper at (50,40) with a shape at (0,0) gives Move(50,40).
            _shape.Move(X - _shape.X, Y - _shape.Y)
            _shape.Draw(g)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses only the eagerly read bounds, so hit testing never forces a load.
    ''' </summary>
    Public Overrides Function HitTest(p As Drawing.Point) As Boolean
        Return GetBounds().Contains(p)
    End Function
End Class
