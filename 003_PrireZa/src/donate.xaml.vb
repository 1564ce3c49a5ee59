' Shows a donation page in a browser overlay. The page is reloaded with Com.Cid appended each time
' the window is activated.
Imports Microsoft.Win32
Imports System
Imports System.Windows
Imports System.Windows.Controls
Partial Public Class Donate
    Inherits MoluControls.WindowBase
    Private wbo As MoluControls.WebBrowserOverlay
    Private wb As WebBrowser
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        wbo = New MoluControls.WebBrowserOverlay(_webBrowserPlacementTarget)
        wb = wbo.WebBrowser
    End Sub

    ''' <summary>
    ''' Runs on every activation, so refocusing the window reloads the page.
    ''' </summary>
    Private Sub donate_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        wb.SuppressScriptErrors(True)
        wb.Navigate(New Uri("http://www.copybook.example/Embed/Donate.aspx?pid=YOUR_PID|||=|||" & Com.Cid))
    End Sub
End Class
