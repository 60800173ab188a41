' Describes one colored band of a gauge scale as a start value, an end value and a color; a new
' zone starts as 0 to 50 in green and shows in lists as "0-50 → Green".
Imports System.ComponentModel
Imports Newtonsoft.Json

' Color zone definition
<Serializable> Public Class GaugeColorZone
    <DisplayName("Start Value"), Description("Starting value of the color zone")>
    Public Property StartValue As Double

    <DisplayName("End Value"), Description("Ending value of the color zone")>
    Public Property EndValue As Double

    <DisplayName("Color"), Description("Color for this zone")>
    Public Property Color As Color

    Public Overrides Function ToString() As String
        Return $"{StartValue}-{EndValue} → {Color.Name}"
    End Function

    Public Sub New()
        Me.StartValue = 0
        Me.EndValue = 50
        Me.Color = Color.Green
    End Sub
End Class
