''' <summary>
''' Tag manager list of station parameters (ptable), edited through pParameter.
''' </summary>
Public Class ucStationPara
    Inherits ucConfigList

    Public Sub New()
        MyBase.New(canCopy:=True)
    End Sub

    Protected Overrides ReadOnly Property IdColumn As String = "p_id"

    Protected Overrides Function FetchAll() As DataTable
        Return New Psql().FetchAll()
    End Function

    Protected Overrides Function CreateDialog(id As Integer, isCopy As Boolean) As Form
        Return New pParameter With {.p_id = CShort(id), .IsCopy = isCopy}
    End Function

    ''' <summary>
    ''' A deleted parameter's tag leaves TagDB on each station of its type, and their gateways'
    ''' pollers read their stations again.
    ''' </summary>
    Protected Overrides Function DeleteRow(id As Integer) As Boolean
        Dim para = New Psql().FetchById(id)
        If Not New Psql().Delete(id) Then Return False
        For Each station As DataRow In New Ssql().FetchByDeviceTypeId(CLng(para("p_dt_id"))).Rows
            TagDB.DeleteTag(station("d_name").ToString().Trim() & "." & para("p_key").ToString().Trim())
            DeviceTaskManager.RequestRefresh(CInt(station("d_g_id")))
        Next
        Return True
    End Function
End Class
