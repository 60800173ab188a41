''' <summary>
''' Keeps named gateway records in memory and lets callers create, update, read, rename and delete
''' them by name. Every public member holds the same lock for its whole body. CreateGate adds a
''' record marked "BAD", and SetGate overwrites its status, time and quality, with quality
''' defaulting to "GOOD". GetChangedGates is for polling: it compares each record with the status
''' and quality it last reported and returns only those that differ. A renamed record gets no
''' snapshot under its new name, so the next poll reports it as unseen.
''' </summary>
Public Class GatewayManager
    ''' <summary>
    ''' Holds the status and quality that GetChangedGates last returned for one gateway. The
    ''' timestamp is not kept, so rewriting the same values does not count as a change.
    ''' </summary>
    Private Class GatSnapshot
        Public Property Status As Object
        Public Property Quality As String
    End Class
    Private ReadOnly gateways As New Dictionary(Of String, GatValue)()

    ''' <summary>
    ''' One lock guards both gateways and _lastSnapshot, so a poll never sees a record in the middle
    ''' of an update.
    ''' </summary>
    Private ReadOnly lockObj As New Object()

    '' internal memory 
    Public Sub CreateGate(gateName As String, gatewayId As Integer, Optional initialValue As Object = Nothing)
        SyncLock lockObj
            If Not gateways.ContainsKey(gateName) Then
                ' An existing name is left untouched, so a second CreateGate neither resets the
                ' value nor changes the id.
                gateways(gateName) = New GatValue() With {
                .G_id = gatewayId,
                .Status = initialValue,
                .Timestamp = DateTime.Now(),
                .Quality = "BAD"
            }

            End If
        End SyncLock
    End Sub

    Public Sub SetGate(gateName As String, value As Object, Optional quality As String = "GOOD")
        SyncLock lockObj
            ' Unknown names are ignored without error, so CreateGate must run first.
            If gateways.ContainsKey(gateName) Then
                gateways(gateName).Status = value
                gateways(gateName).Timestamp = DateTime.Now()
                gateways(gateName).Quality = quality
            End If
        End SyncLock
    End Sub

    Public Function GetGateValue(gateName As String) As Object
        SyncLock lockObj
            If gateways.ContainsKey(gateName) Then
                Return gateways(gateName).Status
            End If
            Return Nothing
        End SyncLock
    End Function

    Public Function GetGate(gateName As String) As GatValue
        SyncLock lockObj
            If gateways.ContainsKey(gateName) Then
                Return gateways(gateName)
            End If
            Return Nothing
        End SyncLock
    End Function

    Public Function DeleteGate(gateName As String) As Boolean
        SyncLock lockObj
            If gateways.ContainsKey(gateName) Then
                gateways.Remove(gateName)
                Return True
            End If
            Return False
        End SyncLock
    End Function

    Public Function UpdateGate(oldName As String, newName As String) As Boolean
        SyncLock lockObj
            ' Fails when the old name is missing or the new name is already taken, so a rename
            ' never overwrites another gateway.
            If gateways.ContainsKey(oldName) AndAlso Not gateways.ContainsKey(newName) Then
                Dim g = gateways(oldName)
                gateways.Remove(oldName)
                gateways(newName) = g
                Return True
            End If
            Return False
        End SyncLock
    End Function

    Public Function GetAllGates() As Dictionary(Of String, GatValue)
        SyncLock lockObj
            ' The result is a new dictionary, so the caller can add or remove keys without
            ' touching the shared one.
            Return New Dictionary(Of String, GatValue)(gateways)
        End SyncLock
    End Function

    Public Function GetAllGateValues() As Dictionary(Of String, Object)
        SyncLock lockObj
            Dim result As New Dictionary(Of String, Object)()
            For Each kvp In gateways
                result(kvp.Key) = kvp.Value.Status
            Next
            Return result
        End SyncLock
    End Function

    Dim _lastSnapshot As New Dictionary(Of String, GatSnapshot)()

    Public Function GetChangedGates() As Dictionary(Of String, Object)
        SyncLock lockObj
            Dim result As New Dictionary(Of String, Object)()

            For Each kvp In gateways
                Dim key = kvp.Key
                Dim curVal As Object = kvp.Value.Status
                Dim curQual As String = kvp.Value.Quality

                ' A name seen for the first time is always reported, so the first call returns
                ' every gateway.
                If Not _lastSnapshot.ContainsKey(key) Then
                    ' القيمة لم تُرصد من قبل
                    result(key) = curVal
                    _lastSnapshot(key) = New GatSnapshot With {
                    .Status = curVal,
                    .Quality = curQual
                }
                Else
                    Dim snap = _lastSnapshot(key)
                    ' Shared Equals treats two Nothing values as equal and compares boxed values
                    ' by their type, so Integer 5 against Integer 5 is no change, but Integer 5
                    ' against Double 5.0 is reported.
                    Dim valueChanged = Not Equals(snap.Status, curVal)
                    Dim qualityChanged = (snap.Quality <> curQual)

                    ' أي اختلاف في value أو quality نُدرج التاج
                    If valueChanged OrElse qualityChanged Then
                        result(key) = curVal
                        _lastSnapshot(key) = New GatSnapshot With {
                        .Status = curVal,
                        .Quality = curQual
                    }
                    End If
                End If
            Next

            Return result
        End SyncLock
    End Function

End Class
