' Hosts a web page in a browser overlay placed over a XAML target, reloading it on every
' activation with ProxyId as the page's s parameter, or a fixed default when ProxyId is empty. The
' window stays topmost while visible, and a button hides it and reports a theme switch through
' 返回指令.
Imports System.Windows
Imports System.Windows.Controls
Imports RalnoLio
Public Class Made
    Inherits FenmetraControls.WindowBase
    Dim wbo As FenmetraControls.WebBrowserOverlay
    Dim wb As WebBrowser
    Public Event 返回指令(ByVal 指令 As 模板.单元事件, ByVal 编号 As 模板.事件内容)
    Public Property ProxyId As String = ""
    Public Sub New()
        MyBase.New
        Me.InitializeComponent()
        ' Must follow InitializeComponent, since the placement target is created from the XAML.
        wbo = New FenmetraControls.WebBrowserOverlay(Me._webBrowserPlacementTarget)
        wb = wbo.WebBrowser
    End Sub
    Private Sub Made_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Dim url As String = "http://agent.copybook.example/Made.aspx?s=fenmetra"
        If ProxyId <> "" Then
            url = "http://agent.copybook.example/Made.aspx?s=" & ProxyId
        End If
        wb.SuppressScriptErrors(True)
        ' Runs on every activation, so each return to the window reloads the page and discards its
        ' state.
        wb.Navigate(New Uri(url))
    End Sub

    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        ' Topmost follows visibility, keeping the shown window above the others and releasing that
        ' once hidden.
        If Me.Visibility = Windows.Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub

    Private Sub dingzhi_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Me.Hide()
        ' The window is hidden before the event, and the event carries 主题切换 with content 1.
        RaiseEvent 返回指令(模板.单元事件.主题切换, New 模板.事件内容(1))
    End Sub
End Class
