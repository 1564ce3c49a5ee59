''' <summary>
''' Starts the editor's MainWindow; the first command-line argument is a sheet file (.ezt) it opens.
''' </summary>
Class Application

    Private Sub Application_Startup(sender As Object, e As System.Windows.StartupEventArgs) Handles Me.Startup
        If e.Args.Length > 0 Then Com.StarPath = e.Args(0)
    End Sub
End Class
