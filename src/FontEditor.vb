' Lets a property grid edit a Font through the standard font dialog: GetEditStyle asks for a modal
' editor, and EditValue opens the dialog and hands back the chosen font.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Public Class FontEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
        Dim editorService As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        ' Without the editor service, or when the dialog is cancelled, the incoming value is
        ' returned unchanged, so the property keeps its font.
        If editorService Is Nothing Then
            Return value
        End If

        Using fontDialog As New FontDialog()
            fontDialog.Font = CType(value, Font)
            If fontDialog.ShowDialog() = DialogResult.OK Then
                Return fontDialog.Font
            End If
        End Using

        Return value
    End Function
End Class
