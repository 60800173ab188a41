Imports System.IO
Imports System.Threading

''' <summary>
''' Once a minute, mails every report whose rp_runtime has come; EE_Control.ExcelEmail then moves
''' rp_runtime on to the report's next slot.
''' </summary>
Public Module EmailTask
    Private mailTimer As Timer

    Public Sub Start()
        If mailTimer IsNot Nothing Then Return
        mailTimer = New Timer(Sub() SendDueReports(), Nothing, TimeSpan.FromMinutes(1), TimeSpan.FromMinutes(1))
    End Sub

    ''' <summary>
    ''' Returns how many due reports were handed to EE_Control.
    ''' </summary>
    Public Function SendDueReports() As Integer
        Dim sent = 0
        Try
            Dim templates = New HashSet(Of String)(Directory.EnumerateFiles(ReportSampleLoc, "*.xlsx").Select(Function(f) Path.GetFileName(f)), StringComparer.OrdinalIgnoreCase)
            Dim ee As New EE_Control()
            For Each row As DataRow In New Rpsql().FetchAll().Rows
                If CDate(row("rp_runtime")) > DateTime.Now Then Continue For
                ee.ExcelEmail(row, templates)
                sent += 1
            Next
        Catch ex As Exception
            Console.WriteLine("Error sending reports: " & ex.Message)
        End Try
        Return sent
    End Function
End Module
