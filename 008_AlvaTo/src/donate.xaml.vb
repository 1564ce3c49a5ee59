' Shows a web page in a browser hosted through a WebBrowserOverlay. The caller sets Type and the
' id properties, then shows the window. Each time the window is activated, Type selects the page
' address and the ids are appended as query values before the page is loaded. Closing the window
' raises ReAction, and the window stays topmost while it is visible.
Imports System.Windows.Markup
Public Class donate
    Inherits MoluControls.WindowBase
    Dim wbo As MoluControls.WebBrowserOverlay
    Dim wb As System.Windows.Controls.WebBrowser
    Public Event ReAction()
    Public Property 版本 As CyvoTo.软件版本 = 0
    Public Property VerStr As String = "B"
    Public Property 代理 As String = ""
    Public Property ProxyId As String = ""
    Public Property Cid As String = ""
    Public Property Fid As String = ""
    Public Property Type As 类型 = 类型.赞助
    Public Enum 类型
        赞助
        版本
        升级
        测试
        试用
    End Enum
    Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        wbo = New MoluControls.WebBrowserOverlay(_webBrowserPlacementTarget)
        wb = wbo.WebBrowser
    End Sub

    Private Sub donate_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Used only if Type holds a value that matches none of the cases below.
        Dim url As String = "http://www.inkbook.example/BanBen.aspx"
        Select Case Type
            Case 类型.赞助
                url = "http://www.brushbook.example/Embed/ProXy.aspx?Key=YOUR_PROXY_KEY|||=|||" & Cid
                ' A non-empty ProxyId switches to a different page that takes both ProxyId and
                ' Cid.
                If ProxyId <> "" Then
                    url = "http://daili.brushbook.example/proxyman.aspx?s=" & ProxyId & "&c=" & Cid
                End If
            Case 类型.版本
                ' VerStr, 代理 and Cid are passed as the V, P and C query values.
                url = "http://brushbook.example/embed/version.aspx?V=" & VerStr & "&P=" & 代理 & "&C=" & Cid
            Case 类型.升级
                url = "http://brushbook.example/embed/paycode.aspx"
            Case 类型.测试
                url = "http://www.someblog.example/archives/92.html"
            Case 类型.试用
                url = "http://a.brushbook.example/shiyong.aspx?A=shiyong&F=" & Fid
        End Select
        wbo.AddZoomInvoker(wb)
        ' Runs on every activation, so the page is reloaded each time the window gains focus.
        wb.Navigate(New Uri(url))
    End Sub

    Private Sub donate_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Me.ResizeMode = System.Windows.ResizeMode.NoResize
    End Sub

    Private Sub donate_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        RaiseEvent ReAction()
    End Sub

    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Me.Visibility = Windows.Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub
End Class
