' Serializes System.Drawing.Color for Json.NET as an object holding one packed ARGB integer, so
' alpha survives the round trip; for example, opaque red is written as {"ARGB": -65536}.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Drawing

Public Class JsonColorConverter
    Inherits JsonConverter

    Public Overrides Function CanConvert(objectType As System.Type) As Boolean
        Return (objectType Is GetType(Color))
    End Function

    Public Overrides Function ReadJson(reader As JsonReader, objectType As System.Type, existingValue As Object, serializer As JsonSerializer) As Object
        ' A JSON null reads back as Transparent instead of failing.
        If reader.TokenType = JsonToken.Null Then
            Return Color.Transparent
        End If
        Dim obj = JObject.Load(reader)
        Dim argb = CType(obj("ARGB"), Integer)
        Return Color.FromArgb(argb)
    End Function

    Public Overrides Sub WriteJson(writer As JsonWriter, value As Object, serializer As JsonSerializer)
        Dim c = CType(value, Color)
        Dim obj As New JObject()
        obj("ARGB") = c.ToArgb()
        obj.WriteTo(writer)
    End Sub
End Class
