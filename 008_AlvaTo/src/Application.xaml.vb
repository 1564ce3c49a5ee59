''' <summary>
''' Starts 易字帖: the terms window unless setting.ini says not to show it, then the main window.
''' The first command-line argument is a template file to open (Para.StarPath).
''' </summary>
Class Application

    Private Sub Application_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
        If e.Args.Length > 0 Then Para.StarPath = e.Args(0)
        ' The main window is made first, so it (not the terms window) is the one whose close ends
        ' the program.
        Dim W As New MainWindow
        MainWindow = W
        If CyvoTo.Setting.Read("Base", "ShowMSG", "True") <> "False" Then
            Dim 声明 As New CopyRight
            Dim 退出 As Boolean = False
            AddHandler 声明.ReAction, Sub(a) If a = "END" Then 退出 = True : 声明.Close()
            声明.ShowDialog()
            If 退出 Then Shutdown() : Return
        End If
        W.Show()
    End Sub
End Class
