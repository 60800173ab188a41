Imports System.IO
Imports ClosedXML.Excel

Public Class ExcelReport
    Private Const FILE_EXTENSION As String = ".xlsx"
    Private Const ERROR_VALUE As String = "N/A"
    Private Const NUMBER_FORMAT As String = "0.00"
    Private Const DATETIME_FORMAT As String = "yyyy-MM-dd HH:mm:ss"


    Private v_sql As New Vsql
    Private ReadOnly MONTHS() As String = {"JAN", "FEB", "MAR", "APR", "MAY", "JUN", "JUL", "AUG", "SEP", "OCT", "NOV", "DEC"}


    Public Sub New()

    End Sub

    ''' <summary>
    ''' Main function to generate reports based on report name and type
    ''' </summary>
    ''' <param name="ReportName">Name of the report (e.g., "Report1")</param>
    ''' <param name="ReportType">Type of report (e.g., "DE", "DHE", "ME", etc.)</param>
    ''' <returns>File path of the report, or an empty string if it could not be determined</returns>
    Public Function GenerateReport(ReportName As String, ReportType As String) As String
        Dim destinationPath As String = ""
        Try
            ' Get current date/time
            Dim now As DateTime = DateTime.Now
            ' Captured before the period shift below, so cell filters compare against the present
            ' hour, day, month and year, while only the file name uses the shifted date.
            Dim pHour As Integer = now.Hour
            Dim pDay As Integer = now.Day
            Dim pMonth As Integer = now.Month
            Dim pYear As Integer = now.Year

            ' A type containing "E" points at the period that has just ended. For example, "DE"
            ' run on the 1st of March moves back to the last day of February.
            If ReportType.Contains("E") Then
                ' The order D, H, M, Y decides which letter wins when a type contains more than
                ' one of them. The same order is repeated in the file name choice below.
                If ReportType.Contains("D") Then
                    now = now.AddDays(-1)
                ElseIf ReportType.Contains("H") Then
                    now = now.AddHours(-1)
                ElseIf ReportType.Contains("M") Then
                    now = now.AddMonths(-1)
                ElseIf ReportType.Contains("Y") Then
                    now = now.AddYears(-1)
                End If
            End If

            ' Check for existing report or create from template
            Dim fpHour As Integer = now.Hour
            Dim fpDay As Integer = now.Day
            Dim fpMonth As Integer = now.Month
            Dim fpYear As Integer = now.Year
            ' Month is 1 to 12, so the index is 0 to 11. The MONTHS array must stay in calendar
            ' order.
            Dim fpMonthStr As String = MONTHS(fpMonth - 1)

            Dim fileName = ReportName & FILE_EXTENSION

            ' D keeps one file per month, H one per day, M one per year, and Y a single file. For
            ' example, "DE" shifted into February gives Report1_FEB_<year>.xlsx.
            If ReportType.Contains("D") Then
                fileName = ReportName & "_" & fpMonthStr & "_" & fpYear.ToString & FILE_EXTENSION
            ElseIf ReportType.Contains("H") Then

                fileName = ReportName & "_" & fpDay.ToString & "_" & fpMonthStr & "_" & fpYear.ToString & FILE_EXTENSION
            ElseIf ReportType.Contains("M") Then
                fileName = ReportName & "_" & fpYear.ToString & FILE_EXTENSION
            ElseIf ReportType.Contains("Y") Then
                fileName = ReportName & FILE_EXTENSION
            End If

            destinationPath = Path.Combine(ReportLoc, fileName)
            ' An existing file is reopened rather than replaced, so values from earlier runs in
            ' the same period stay in it.
            If Not File.Exists(destinationPath) Then
                ' If no template exists, this throws, and so does the workbook's open or save
                ' below, so no path is returned for a report that was not made.
                CreateReportFromTemplate(ReportName, destinationPath)
            End If

            ' Open the workbook and process named ranges
            Using wb As New XLWorkbook(destinationPath)
                ' Look for named ranges that contain "."
                For Each namedRange In wb.DefinedNames
                    Dim name As String = namedRange.Name
                    ' Only names containing "." are processed. Other defined names in the template
                    ' are left untouched.
                    If name.Contains(".") Then
                        ProcessNamedRange(namedRange, pHour, pDay, pMonth, pYear)
                    End If
                Next

                ' Saved once after all cells are written.
                wb.Save()
            End Using

        Catch ex As Exception
            Console.WriteLine("Report " & ReportName & " failed: " & ex.Message)
            Throw
        End Try

        Return destinationPath
    End Function

    ''' <summary>
    ''' Create a new report from template using current date
    ''' </summary>
    ''' <param name="ReportName">Name of the report</param>
    ''' <param name="destinationPath">Path where report should be saved</param>
    Private Sub CreateReportFromTemplate(ReportName As String, destinationPath As String)
        Try
            ' Ensure reports directory exists
            If Not Directory.Exists(ReportLoc) Then
                Directory.CreateDirectory(ReportLoc)
            End If

            ' Look for template file
            Dim templateFile = Path.Combine(ReportSampleLoc, ReportName & FILE_EXTENSION)

            If File.Exists(templateFile) Then
                ' Copy template to destination
                File.Copy(templateFile, destinationPath, False)
            Else
                Throw New FileNotFoundException("Template file not found: " & templateFile)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Process individual named range in the report
    ''' </summary>
    ''' <param name="namedRange">The named range object from ClosedXML</param>
    ''' <param name="currentHour">Current hour for H filtering</param>
    ''' <param name="currentDay">Current day for D filtering</param>
    ''' <param name="currentMonth">Current month for M filtering</param>
    ''' <param name="currentYear">Current year for Y filtering</param>
    Private Sub ProcessNamedRange(namedRange As Object, currentHour As Integer, currentDay As Integer, currentMonth As Integer, currentYear As Integer)
        ' Failures are contained per cell, so one bad name does not stop the others.
        Try
            Dim rangeName As String = Convert.ToString(namedRange.Name)
            ' Name format is the tag followed by "\"-separated filters, each a letter and an
            ' integer.
            Dim namelist As String() = rangeName.Split("\"c)
            Dim tagName As String = namelist(0).Trim

            If tagName.Length = 0 Then Return ' Skip empty tag names

            ' Parse filtering conditions (D3, H2, M1, etc.)
            Dim filterDayValue As Integer = -1
            Dim filterMonthValue As Integer = -1
            Dim filterYearValue As Integer = -1
            Dim filterHourValue As Integer = -1

            Dim historyHourFilter As Integer = 0
            Dim historyDayFilter As Integer = 0
            Dim historyMonthFilter As Integer = 0
            Dim historyYearFilter As Integer = 0

            ' Check if we have filter conditions (more than just tag name)
            If namelist.Length > 1 Then
                For i As Integer = 1 To namelist.Length - 1
                    Dim filterPart As String = namelist(i).Trim()
                    ' Any malformed, unparsable or unknown filter part skips the whole cell
                    ' instead of ignoring that part.
                    If filterPart.Length < 2 Then Return ' Invalid filter format

                    ' Filter letters are case-insensitive.
                    Dim filterType As Char = Char.ToUpperInvariant(filterPart(0))
                    Dim filterValueStr As String = filterPart.Substring(1)
                    Dim filterValue As Integer

                    Select Case filterType
                        Case "D"c
                            If Not Integer.TryParse(filterValueStr, filterValue) Then Return
                            filterDayValue = filterValue
                        Case "H"c
                            If Not Integer.TryParse(filterValueStr, filterValue) Then Return
                            filterHourValue = filterValue
                        Case "M"c
                            If Not Integer.TryParse(filterValueStr, filterValue) Then Return
                            filterMonthValue = filterValue
                        Case "Y"c
                            If Not Integer.TryParse(filterValueStr, filterValue) Then Return
                            filterYearValue = filterValue
                        Case "E"c
                            If Not Integer.TryParse(filterValueStr, filterValue) Then Return
                            historyDayFilter = filterValue
                        Case "I"c
                            If Not Integer.TryParse(filterValueStr, filterValue) Then Return
                            historyHourFilter = filterValue
                        Case "N"c
                            If Not Integer.TryParse(filterValueStr, filterValue) Then Return
                            historyMonthFilter = filterValue
                        Case "Z"c
                            If Not Integer.TryParse(filterValueStr, filterValue) Then Return
                            historyYearFilter = filterValue
                        Case Else
                            Return
                    End Select
                Next
            End If

            ' Apply filters
            If filterHourValue >= 0 Then
                If Not filterHourValue = currentHour Then Return
            End If
            If filterDayValue > 0 Then
                If Not filterDayValue = currentDay Then Return
            End If
            If filterMonthValue > 0 Then
                If Not filterMonthValue = currentMonth Then Return
            End If
            If filterYearValue > 0 Then
                If Not filterYearValue = currentYear Then Return
            End If

            Dim historyFilters() As String = {"\I", "\E", "\N", "\Z"}
            ' Decided from the raw name text, not from the parsed values, so "\I0" still counts as
            ' a history request.
            Dim needHistoryData As Boolean = historyFilters.Any(Function(x) rangeName.IndexOf(x, StringComparison.OrdinalIgnoreCase) >= 0)

            If needHistoryData Then
                ' History requested with no positive offset writes nothing, and the cell keeps its
                ' previous content.
                If historyHourFilter < 1 And historyDayFilter < 1 And historyMonthFilter < 1 And historyYearFilter < 1 Then
                    Return
                End If
            End If

            ' Get tag value
            Dim tagValue As Object = Nothing
            If needHistoryData Then
                tagValue = v_sql.GetValueHistory(tagName, historyHourFilter, historyDayFilter,
                                           historyMonthFilter, historyYearFilter)
            Else
                ' Get current tag value
                Dim tag = Scada.GlobalTags.TagDB.GetTag(tagName)
                ' A tag that is not found is written as "N/F".
                Dim tagQuality As String = "N/F"
                If tag IsNot Nothing Then
                    tagValue = tag.Value
                    tagQuality = CStr(tag.Quality)
                End If
                ' Write the quality instead of the value when it is not good
                If tagQuality <> "GOOD" Then tagValue = tagQuality
            End If

            ' Write value to named range
            WriteValueToNamedRange(namedRange, tagValue)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Write tag value to named range cell
    ''' </summary>
    ''' <param name="namedRange">Named range object</param>
    ''' <param name="tagValue">Value to write</param>
    Private Sub WriteValueToNamedRange(namedRange As Object, tagValue As Object)
        Try
            ' Get the first cell of the named range
            Dim cell = Nothing
            ' Only the top-left cell of the first range receives the value.
            For Each rangeItem In namedRange.Ranges
                cell = rangeItem.Cell(1, 1)
                Exit For
            Next

            If cell Is Nothing Then Return

            If tagValue Is Nothing Then
                ' No value available - write N/A
                cell.Value = ERROR_VALUE
                Return
            End If

            ' Write value
            If IsNumeric(tagValue) AndAlso Not TypeOf tagValue Is Boolean Then
                ' IsNumeric also accepts numeric strings, so those are stored as numbers.
                Dim nullableNumber As Double? = Convert.ToDouble(tagValue)
                cell.Value = nullableNumber
            ElseIf TypeOf tagValue Is Boolean Then
                cell.Value = tagValue
            ElseIf TypeOf tagValue Is DateTime Then
                cell.Value = CDate(tagValue)
            ElseIf TypeOf tagValue Is String Then
                cell.Value = tagValue.ToString()
            Else
                cell.Value = tagValue.ToString()
            End If

        Catch ex As Exception
            ' On error, try to write N/A to the cell
            Try
                Dim cell = Nothing
                For Each rangeItem In namedRange.Ranges
                    cell = rangeItem.Cell(1, 1)
                    Exit For
                Next
                If cell IsNot Nothing Then
                    cell.Value = ERROR_VALUE
                End If
            Catch

            End Try
        End Try
    End Sub

End Class
