Imports System.IO
Imports Newtonsoft.Json

''' <summary>
''' Named settings kept as JSON in settings.json beside the program. Each call reads the file
''' afresh, so a value set by the designer is what the run-time station reads.
''' </summary>
Public Class AppSettingsManager
    Private Shared ReadOnly lockObj As New Object()

    Private Shared ReadOnly SettingsFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.json")

    ''' <summary>
    ''' A missing key, or a value that does not convert to T, gives defaultValue.
    ''' </summary>
    Public Shared Function GetValue(Of T)(key As String, defaultValue As T) As T
        SyncLock lockObj
            Dim value As String = Nothing
            If Not Load().TryGetValue(key, value) Then Return defaultValue
            Try
                Return CType(Convert.ChangeType(value, GetType(T), Globalization.CultureInfo.InvariantCulture), T)
            Catch ex As Exception
                Return defaultValue
            End Try
        End SyncLock
    End Function

    Public Shared Sub SetValue(key As String, value As Object)
        SyncLock lockObj
            Dim settings = Load()
            settings(key) = Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
            File.WriteAllText(SettingsFile, JsonConvert.SerializeObject(settings, Formatting.Indented))
        End SyncLock
    End Sub

    Private Shared Function Load() As Dictionary(Of String, String)
        If Not File.Exists(SettingsFile) Then Return New Dictionary(Of String, String)
        Return If(JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(File.ReadAllText(SettingsFile)), New Dictionary(Of String, String))
    End Function
End Class
