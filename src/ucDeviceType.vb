''' <summary>
''' Tag manager list of station types (dttable), edited through pDeviceType.
''' </summary>
Public Class ucDeviceType
    Inherits ucConfigList

    Public Sub New()
        MyBase.New(canCopy:=False)
    End Sub

    Protected Overrides ReadOnly Property IdColumn As String = "dt_id"

    Protected Overrides Function FetchAll() As DataTable
        Return New Dtsql().FetchAll()
    End Function

    Protected Overrides Function CreateDialog(id As Integer, isCopy As Boolean) As Form
        ' CShort narrows the id for pDeviceType. Copy is off for this list, so isCopy is never
        ' passed on.
        Return New pDeviceType With {.dt_id = CShort(id)}
    End Function

    Protected Overrides Function DeleteRow(id As Integer) As Boolean
        ' Only the row goes. Unlike the station and gateway lists, nothing in TagDB or the pollers
        ' is touched here.
        Return New Dtsql().Delete(id)
    End Function
End Class
