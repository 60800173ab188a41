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

    Protected Overrides Function DeleteRow(id As Integer) As Boolean
        Return New Ssql().Delete(id)
    End Function
End Class
