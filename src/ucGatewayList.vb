''' <summary>
''' Tag manager list of gateways (gtable), edited through Pgateway.
''' </summary>
Public Class ucGatewayList
    Inherits ucConfigList

    Public Sub New()
        MyBase.New(canCopy:=True)
    End Sub

    Protected Overrides ReadOnly Property IdColumn As String = "g_id"

    Protected Overrides Function FetchAll() As DataTable
        Return New Gsql().FetchAll()
    End Function

    Protected Overrides Function CreateDialog(id As Integer, isCopy As Boolean) As Form
        Return New Pgateway With {.g_id = CShort(id), .IsCopy = isCopy}
    End Function

    ''' <summary>
    ''' A deleted gateway leaves GatewayDB and its poller, asked to reconnect, finds its row gone
    ''' and stops.
    ''' </summary>
    Protected Overrides Function DeleteRow(id As Integer) As Boolean
        Dim gateway = New Gsql().FetchById(id)
        If Not New Gsql().Delete(id) Then Return False
        GatewayDB.DeleteGate(gateway("g_name").ToString().Trim())
        DeviceTaskManager.RequestReconnect(id)
        Return True
    End Function
End Class
