Imports ClosedXML.Excel

''' <summary>
''' Excel reports by email (R11, R12): templates filled from the tags, mailed through SMTP, the
''' report list and its dialogs, and the schedule.
''' </summary>
<Collection("StandIns")>
Public Class ReportMailTests
    Private ReadOnly env As StandIns

    Public Sub New(env As StandIns)
        Me.env = env
        env.ClearTables()
    End Sub

    ''' <summary>
    ''' A template whose defined names name tags: the current value, the value one hour ago, and
    ''' a tag that does not exist.
    ''' </summary>
    Private Shared Sub SaveTemplate(reportName As String)
        ' The four defined names cover each case the test expects the report to handle: a tag's
        ' current value (B1), the same tag with the "\I1" suffix read from history (B2), a tag
        ' that is not in the live store (B3, expected "N/F"), and a name with no tag form whose
        ' cell must keep its text (B4, "kept").
        Using wb As New XLWorkbook()
            Dim ws = wb.Worksheets.Add("Report")
            ws.Cell("A1").Value = "Flow"
            wb.DefinedNames.Add("RPT1.FLOW", ws.Range("B1"))
            wb.DefinedNames.Add("RPT1.FLOW\I1", ws.Range("B2"))
            wb.DefinedNames.Add("NOPE.FLOW", ws.Range("B3"))
            wb.DefinedNames.Add("Plain", ws.Range("B4"))
            ws.Cell("B4").Value = "kept"
            ' The template lands in ReportSampleLoc as the report name plus ".xlsx";
            ' GenerateReport("Filled", ...) and the template sets in the mail tests find it under
            ' that file name.
            wb.SaveAs(Path.Combine(ReportSampleLoc, reportName & ".xlsx"))
        End Using
    End Sub

    Private Shared Sub SetUpTags()
        ' Each Add returns an id that the next call takes, building the chain from gateway to
        ' stored value for the station "RPT1" and its FLOW parameter.
        Dim g = New Gsql().Add("GW-RPT", "10.0.0.1", 502, 5)
        Dim dt = New Dtsql().Add("RPTTYPE")
        Dim s = New Ssql().Add(g, dt, "RPT1", "Reported", 1, 0)
        Dim pt = New Ptsql().Add("Flow", "FLOW")
        Dim p = New Psql().Add(dt, 4, pt, "Flow", "FLOW", "INT16", 0, 1, 0)
        ' The stored value 7.5 is stamped 70 minutes back, which is earlier than one hour ago; the
        ' test expects this value in the "\I1" cell.
        Call New Vsql().Add(s, p, pt, "RPT1.FLOW", 7.5, "GOOD", DateTime.Now.AddMinutes(-70))
        ' The tag is created in the live store first, and SetTag then gives it the 12.25 that B1
        ' must show.
        TagDB.CreateTag("RPT1.FLOW", 0)
        TagDB.SetTag("RPT1.FLOW", 12.25)
    End Sub

    <Fact>
    Public Sub Report_fills_the_defined_names_from_the_tags_and_history()
        SetUpTags()
        SaveTemplate("Filled")
        ' The expected path is ReportLoc plus "Filled_", the current month's three-letter name in
        ' upper case, "_", and the four-digit year.
        Dim file = New ExcelReport().GenerateReport("Filled", "DR")
        Assert.Equal(Path.Combine(ReportLoc, $"Filled_{DateTime.Now.ToString("MMM").ToUpperInvariant()}_{DateTime.Now.Year}.xlsx"), file)
        Using wb As New XLWorkbook(file)
            Dim ws = wb.Worksheet("Report")
            Assert.Equal(12.25, ws.Cell("B1").GetDouble())
            Assert.Equal(7.5, ws.Cell("B2").GetDouble())
            Assert.Equal("N/F", ws.Cell("B3").GetString())
            Assert.Equal("kept", ws.Cell("B4").GetString())
        End Using
        ' Deleting the generated workbook keeps later runs from finding a stale report in
        ' ReportLoc.
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub Excel_email_sends_the_filled_workbook_and_moves_the_run_time_on()
        SetUpTags()
        SaveTemplate("Mailed")
        Using smtp As New SmtpListener()
            smtp.UseForMail()
            Dim rp As New Rpsql()
            ' Putting the run time five minutes in the past makes the report due.
            Dim id = rp.Add("Mailed", "Line one", "ops@example.com, boss@example.com", "cc@example.com", "", "HE", 1, 1, 0)
            rp.UpdateRuntimeById(id, DateTime.Now.AddMinutes(-5))
            ' The set compares names ignoring case, so "mailed.xlsx" matches the template saved as
            ' "Mailed.xlsx".
            Dim templates = New HashSet(Of String)({"mailed.xlsx"}, StringComparer.OrdinalIgnoreCase)

            ' ExcelEmail returns True once the mail is sent. The listener's raw text is then
            ' checked for the To and Cc addresses, the "Hourly" subject given by type "HE", and an
            ' attachment name that carries the day of the hour before now.
            Assert.True(New EE_Control().ExcelEmail(rp.FetchById(id), templates))
            Dim message = smtp.Messages.Single()
            Assert.Contains("ops@example.com", message)
            Assert.Contains("cc@example.com", message)
            Assert.Contains("Hourly Mailed Report", message)
            Assert.Contains("Mailed_" & DateTime.Now.AddHours(-1).Day, message)
            ' After sending, the run time becomes what CalculateRuntime gives for the same type
            ' and schedule values.
            Assert.Equal(rp.CalculateRuntime("HE", 1, 1, 0), CDate(rp.FetchById(id)("rp_runtime")))

            ' Without its template the report is not mailed, but still moves on.
            rp.UpdateRuntimeById(id, DateTime.Now.AddMinutes(-5))
            ' An empty template set means no workbook and no mail, so there is still only one
            ' message. The run time is still moved past now.
            Assert.False(New EE_Control().ExcelEmail(rp.FetchById(id), New HashSet(Of String)))
            Assert.Single(smtp.Messages)
            Assert.True(CDate(rp.FetchById(id)("rp_runtime")) > DateTime.Now)

            ' A template that is not a workbook makes no report, and no mail goes out.
            IO.File.WriteAllText(Path.Combine(ReportSampleLoc, "Broken.xlsx"), "not a workbook")
            ' "Broken.xlsx" is in the template set, but it holds plain text, so loading it fails;
            ' ExcelEmail returns False and sends nothing.
            Dim broken = rp.Add("Broken", "", "ops@example.com", "", "", "HE", 1, 1, 0)
            Assert.False(New EE_Control().ExcelEmail(rp.FetchById(broken), New HashSet(Of String)({"Broken.xlsx"})))
            Assert.Single(smtp.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Schedule_mails_only_the_reports_that_are_due()
        SetUpTags()
        SaveTemplate("DueReport")
        SaveTemplate("LaterReport")
        Using smtp As New SmtpListener()
            smtp.UseForMail()
            Dim rp As New Rpsql()
            ' Both reports use type "DR". Only the first has its run time set a minute back. The
            ' second keeps the run time that Add computed, which is not yet due, so it is skipped.
            Dim due = rp.Add("DueReport", "", "ops@example.com", "", "", "DR", 1, 1, 6)
            rp.UpdateRuntimeById(due, DateTime.Now.AddMinutes(-1))
            Dim later = rp.Add("LaterReport", "", "ops@example.com", "", "", "DR", 1, 1, 6)

            ' SendDueReports returns the number of reports it mailed: 1 here, and 0 on the second
            ' call because the due report's run time has moved past now.
            Assert.Equal(1, EmailTask.SendDueReports())
            Assert.Contains("Daily DueReport Report", smtp.Messages.Single())
            Assert.True(CDate(rp.FetchById(due)("rp_runtime")) > DateTime.Now)
            Assert.Equal(0, EmailTask.SendDueReports())
        End Using
    End Sub

    <Fact>
    Public Sub Report_list_adds_edits_deletes_and_opens_settings_and_test_mail()
        SetUpTags()
        SaveTemplate("Listed")
        ' The control is placed on a shown Form so that its handles exist and PerformClick on its
        ' buttons runs their handlers.
        Dim list As New ucExcelReport()
        Dim host As New Form()
        host.Controls.Add(list)
        host.Show()
        list.txtName.Text = "Listed"
        list.cbType.SetReportTypeCode("DE")
        list.numHour.Value = 7
        list.txtTo.Text = "ops@example.com"
        ' AddReport reads the name, type code, hour and To address from the fields; the row's run
        ' time must match CalculateRuntime("DE", 1, 1, 7), with the hour 7 taken from numHour.
        list.AddReport()
        Dim row = New Rpsql().FetchAll().Rows(0)
        Assert.Equal({"Listed", "DE", "7"}, {row("rp_name"), row("rp_type"), row("rp_hour_no").ToString()})
        Assert.Equal(New Rpsql().CalculateRuntime("DE", 1, 1, 7), CDate(row("rp_runtime")))

        list.txtDis.Text = "Daily flows"
        ' UpdateReport writes the new description back to the same row, found again by its rp_id.
        list.UpdateReport()
        Assert.Equal("Daily flows", New Rpsql().FetchById(CInt(row("rp_id")))("rp_dis"))

        ' Settings entered in the dialog are the ones the next mail uses; a bad address is refused.
        Using smtp As New SmtpListener()
            ' DialogDriver runs the lambda on the pEmailSettings dialog once it opens.
            ' DialogAnswerer answers the message box that the Add button raises, so the test does
            ' not block on it.
            Using driver As New DialogDriver(Of pEmailSettings)(Sub(d)
                                                                     d.txtEmailID.Text = "not an address"
                                                                     Using New DialogAnswerer(DialogResult.OK)
                                                                         CallPrivate(d.btnAdd, "OnClick", EventArgs.Empty)
                                                                     End Using
                                                                 End Sub)
                ' The buttons are not public; they are found by their text inside the private
                ' "ButtonBar" panel.
                CType(GetPrivate(list, "ButtonBar"), FlowLayoutPanel).Controls.OfType(Of Button)().Single(Function(b) b.Text = "Email Settings").PerformClick()
            End Using
            Assert.NotEqual("not an address", AppSettingsManager.GetValue("SMTP_email", ""))
            ' A port that is not a number is refused with a message.
            Dim portMessages As Integer
            Using New DialogDriver(Of pEmailSettings)(Sub(d)
                                                           d.txtEmailID.Text = "plant@example.com"
                                                           d.txtSmtpPort.Text = "-"
                                                           ' MessagesOnPress counts the message boxes that
                                                           ' pressing btnAdd shows; a port of "-" must raise at
                                                           ' least one.
                                                           portMessages = MessagesOnPress(d.btnAdd)
                                                       End Sub)
                CType(GetPrivate(list, "ButtonBar"), FlowLayoutPanel).Controls.OfType(Of Button)().Single(Function(b) b.Text = "Email Settings").PerformClick()
            End Using
            Assert.True(portMessages > 0)
            Using New DialogDriver(Of pEmailSettings)(Sub(d)
                                                           d.txtEmailID.Text = "plant@example.com"
                                                           d.txtSmtpServer.Text = "127.0.0.1"
                                                           d.txtSmtpPort.Text = smtp.Port.ToString()
                                                           d.cbEmailSmtpSSL.Checked = False
                                                           Using New DialogAnswerer(DialogResult.OK)
                                                               CallPrivate(d.btnAdd, "OnClick", EventArgs.Empty)
                                                           End Using
                                                           ' Setting DialogResult on a modal form closes it,
                                                           ' which lets PerformClick return.
                                                           d.DialogResult = DialogResult.OK
                                                       End Sub)
                CType(GetPrivate(list, "ButtonBar"), FlowLayoutPanel).Controls.OfType(Of Button)().Single(Function(b) b.Text = "Email Settings").PerformClick()
            End Using
            ' The port is only saved when the settings are accepted, so a matching value shows the
            ' dialog's values were stored for the next mail.
            Assert.Equal(smtp.Port.ToString(), AppSettingsManager.GetValue("SMTP_port", ""))

            Dim status As String = ""
            Using New DialogDriver(Of pTestEmail)(Sub(d)
                                                       Assert.Equal(CInt(row("rp_id")), d.SelectedId)
                                                       ' The send handler is invoked directly. The test
                                                       ' treats btnSend becoming visible again as the end
                                                       ' of the send before it reads lblStatus.
                                                       CallPrivate(d, "btnSend_Click", d, EventArgs.Empty)
                                                       PumpUntil(Function() d.btnSend.Visible)
                                                       status = d.lblStatus.Text
                                                       d.DialogResult = DialogResult.OK
                                                   End Sub)
                CType(GetPrivate(list, "ButtonBar"), FlowLayoutPanel).Controls.OfType(Of Button)().Single(Function(b) b.Text = "Test Email").PerformClick()
            End Using
            Assert.Equal("Email sent successfully", status)
            ' The From header carries the address typed into the settings dialog, so the dialog's
            ' values reached the mail code.
            Assert.Contains("From: ""Northwind Monitoring System"" <plant@example.com>", smtp.Messages.Single())
        End Using

        ' Delete asks for confirmation; answering Yes lets it remove the report row.
        Using New DialogAnswerer(DialogResult.Yes)
            CType(GetPrivate(list, "ButtonBar"), FlowLayoutPanel).Controls.OfType(Of Button)().Single(Function(b) b.Text = "Delete").PerformClick()
        End Using
        Assert.Equal(0, New Rpsql().FetchAll().Rows.Count)
        host.Close()
    End Sub
End Class
