Imports System.Windows
Imports System.Windows.Controls
Imports Newtonsoft.Json
Imports System
Public Class CopyRight
    Inherits MoluControls.WindowBase

    Private wbo As MoluControls.WebBrowserOverlay

    Public Enum OverlayStyle
        WPF = 0
        WinForms = 1
    End Enum

    Public Sub New()
        ' The parameterless constructor delegates with the WinForms style.
        Me.New(OverlayStyle.WinForms)
    End Sub
    Public Sub New(ByVal style As CopyRight.OverlayStyle)
        InitializeComponent()

        wbo = New MoluControls.WebBrowserOverlay(_webBrowserPlacementTarget)

        Dim wb As WebBrowser = wbo.WebBrowser

        ' Script errors on the loaded page are suppressed, so no error dialogs appear.
        wb.SuppressScriptErrors(True)

        wb.Navigate(New Uri("http://copybook.example/Embed/CopyRight.aspx"))
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Input.MouseEventArgs)
        MyBase.OnMouseMove(e)
    End Sub

    Private _url As String = ""

    Public Property Url() As String
        Get
            Return _url
        End Get
        Set(ByVal value As String)
            _url = value


            Dim uriString As String = value
            ' Building a Uri throws UriFormatException for a malformed string, so an invalid Url
            ' fails in the setter.
            Dim newUri As Uri = New Uri(uriString)

        End Set
    End Property
    Private _hide As Boolean = False

    Public Property hider() As Boolean
        Get
            Return _hide
        End Get
        Set(ByVal value As Boolean)
            _hide = value


        End Set
    End Property
    ''' <summary>
    ''' Becomes false once Copy1 is unchecked.
    ''' </summary>
    Dim IsRule As Boolean = True
    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)
        Dim Ini As New CyvoTo.Profile(Com.IniPath)
        If IsRule = False Then
            End
        Else
            Ini.isection = "Base"
            Ini.iKey = "ShowMSG"
            ' Stores whether Copy2 is checked as the ShowMSG key in section Base.
            Ini.iValue = Copy2.IsChecked.Value
            Ini.WriteIni()
            Me.Close()
        End If
    End Sub

    Private Sub Copy1_Unchecked(sender As Object, e As RoutedEventArgs) Handles Copy1.Unchecked
        ' Warns that the program will exit if the notice is not accepted.
        MsgBox("如果你不承认此版权声明，程序将立即退出。感谢你的支持和厚爱")
        IsRule = False
    End Sub
End Class
