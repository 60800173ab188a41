' Dialog that sends a test report email for the report record chosen by SelectedId, which must be
' set before Send is clicked. The Send click hides the buttons, shows a wait indicator and runs
' SendEmailWork on a background thread. When the work finishes, the label shows green success or
' red failure text. SendEmailWork gathers the names of the sample files and passes them, with the
' fetched row, to EE_Control.ExcelEmail.
Imports System.IO

Public Class pTestEmail
    Private Rp_sql As New Rpsql
    Public SelectedId As Integer
    Private Function SendEmailWork() As Boolean
        Try
            ' Only bare file names are kept, in a set that ignores letter case.
            Dim fileNames = New HashSet(Of String)(Directory.EnumerateFiles(SharedGlobals.ReportSampleLoc).Select(Function(f) Path.GetFileName(f)), StringComparer.OrdinalIgnoreCase)
            'Fetch the row using Id
            Dim row = Rp_sql.FetchById(SelectedId)
            'Pass to sending function
            Dim ee As New EE_Control
            Return ee.ExcelEmail(row, fileNames)
        Catch ex As Exception
            ' Any exception, such as a missing sample folder, becomes False and shows the red
            ' failure text.
            Return False
        End Try
    End Function
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub
    Private Async Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        ' Hiding both buttons stops a second send, or closing the dialog, while the email is in
        ' progress.
        btnSend.Visible = False
        btnCancel.Visible = False
        lblStatus.Text = "Sending Test email..." + vbCrLf + "Please Wait.."
        lblStatus.ForeColor = Color.Blue
        picWait.Visible = True
        Try
            ' Await resumes on the UI thread, so the label and picture updates after it touch the
            ' controls safely.
            Dim isSent As Boolean = Await Task.Run(Function() SendEmailWork())
            picWait.Visible = False
            If isSent Then
                lblStatus.Text = "Email sent successfully"
                lblStatus.ForeColor = Color.Green
            Else
                lblStatus.Text = "Failed to send email. Check sample file, email and report configuration."
                lblStatus.ForeColor = Color.Red

            End If
        Catch ex As Exception
            picWait.Visible = False
            lblStatus.Text = "Error occurred while sending email"
            lblStatus.ForeColor = Color.Red
        Finally
            btnSend.Visible = True
            btnCancel.Visible = True
        End Try
    End Sub
End Class
