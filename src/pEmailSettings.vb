' Loads the SMTP settings from AppSettingsManager into the form when it opens, using built-in
' defaults for any missing key, and saves them back when the save button's checks pass. Saving
' needs every field's data_ok flag first. It then checks the address, server, password and port in
' that order, stopping at the first failure and focusing that field. SSL is stored as the
' lowercase text "true" or "false".
Imports System.Net.Mail
Public Class pEmailSettings
    Private Sub PEmailSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            txtEmailID.Text = AppSettingsManager.GetValue("SMTP_email", "test@gmail.com")
            txtEmailPassword.Text = AppSettingsManager.GetValue("SMTP_psw", "password")
            txtSmtpServer.Text = AppSettingsManager.GetValue("SMTP_server", "smtp.gmail.com")
            txtSmtpPort.Text = AppSettingsManager.GetValue("SMTP_port", "587")

            Dim enableSsl As String = AppSettingsManager.GetValue("SMTP_enb_ssl", "true")
            ' Only the exact lowercase "true" checks the box, so stored text such as "True" leaves
            ' it unchecked.
            If enableSsl = "true" Then
                cbEmailSmtpSSL.Checked = True
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Try
            ' And, not AndAlso, so every data_ok flag is read; if any is False, nothing is saved
            ' and no message appears.
            If txtSmtpPort.data_ok = True And
            txtSmtpServer.data_ok = True And
            txtEmailPassword.data_ok = True And
            txtEmailID.data_ok = True Then

                If AreEmailsValid(txtEmailID.Text.Trim) = False Then
                    txtEmailID.Focus()
                    MsgBox("Please Verify SMTP Email ID")
                    Exit Sub
                End If

                ' A trimmed server name shorter than six characters is rejected.
                If txtSmtpServer.Text.Trim.Length < 6 Then
                    txtSmtpServer.Focus()
                    MsgBox("Please Verify SMTP Server ")
                    Exit Sub
                End If

                If txtEmailPassword.Text.Trim.Length < 1 Then
                    txtEmailPassword.Focus()
                    MsgBox("Please Verify SMTP Password ")
                    Exit Sub
                End If

                ' An empty or non-numeric port throws here, and the outer Catch shows the error
                ' with nothing saved.
                Dim port As Integer = Integer.Parse(txtSmtpPort.Text.Trim)
                ' Only the lower bound is checked: "0" or "-5" is rejected here, while any
                ' positive Integer passes.
                If port < 1 Then
                    txtSmtpPort.Focus()
                    MsgBox("Please Verify SMTP Port Number ")
                    Exit Sub
                End If

                ' Lowercase so the exact "true" comparison in the load handler matches it.
                Dim enableSsl As String = "false"
                If cbEmailSmtpSSL.Checked Then enableSsl = "true"


                AppSettingsManager.SetValue("SMTP_email", txtEmailID.Text.Trim)
                AppSettingsManager.SetValue("SMTP_psw", txtEmailPassword.Text.Trim)
                AppSettingsManager.SetValue("SMTP_server", txtSmtpServer.Text.Trim)
                AppSettingsManager.SetValue("SMTP_port", txtSmtpPort.Text.Trim)
                AppSettingsManager.SetValue("SMTP_enb_ssl", enableSsl)

                MessageBox.Show("SMTP Email Update successful.", "Success", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Function AreEmailsValid(ByVal smtpEmail As String) As Boolean
        ' Check if the email is null or empty
        If String.IsNullOrEmpty(smtpEmail) Then
            Return False
        End If

        ' Check if the email is valid
        Try
            Dim address As New MailAddress(smtpEmail)

            If address.Address <> smtpEmail Then
                Return False
            End If

        Catch
            ' Any exception from the constructor counts as an invalid address.
            Return False
        End Try

        Return True
    End Function

End Class
