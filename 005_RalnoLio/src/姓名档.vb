Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' The name box of a copybook page: a "姓名" label and a line to write on, framed in 线色 over 背色.
''' </summary>
Public Class 姓名档
    Inherits UserControl

    Public Property 线色 As Brush = Brushes.Black
    Public Property 背色 As Brush = Brushes.Transparent

    Private ReadOnly 框 As New Border With {.BorderThickness = New Thickness(1), .Padding = New Thickness(20, 0, 20, 0)}
    Private ReadOnly 名 As New TextBlock With {.Text = "姓名", .FontSize = 20, .VerticalAlignment = VerticalAlignment.Center}
    Private ReadOnly 线 As New Border With {.BorderThickness = New Thickness(0, 0, 0, 1), .Height = 40, .Width = 260, .Margin = New Thickness(10, 0, 0, 0), .VerticalAlignment = VerticalAlignment.Center}

    Public Sub New()
        Dim 行 As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Center}
        行.Children.Add(名)
        行.Children.Add(线)
        框.Child = 行
        Content = 框
        设置()
    End Sub

    ''' <summary>Applies 线色 and 背色.</summary>
    Public Sub 设置()
        框.BorderBrush = 线色
        框.Background = 背色
        线.BorderBrush = 线色
        名.Foreground = 线色
    End Sub
End Class
