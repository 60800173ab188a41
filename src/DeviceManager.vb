''' <summary>
''' Holds stations by name, with their poll status, under the same rules as GatewayManager: one lock
''' covers the stations and _lastSnapshot.
''' </summary>
Public Class DeviceManager
    ''' <summary>
    ''' Entries are keyed by station name, and SetDevice changes each DValue in place rather than
    ''' replacing it.
    ''' </summary>
    Private ReadOnly devices As New Dictionary(Of String, DValue)()
    Private ReadOnly lockObj As New Object()
    ''' <summary>
    ''' Holds the status last reported by GetChangedDevices for each name; quality is not kept, so a
    ''' change of quality alone is never reported.
    ''' </summary>
    Private ReadOnly _lastSnapshot As New Dictionary(Of String, Object)()

    Public Sub CreateDevice(deviceName As String, deviceId As Integer, Optional initialValue As Object = Nothing)
        SyncLock lockObj
            ' An existing name is left as it is, including its id and status; a new station starts
            ' with quality BAD until SetDevice is called.
            If Not devices.ContainsKey(deviceName) Then
                devices(deviceName) = New DValue() With {
                    .S_id = deviceId,
                    .Status = initialValue,
                    .Timestamp = DateTime.Now(),
                    .Quality = "BAD"
                }
            End If
        End SyncLock
    End Sub

    Public Sub SetDevice(deviceName As String, value As Object, Optional quality As String = "GOOD")
        SyncLock lockObj
            ' Unknown names are ignored. Status is copied into PrvStatus before it is overwritten,
            ' so a status of "READING" followed by SetDevice "CONNECTED" leaves PrvStatus
            ' "READING".
            If devices.ContainsKey(deviceName) Then
                Dim d = devices(deviceName)
                d.PrvStatus = d.Status
                d.Status = value
                d.Timestamp = DateTime.Now()
                d.Quality = quality
            End If
        End SyncLock
    End Sub

    Public Function GetDevice(deviceName As String) As DValue
        SyncLock lockObj
            Dim d As DValue = Nothing
            devices.TryGetValue(deviceName, d)
            ' The stored object itself is returned, so its fields follow later SetDevice calls.
            Return d
        End SyncLock
    End Function

    Public Function GetDeviceValue(deviceName As String) As Object
        ' Nothing for an unknown name, through the null-conditional access.
        Return GetDevice(deviceName)?.Status
    End Function

    Public Function GetDevicePrvValue(deviceName As String) As Object
        Return GetDevice(deviceName)?.PrvStatus
    End Function

    ''' <summary>
    ''' Refused when newName is already used; the entry moves with its status.
    ''' </summary>
    Public Function UpdateDevice(oldName As String, newName As String) As Boolean
        SyncLock lockObj
            If devices.ContainsKey(oldName) AndAlso Not devices.ContainsKey(newName) Then
                devices(newName) = devices(oldName)
                devices.Remove(oldName)
                Return True
            End If
            Return False
        End SyncLock
    End Function

    Public Function GetAllDevices() As Dictionary(Of String, DValue)
        SyncLock lockObj
            ' Only the dictionary is copied; the DValue entries are the same objects the manager
            ' updates.
            Return New Dictionary(Of String, DValue)(devices)
        End SyncLock
    End Function

    ''' <summary>
    ''' As GatewayManager.GetChangedGates: the first call returns every station, later calls the ones
    ''' whose status changed since.
    ''' </summary>
    Public Function GetChangedDevices() As Dictionary(Of String, Object)
        SyncLock lockObj
            Dim result As New Dictionary(Of String, Object)()
            For Each kvp In devices
                Dim snap As Object = Nothing
                ' Object.Equals compares boxed values by type and value, so writing "READING"
                ' twice is reported once.
                If Not _lastSnapshot.TryGetValue(kvp.Key, snap) OrElse Not Equals(snap, kvp.Value.Status) Then
                    result(kvp.Key) = kvp.Value.Status
                    _lastSnapshot(kvp.Key) = kvp.Value.Status
                End If
            Next
            Return result
        End SyncLock
    End Function
End Class
