Imports System.Windows
Imports System.Windows.Controls
Public Class CopyRight
    Inherits MoluControls.WindowBase

    Private wbo As MoluControls.WebBrowserOverlay
    Public Event ReAction(ByVal a As String)
    ''' <summary>
    ''' This is set False by Copy1_Unchecked and never set back to True in this class, so rechecking
    ''' does not restore it.
    ''' </summary>
    Private IsRule As Boolean = True
    Private _url As String = ""

    Public Sub New()
        Me.New(OverlayStyle.WinForms)
    End Sub

    Public Sub New(ByVal style As OverlayStyle)

        ' 此调用是设计器所必需的。
        InitializeComponent()


        ' 在 InitializeComponent() 调用之后添加任何初始化。
        wbo = New MoluControls.WebBrowserOverlay(Me._webBrowserPlacementTarget)
        Dim wb As WebBrowser = wbo.WebBrowser


        wb.SuppressScriptErrors(True)
        wb.Navigate(New Uri("http://copybook.example/Embed/CopyRight.aspx"))
    End Sub

    Protected Overrides Sub OnMouseMove(e As Input.MouseEventArgs)
        MyBase.OnMouseMove(e)
    End Sub

    ''' <summary>
    ''' The setter assigns _url before building the Uri, so a malformed value throws after it has
    ''' already been stored.
    ''' </summary>
    Public Property Url As String
        Get
            Return _url
        End Get
        Set(value As String)
            _url = value
            Dim u As New Uri(value)
        End Set
    End Property

    Public Property hider As Boolean = False

    Public Enum OverlayStyle
        WPF = 0
        WinForms = 1
    End Enum

    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)
        ' In this single-line If, both the RaiseEvent and the Return run only when IsRule is
        ' False.
        If Not IsRule Then RaiseEvent ReAction("END") : Return
        ' The checkbox state is stored as "True" or "False" under section "Base", key "ShowMSG".
        CyvoTo.Setting.Write("Base", "ShowMSG", CStr(Copy2.IsChecked.Value))
        Me.Close()
    End Sub

    Private Sub Copy1_Unchecked(sender As Object, e As RoutedEventArgs) Handles Copy1.Unchecked
        MsgBox("如果你不承认此版权声明，程序将立即退出。感谢你的支持和厚爱")
        IsRule = False
    End Sub

    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If (Me.Visibility = Visibility.Visible) Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub
End Class
