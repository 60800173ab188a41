''' <summary>
''' Sidebar whose buttons open the designer and tag-manager windows, keeping at most one open window
''' of each type. The refresh button does no work itself. It only raises RefreshGraphics for
''' whatever code subscribes.
''' </summary>
Public Class leftSideBar

    Public Event RefreshGraphics()

    Private Sub BtnGraphics_Click(sender As Object, e As EventArgs) Handles BtnGraphics.Click
        Try
            ' Mở GraphicsWindow nếu chưa tồn tại
            Dim graphicsForm = Application.OpenForms.OfType(Of DesignerForm).FirstOrDefault()
            If graphicsForm Is Nothing Then
                graphicsForm = New DesignerForm()
                graphicsForm.Show()
            Else
                graphicsForm.Activate()
            End If
        Catch ex As Exception
            Console.WriteLine("Designer failed to open: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With no subscribers, raising the event does nothing.
    ''' </summary>
    Private Sub BtnRefresh_Click(sender As Object, e As EventArgs) Handles BtnRefresh.Click
        ' Đây là logic "reload" hoặc "refresh" tuỳ chỉnh
        RaiseEvent RefreshGraphics()
    End Sub

    Private Sub BtnTag_Click(sender As Object, e As EventArgs) Handles BtnTag.Click
        Try
            ' Mở TagManForm nếu chưa tồn tại
            Dim tagForm = Application.OpenForms.OfType(Of TagManForm).FirstOrDefault()
            If tagForm Is Nothing Then
                tagForm = New TagManForm()
                tagForm.Show()
            Else
                tagForm.Activate()
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
