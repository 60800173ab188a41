''' <summary>
''' Tag manager list of parameter types (pttable), edited through pParaType.
''' </summary>
Public Class ucParaType
    Inherits ucConfigList

    Public Sub New()
        MyBase.New(canCopy:=False)
    End Sub

    Protected Overrides ReadOnly Property IdColumn As String = "pt_id"

    Protected Overrides Function FetchAll() As DataTable
        Return New Ptsql().FetchAll()
    End Function

    Protected Overrides Function CreateDialog(id As Integer, isCopy As Boolean) As Form
        ' CShort narrows the id for pParaType. Copy is off for this list, so isCopy is never
        ' passed on.
        Return New pParaType With {.pt_id = CShort(id)}
    End Function

    Protected Overrides Function DeleteRow(id As Integer) As Boolean
        ' Only the row goes. Nothing in TagDB or the pollers is touched here, unlike the station
        ' and parameter lists.
        Return New Ptsql().Delete(id)
    End Function
End Class
