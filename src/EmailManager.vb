Imports System.Net
Imports System.Net.Mail

Public Class EmailManager

    Public Function SendEmail(toAddresses As String(), ccAddresses As String(), bccAddresses As String(), subject As String, body As String, attachmentPaths As String(), Optional isBodyHtml As Boolean = False) As Boolean

        Try
            Dim SMTP_server As String = AppSettingsManager.GetValue("SMTP_server", "smtp.gmail.com")
            ' A non-numeric port throws here and ends in the general handler, returning False.
            Dim SMTP_port As Integer = Integer.Parse(AppSettingsManager.GetValue("SMTP_port", "587"))
            Dim SMTP_email As String = AppSettingsManager.GetValue("SMTP_email", "test@gmail.com")
            Dim SMTP_psw As String = AppSettingsManager.GetValue("SMTP_psw", "password")
            Dim SMTP_enb_ssl As String = AppSettingsManager.GetValue("SMTP_enb_ssl", "true")
            Dim SMTP_enableSsl As Boolean = False

            ' Only the exact lowercase "true" enables SSL. "True" or "1" leaves it off.
            If (SMTP_enb_ssl = "true") Then
                SMTP_enableSsl = True
            End If

            ' Create a MailMessage object
            Dim mail As New MailMessage()
            mail.From = New MailAddress(SMTP_email, "Northwind Monitoring System") ' Set the sender email and name

            ' Add recipients
            If toAddresses IsNot Nothing Then
                For Each toAddress As String In toAddresses
                    If Not String.IsNullOrWhiteSpace(toAddress) Then
                        ' An invalid address throws here, so one bad entry stops the whole message
                        ' from being sent.
                        mail.To.Add(toAddress.Trim()) ' Trim spaces and add the email
                    End If
                Next
            End If

            ' Add CC recipients
            If ccAddresses IsNot Nothing Then
                For Each ccAddress As String In ccAddresses
                    If Not String.IsNullOrWhiteSpace(ccAddress) Then
                        mail.CC.Add(ccAddress.Trim()) ' Trim spaces and add the email
                    End If
                Next
            End If

            ' Add BCC recipients
            If bccAddresses IsNot Nothing Then
                For Each bccAddress As String In bccAddresses
                    If Not String.IsNullOrWhiteSpace(bccAddress) Then
                        mail.Bcc.Add(bccAddress.Trim()) ' Trim spaces and add the email
                    End If
                Next
            End If

            mail.Subject = subject
            mail.Body = body
            mail.IsBodyHtml = isBodyHtml ' Set the mail body as HTML

            ' Add attachments
            If attachmentPaths IsNot Nothing Then
                For Each path As String In attachmentPaths
                    ' Paths that are blank or point to no existing file are skipped, and the mail
                    ' is still sent without them.
                    If Not String.IsNullOrWhiteSpace(path) AndAlso System.IO.File.Exists(path) Then
                        mail.Attachments.Add(New Attachment(path))
                    End If
                Next
            End If

            ' Configure the SMTP client
            Dim smtp As New SmtpClient(SMTP_server, SMTP_port)
            smtp.EnableSsl = SMTP_enableSsl
            smtp.Credentials = New NetworkCredential(SMTP_email, SMTP_psw)
            smtp.DeliveryMethod = SmtpDeliveryMethod.Network
            ' Timeout is in milliseconds.
            smtp.Timeout = 30000 ' 30 seconds timeout

            smtp.Send(mail) ' Send the email
            mail.Dispose() ' Dispose the MailMessage to release resources

            ' True means the server accepted the message, not that it was delivered.
            Return True ' If email sent successfully

        Catch smtpEx As SmtpException
            ' Log SMTP errors specifically
            Console.WriteLine("SMTP Error: " & smtpEx.Message)
            Return False
        Catch ex As Exception
            ' Log other exceptions
            Console.WriteLine("Error sending email: " & ex.Message)
            Return False
        End Try

    End Function

End Class
