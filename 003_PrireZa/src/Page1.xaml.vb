' Page whose button click navigates its hosting navigator to NewPage.xaml by relative URI.
Imports System.Windows
Imports System.Windows.Controls

Public Class Page1
    Inherits BasePage

    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    Public Event ReAct(ByVal str As String)
    Private Sub IButton_Click(sender As Object, e As RoutedEventArgs)
        NavigationService.Navigate(New Uri("/Page/NewPage.xaml", UriKind.Relative))
    End Sub
End Class
