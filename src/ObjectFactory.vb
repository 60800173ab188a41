' Maps type names to creator functions so objects can be built from a name. RegisterDefaults fills
' in the built-in names once, Register adds or replaces entries, and Create looks them up.
Imports System.Linq
Imports Newtonsoft.Json.Linq

Public Module ObjectFactory
    ''' <summary>
    ''' Keys compare case-insensitively, so "rectangle" and "Rectangle" reach the same creator.
    ''' </summary>
    Private ReadOnly registry As New Dictionary(Of String, Func(Of GraphicObject))(StringComparer.OrdinalIgnoreCase)
    Private initialized As Boolean = False

    Public Sub RegisterDefaults()
        If initialized Then Return
        ' Clearing first drops anything registered before the first RegisterDefaults call.
        registry.Clear()
        Register("Rectangle", Function() New RectangleObject())
        Register("Circle", Function() New CircleObject())
        Register("Text", Function() New TextObject())
        Register("Line", Function() New LineObject())
        Register("Button", Function() New ScadaButtonObject())
        Register("Gauge", Function() New GaugeObject())
        Register("Group", Function() New GroupObject())
        initialized = True
    End Sub

    Public Sub Register(objectType As String, creator As Func(Of GraphicObject))
        If String.IsNullOrWhiteSpace(objectType) Then Throw New ArgumentException("ObjectType cannot be empty.")
        registry(objectType) = creator
    End Sub

    Public Function Create(objectType As String) As GraphicObject
        Dim creator As Func(Of GraphicObject) = Nothing
        ' An unknown name yields Nothing rather than an exception.
        If registry.TryGetValue(objectType, creator) Then
            Return creator()
        End If
        Return Nothing
    End Function

    Public Function KnownTypes() As String()
        Return registry.Keys.ToArray()
    End Function
End Module
