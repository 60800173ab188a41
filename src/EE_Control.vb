' Sends one scheduled report described by a database row and then reschedules it. ExcelEmail reads
' the row's fields, and only when a template named after the report is in the given file set does
' it build the workbook through ExcelReport. It then writes an HTML message and hands it, with the
' workbook attached, to EmailManager. Afterwards it computes the next run time and stores it
' through the Rpsql instance. Any exception returns False.
Imports ClosedXML.Excel

Public Class EE_Control
    ''' <summary>
    ''' This instance is shared by every call on the object and is used only after the send step, to
    ''' compute and save the next run.
    ''' </summary>
    Private rp_sql As New Rpsql()

    Public Function ExcelEmail(row As DataRow, filesInFolder As HashSet(Of String)) As Boolean
        Try

            Dim success As Boolean = False
            ' Integer.Parse throws on an empty or non-numeric value, so the Catch returns False
            ' and the row is not rescheduled.
            Dim rp_id As Integer = Integer.Parse(row("rp_id").ToString().Trim())
            Dim rp_name As String = (row("rp_name").ToString().Trim())
            Dim rp_file_name As String = rp_name & ".xlsx"
            ' The match is on the exact name plus ".xlsx", so a report named "Boiler" needs
            ' "Boiler.xlsx" in the set.
            Dim rp_sample_found As Boolean = filesInFolder.Contains(rp_file_name)
            Dim rp_type As String = (row("rp_type").ToString().Trim())

            Dim rp_hour_no As Integer = Integer.Parse(row("rp_hour_no").ToString().Trim())
            Dim rp_day_no As Integer = Integer.Parse(row("rp_day_no").ToString().Trim())
            Dim rp_month_no As Integer = Integer.Parse(row("rp_month_no").ToString().Trim())
            Dim rp_next As DateTime

            If rp_sample_found = True Then
                Dim rp_to As String() = If(
                          Not String.IsNullOrWhiteSpace((row("rp_to").ToString().Trim())),
                        (row("rp_to").ToString().Trim()).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim()).ToArray(),
                               Array.Empty(Of String))

                Dim rp_cc As String() = If(
                            Not String.IsNullOrWhiteSpace((row("rp_cc").ToString().Trim())),
                            (row("rp_cc").ToString().Trim()).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim()).ToArray(),
                             Array.Empty(Of String))

                Dim rp_bc As String() = If(
                            Not String.IsNullOrWhiteSpace((row("rp_bc").ToString().Trim())),
                            (row("rp_bc").ToString().Trim()).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim()).ToArray(),
                            Array.Empty(Of String))

                Dim rp_dis As String = (row("rp_dis").ToString().Trim())
                Dim MainHeading As String = AppSettingsManager.GetValue("MainHeading", "MONITORING SYSTEM")
                Dim SubHeading As String = AppSettingsManager.GetValue("SubHeading", "Plant Name - Location")
                Dim excelReport As New ExcelReport
                ' The returned path is the only attachment passed to SendEmail.
                Dim fullPath As String = excelReport.GenerateReport(rp_name, rp_type)
                Dim emailManager As New EmailManager()
                Dim filePaths As String() = {fullPath}

                ' Set the report time depending on the report type
                Dim reportTime As DateTime = DateTime.Now
                ' For types containing "E", the timestamp steps back one period so the title names
                ' the period just ended. For example, "ED" run on the 5th shows the 4th. D is
                ' tested before H, M and Y.
                If rp_type.Contains("E") Then
                    If rp_type.Contains("D") Then
                        reportTime = reportTime.AddDays(-1)
                    ElseIf rp_type.Contains("H") Then
                        reportTime = reportTime.AddHours(-1)
                    ElseIf rp_type.Contains("M") Then
                        reportTime = reportTime.AddMonths(-1)
                    ElseIf rp_type.Contains("Y") Then
                        reportTime = reportTime.AddYears(-1)
                    End If
                End If

                Dim reportText As String
                Dim reportTimeText As String

                ' The same D, H, M, Y precedence applies here. A type with none of these letters
                ' gets "Unknown" in the title but is still mailed.
                If rp_type.Contains("D") Then
                    reportText = "Daily"
                    reportTimeText = reportTime.ToString("dd-MM-yyyy")
                ElseIf rp_type.Contains("H") Then
                    reportText = "Hourly"
                    reportTimeText = reportTime.ToString("dd-MM-yyyy HH:mm")
                ElseIf rp_type.Contains("M") Then
                    reportText = "Monthly"
                    reportTimeText = reportTime.ToString("MMMM yyyy")
                ElseIf rp_type.Contains("Y") Then
                    reportText = "Yearly"
                    reportTimeText = reportTime.ToString("yyyy")
                Else
                    reportText = "Unknown"
                    reportTimeText = "Unknown"
                End If

                Dim reportTitle As String = $"{reportText} {rp_name} Report :  {reportTimeText}"


                Dim htmlBody = $"
                            <html>
                            <body>
                                <h2>{reportTitle}</h2>
                                <p>{rp_dis.Replace(Environment.NewLine, "<br>")}</p>
                                <p><strong>{MainHeading}</strong><br>{SubHeading}</p>
                            </body>
                            </html>"

                ' The final True marks the body as HTML, and SendEmail reports failure by
                ' returning False rather than throwing.
                success = emailManager.SendEmail(rp_to, rp_cc, rp_bc, reportTitle, htmlBody, filePaths, True)

                If success Then
                    Console.WriteLine($"{reportTitle} report sent successfully!")
                End If

            Else
                Console.WriteLine("Sample Template Not Found : " & rp_file_name)
                success = False
            End If

            ' This runs after both branches, so the next run is stored even when the template was
            ' missing or sending failed.
            rp_next = rp_sql.CalculateRuntime(rp_type, rp_month_no, rp_day_no, rp_hour_no)
            rp_sql.UpdateRuntimeById(rp_id, rp_next)

            Return success
        Catch ex As Exception
            ' The exception is discarded without output, and if it came before the runtime update,
            ' the schedule is left unchanged.
            Return False
        End Try
    End Function


End Class
