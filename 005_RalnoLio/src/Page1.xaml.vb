' Code-behind for a WPF page that runs only its XAML initialization; the grid's Loaded handler
' does nothing.
Imports System.Windows
Imports System.Windows.Controls
Imports CyvoTo.Card
Imports CyvoTo.HanYin

Public Class Page1
    Inherits System.Windows.Controls.Page
    Sub New()
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    Private Sub GridBox_Loaded(sender As Object, e As RoutedEventArgs)

    End Sub
End Class
