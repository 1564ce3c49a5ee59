' Browser window whose Url property drives navigation: setting it stores the string and at once
' navigates the overlay-hosted WebBrowser, with script errors not suppressed.
Imports CyvoTo
Imports MoluControls
Imports RalnoLio
Imports RalnoLio.模板
Imports System.Windows.Controls

Public Class WEB
    Inherits WindowBase

    Dim wbo As WebBrowserOverlay
    Dim wb As WebBrowser

    Private _Url As String = "about:blank"
    Public Property Url As String
        Set(value As String)
            _Url = value
            wb.SuppressScriptErrors(False)
            ' New Uri throws for a relative or malformed string, and _Url has already been changed
            ' by then.
            wb.Navigate(New Uri(Url))
        End Set
        Get
            Return _Url
        End Get
    End Property


    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        wbo = New WebBrowserOverlay(_webBrowserPlacementTarget)
        wb = wbo.WebBrowser

    End Sub
    Public Property ProxyId() As String = ""
    Public Property Cid() As String = ""


End Class
