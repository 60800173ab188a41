''' <summary>
''' The run-time stores shared by the polling tasks and the screens.
''' </summary>
Public Module GlobalTags
    Public TagDB As New TagManager()
    Public GatewayDB As New GatewayManager()
    Public DeviceDB As New DeviceManager()

    ''' <summary>
    ''' The configured tags as TagSql.FetchAllTags gives them; empty until the station starts.
    ''' </summary>
    Public SysTagList As New DataTable()
End Module

Public Class TagValue
    Public Property Value As Object
    Public Property Timestamp As DateTime
    Public Property Quality As String
End Class

Public Class GatValue
    Public Property G_id As Integer
    Public Property Status As Object
    Public Property Timestamp As DateTime
    Public Property Quality As String
End Class

Public Class DValue
    Public Property S_id As Integer
    Public Property Status As Object
    ''' <summary>
    ''' The status before the last SetDevice, so a popup can tell a reading after a good poll from
    ''' one after a failure.
    ''' </summary>
    Public Property PrvStatus As Object
    Public Property Timestamp As DateTime
    Public Property Quality As String
End Class
