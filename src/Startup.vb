''' <summary>
''' Starts the Windows Forms app, running RunTime when an argument is /runtime in any letter case,
''' otherwise DesignerForm.
''' </summary>
Module Startup

    <STAThread>
    Public Sub Main()
        ' Skip(1) drops the executable path, and lowercasing lets "/RUNTIME" match below.
        Dim args As String() = Environment.GetCommandLineArgs().Skip(1).Select(Function(a) a.ToLower).ToArray

        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        If args.Contains("/runtime") Then
            Application.Run(New RunTime())
        Else
            Application.Run(New DesignerForm())
        End If

    End Sub
End Module
