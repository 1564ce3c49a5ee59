' Shows the update log in a window. The constructor hosts a WebBrowser through a WebBrowserOverlay
' and puts the version from Para.PubVer in the title. Each activation reloads the log page with
' script errors suppressed. The window stays topmost only while it is visible.
Imports MoluControls
Imports System.Windows.Controls

Public Class UpLog
    Inherits WindowBase


    Dim wbo As WebBrowserOverlay
    Dim wb As WebBrowser
    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        wbo = New WebBrowserOverlay(_webBrowserPlacementTarget)
        wb = wbo.WebBrowser
        Title = "升级日志  当前使用版本：" & Para.PubVer

    End Sub

    Private Sub UpLog_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        wb.SuppressScriptErrors(True)
        wb.Navigate(New Uri("http://api.copybook.example/embed/uplog.aspx"))
    End Sub

    Private Sub MeIsVisibleChanged(ByVal sender As System.Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Visibility = Windows.Visibility.Visible Then
            Topmost = True
        Else
            Topmost = False
        End If

    End Sub

End Class
