' Builds a banner header: on load it fills two heading labels from app settings, falling back to
' built-in defaults, and loads left and right logo images from a shared folder. A timer then
' refreshes the time, date and weekday labels and writes the current clock parts into a global tag
' database, each marked "GOOD". Clicking the right logo opens a web page through the shell. Each
' handler catches its own exceptions, so a failure leaves the banner showing whatever it already
' had.
Imports System.Drawing.Drawing2D
Imports System.IO

Public Class topBanner

    Private Sub TopBanner_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Set the heading text
            Dim mainHeading As String = AppSettingsManager.GetValue(Of String)("MainHeading", "MONITORING SYSTEM")
            Dim subHeading As String = AppSettingsManager.GetValue(Of String)("SubHeading", "Plant Name - Location")

            ' If the shared logo folder is Nothing, Path.Combine throws here, before the labels
            ' are set, so the headings keep their designer text.
            Dim leftLogoPath As String = Path.Combine(SharedGlobals.HeaderLogo, "LeftLogo.png")
            Dim rightLogoPath As String = Path.Combine(SharedGlobals.HeaderLogo, "RightLogo.png")

            MainHeadingLabel.Text = mainHeading
            SubHeadingLabel.Text = subHeading

            LoadLogoFromFile(leftLogoPath, True)
            LoadLogoFromFile(rightLogoPath, False)

        Catch ex As Exception
            ' Error loading logos, keep defaults
        End Try
    End Sub

    Private Sub RefreshTimer_Tick(sender As Object, e As EventArgs) Handles RefreshTimer.Tick
        Try
            ' Update date and time
            Dim currentTime As DateTime = DateTime.Now
            ' "HH" is the 24-hour clock, so a quarter past two in the afternoon shows as 14:15:00.
            Dim timeString As String = currentTime.ToString("HH:mm:ss")
            TimeLabel.Text = timeString

            ' "MMM" gives the month abbreviation of the current culture.
            Dim dateString As String = currentTime.ToString("dd-MMM-yyyy")
            DateLabel.Text = dateString

            DayLabel.Text = currentTime.ToString("dddd")

            ' Update date/time tags
            Dim currentDateTime As DateTime = DateTime.Now
            GlobalTags.TagDB.SetTag("TODAY.SEC", currentDateTime.Second, "GOOD")
            GlobalTags.TagDB.SetTag("TODAY.MIN", currentDateTime.Minute, "GOOD")
            GlobalTags.TagDB.SetTag("TODAY.HOUR", currentDateTime.Hour, "GOOD")
            GlobalTags.TagDB.SetTag("TODAY.DAY", currentDateTime.Day, "GOOD")
            GlobalTags.TagDB.SetTag("TODAY.MONTH", currentDateTime.Month, "GOOD")
            GlobalTags.TagDB.SetTag("TODAY.YEAR", currentDateTime.Year, "GOOD")
            ' Date is today at midnight, while TIME and DATETIME both get the full timestamp.
            GlobalTags.TagDB.SetTag("TODAY.DATE", currentDateTime.Date, "GOOD")
            GlobalTags.TagDB.SetTag("TODAY.TIME", currentDateTime, "GOOD")
            GlobalTags.TagDB.SetTag("TODAY.DATETIME", currentDateTime, "GOOD")
        Catch ex As Exception
            Debug.WriteLine($"Error updating date/time: {ex.Message}")
        End Try
    End Sub

    Public Sub LoadLogoFromFile(logoPath As String, isLeftLogo As Boolean)
        Try
            ' A missing file is skipped quietly, so that picture box keeps its current image.
            If File.Exists(logoPath) Then
                ' Image.FromFile keeps the file locked while the image is alive.
                Dim logo As Image = Image.FromFile(logoPath)
                If isLeftLogo Then
                    LeftLogoPictureBox.Image = logo
                Else
                    RightLogoPictureBox.Image = logo
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine($"Error loading logo: {ex.Message}")
        End Try
    End Sub

    ' Click event to open the vendor website
    Private Sub RightLogoPictureBox_Click(sender As Object, e As EventArgs) Handles RightLogoPictureBox.Click
        Try
            ' UseShellExecute is what lets a URL open in the default browser, and any failure here
            ' is swallowed.
            System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo() With {
                .FileName = "https://vendor.example",
                .UseShellExecute = True
            })
        Catch ex As Exception
        End Try
    End Sub

End Class
