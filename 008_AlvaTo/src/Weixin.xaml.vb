' Hosts a WebBrowser through an overlay placed over _webBrowserPlacementTarget. Each activation
' builds a query URL from Type, Proxy and Comm.Cid, logs it, and navigates, so these properties
' must be set before the window is activated. Closing is turned into hiding: ReAction("WxClose")
' is raised and the close is cancelled, keeping the instance reusable. Visibility changes keep the
' overlay and Topmost in step.
Imports System.Windows
Imports System.Windows.Controls
Imports System.ComponentModel


Public Class Weixin
    Inherits MoluControls.WindowBase
    Private wbo As MoluControls.WebBrowserOverlay
    Private wb As WebBrowser
    Public Event ReAction(ByVal a As String)
    Property Type As String = "VIP"
    Property Bind As Boolean = False
    Property Vip As Boolean = False
    Property Proxy As String = ""
    Public Sub New()
        InitializeComponent()
        Me.wbo = New MoluControls.WebBrowserOverlay(_webBrowserPlacementTarget)
        Me.wb = wbo.WebBrowser

    End Sub

    Private Sub Weixin_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        Try
            Me.Topmost = True
            WebBrowserExtensions.SuppressScriptErrors(wb, True)
            ' With the defaults Type "VIP" and Proxy "", the query becomes Typ=VIP&pid=|||=|||
            ' followed by Comm.Cid.
            Dim strUrl As String = "https://www.landaren.example/weixin/GetQr210213.aspx?Typ=" & Type & "&pid=" & Proxy & "|||=|||" & Comm.Cid
            MoluControls.日志.WriteLine(strUrl)
            wbo.AddZoomInvoker(wb)
            ' Activated fires whenever the window regains focus, so the page reloads each time.
            wb.Navigate(New Uri(strUrl))
        Catch ex As Exception
            Trace.WriteLine(ex.ToString())
        End Try

    End Sub

    Private Sub Weixin_Closed(sender As Object, e As System.EventArgs) Handles Me.Closed

    End Sub

    Private Sub Weixin_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        RaiseEvent ReAction("WxClose")
        Me.Hide()
        ' Cancelling keeps the window alive; Hide above triggers IsVisibleChanged, which hides the
        ' overlay.
        e.Cancel = True
    End Sub

    Private Sub Weixin_IsVisibleChanged(ByVal sender As Object, ByVal e As DependencyPropertyChangedEventArgs) _
Handles Me.IsVisibleChanged
        Try
            If Me.Visibility = Windows.Visibility.Hidden Then
                wbo.Visibility = Windows.Visibility.Hidden

                Me.Topmost = False
            Else
                wbo.Visibility = Windows.Visibility.Visible
                Me.Topmost = True
            End If
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try

    End Sub

End Class
