Public NotInheritable Class WelcomeScreen

    ''' <summary>
    ''' The designer text is a pattern. For example, version 2.5 shows "Version 2.05".
    ''' </summary>
    Private Sub WelcomeScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Make label text consistent with assembly info
        Version.Text = System.String.Format(Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor)
        Copyright.Text = My.Application.Info.Copyright
    End Sub

End Class
