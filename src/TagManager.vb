''' <summary>
''' Follows the same rules as GatewayManager: one lock covers both tags and _lastSnapshot, and names are
''' unique keys.
''' </summary>
Public Class TagManager
    ''' <summary>
    ''' Holds the value and quality that GetChangedTags last returned for one tag. The timestamp is
    ''' not kept, so a SetTag call with the same value and quality is not reported again.
    ''' </summary>
    Private Class TagSnapshot
        Public Property Value As Object
        Public Property Quality As String
    End Class
    Private ReadOnly tags As New Dictionary(Of String, TagValue)()
    Private ReadOnly lockObj As New Object()

    '' internal memory 
    Public Sub CreateTag(tagName As String, Optional initialValue As Object = Nothing)
        SyncLock lockObj
            ' An existing name is left as it is. A new tag starts with quality "BAD" until SetTag
            ' or SetTagQuality changes it.
            If Not tags.ContainsKey(tagName) Then
                tags(tagName) = New TagValue() With {
                    .Value = initialValue,
                    .Timestamp = DateTime.Now(),
                    .Quality = "BAD"
                }
            End If
        End SyncLock
    End Sub

    Public Sub SetTag(tagName As String, value As Object, Optional quality As String = "GOOD")
        SyncLock lockObj
            ' Writes to an unknown name are dropped without error.
            If tags.ContainsKey(tagName) Then
                tags(tagName).Value = value
                tags(tagName).Timestamp = DateTime.Now()
                tags(tagName).Quality = quality
            End If
        End SyncLock
    End Sub

    Public Sub SetTagQuality(tagName As String, quality As String)
        SyncLock lockObj
            ' SyncLock is re-entrant on the same thread, so GetTagValue and SetTag can take
            ' lockObj again here. Holding the lock across both calls stops another thread from
            ' changing the value between the read and the write. The timestamp is refreshed too.
            ' For a missing tag, the read gives Nothing and SetTag does nothing.
            SetTag(tagName, GetTagValue(tagName), quality)
        End SyncLock


    End Sub

    Public Function GetTagValue(tagName As String) As Object
        SyncLock lockObj
            If tags.ContainsKey(tagName) Then
                Return tags(tagName).Value
            End If
            Return Nothing
        End SyncLock
    End Function

    ''' <summary>
    ''' The record is returned typed as Object, or Nothing for an unknown name, so callers must cast
    ''' it.
    ''' </summary>
    Public Function GetTag(tagName As String) As Object
        SyncLock lockObj
            If tags.ContainsKey(tagName) Then
                Return tags(tagName)
            End If
            Return Nothing
        End SyncLock
    End Function

    Public Function DeleteTag(tagName As String) As Boolean
        SyncLock lockObj
            If tags.ContainsKey(tagName) Then
                tags.Remove(tagName)
                ' The snapshot is removed too, so a tag later created again under this name is
                ' reported on the next GetChangedTags as if never seen.
                _lastSnapshot.Remove(tagName)
                Return True
            End If
            Return False
        End SyncLock
    End Function

    Public Function UpdateTagName(oldName As String, newName As String) As Boolean
        SyncLock lockObj
            ' The snapshot under oldName is not moved. The next GetChangedTags therefore reports
            ' newName as a new tag, and the old entry stays in _lastSnapshot.
            If tags.ContainsKey(oldName) AndAlso Not tags.ContainsKey(newName) Then
                Dim tagObj = tags(oldName)
                tags.Remove(oldName)
                tags(newName) = tagObj
                Return True
            End If
            Return False
        End SyncLock
    End Function

    Public Function GetAllTags() As Dictionary(Of String, TagValue)
        SyncLock lockObj
            Return New Dictionary(Of String, TagValue)(tags)
        End SyncLock
    End Function

    Public Function GetAllTagValues() As Dictionary(Of String, Object)
        SyncLock lockObj
            ' Giving the result tags.Count as its starting capacity avoids regrowth while copying.
            Dim result As New Dictionary(Of String, Object)(tags.Count)
            For Each kvp In tags
                result(kvp.Key) = kvp.Value.Value
            Next
            Return result
        End SyncLock
    End Function

    ' Dictionary لتخزين آخر لقطة لكل تاغ (value + quality)
    Dim _lastSnapshot As New Dictionary(Of String, TagSnapshot)()

    Public Function GetChangedTags() As Dictionary(Of String, Object)
        SyncLock lockObj
            Dim result As New Dictionary(Of String, Object)()

            For Each kvp In tags
                Dim key = kvp.Key
                Dim curVal As Object = kvp.Value.Value
                Dim curQual As String = kvp.Value.Quality

                ' A name seen for the first time is always reported, so after the first poll only
                ' changed tags come back.
                If Not _lastSnapshot.ContainsKey(key) Then
                    ' القيمة لم تُرصد من قبل
                    result(key) = curVal
                    _lastSnapshot(key) = New TagSnapshot With {
                    .Value = curVal,
                    .Quality = curQual
                }
                Else
                    Dim snap = _lastSnapshot(key)
                    ' Example: with a snapshot of 10 and "GOOD", SetTag(name, 10, "BAD") is
                    ' reported through qualityChanged alone. The returned entry holds only the
                    ' value 10, not the quality.
                    Dim valueChanged = Not Equals(snap.Value, curVal)
                    Dim qualityChanged = (snap.Quality <> curQual)

                    ' أي اختلاف في value أو quality نُدرج التاج
                    If valueChanged OrElse qualityChanged Then
                        result(key) = curVal
                        _lastSnapshot(key) = New TagSnapshot With {
                        .Value = curVal,
                        .Quality = curQual
                    }
                    End If
                End If
            Next

            Return result
        End SyncLock
    End Function


End Class
