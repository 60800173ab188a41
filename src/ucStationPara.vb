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

    Protected Overrides Function DeleteRow(id As Integer) As Boolean
        Return New Psql().Delete(id)
    End Function
End Class
