''' <summary>
''' Tag manager list of stations (dtable), edited through pStation.
''' </summary>
Public Class ucStationList
    Inherits ucConfigList

    Public Sub New()
        MyBase.New(canCopy:=True)
    End Sub

    Protected Overrides ReadOnly Property IdColumn As String = "d_id"

    Protected Overrides Function FetchAll() As DataTable
        Return New Ssql().FetchAll()
    End Function

    Protected Overrides Function CreateDialog(id As Integer, isCopy As Boolean) As Form
        Return New pStation With {.s_id = CShort(id), .IsCopy = isCopy}
    End Function

    ''' <summary>
    ''' A deleted station's tags leave TagDB and its gateway's poller reads its stations again.
    ''' </summary>
    Protected Overrides Function DeleteRow(id As Integer) As Boolean
        Dim station = New Ssql().FetchById(id)
        Dim tags = New TagSql().FetchDeviceTags(id)
        If Not New Ssql().Delete(id) Then Return False
        For Each row As DataRow In tags.Rows
            TagDB.DeleteTag(row("sys_tag").ToString().Trim())
        Next
        DeviceTaskManager.RequestRefresh(CInt(station("d_g_id")))
        Return True
    End Function
End Class
