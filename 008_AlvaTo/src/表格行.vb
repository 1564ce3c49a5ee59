Imports System.Windows.Media
Imports RalnoLio.模板

''' <summary>
''' One row of the edition table the 模板生成器 draws: cells side by side, each text or an icon
''' code, on the row's background with a line under it. Clicking a row that is not the header
''' reports 单击 with the first cell's text.
''' </summary>
Public Class 表格行
    Inherits Border

    Public Enum 类型
        文本
        图标
    End Enum

    Public Class 单元
        Public Property 内容 As String = ""
        Public Property 宽度 As Double = 100
        Public Property 字色 As Brush = Brushes.Black
        Public Property 粗体 As FontWeight = FontWeights.Normal
        Public Property 类型 As 类型 = 类型.文本
    End Class

    Public Property 首行 As Boolean = False
    Public Property 高度 As Double = 28
    Public Property 背景 As Brush = Brushes.White
    Public Property 线色 As Brush = Brushes.Gray
    Public Property 内容 As New List(Of 单元)
    Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)

    Public Sub 重载()
        Dim 行 As New StackPanel With {.Orientation = Orientation.Horizontal}
        For Each c In 内容
            行.Children.Add(New TextBlock With {.Width = c.宽度, .Foreground = c.字色, .FontWeight = c.粗体,
                .VerticalAlignment = VerticalAlignment.Center, .TextAlignment = TextAlignment.Center,
                .Text = If(c.类型 = 类型.图标, RalnoLio.Ico.Font(c.内容), c.内容)})
        Next
        Height = 高度
        Background = 背景
        BorderBrush = 线色
        BorderThickness = New Thickness(0, 0, 0, 1)
        Child = 行
    End Sub

    Private Sub 表格行_MouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs) Handles Me.MouseLeftButtonUp
        If 首行 OrElse 内容.Count = 0 Then Return
        RaiseEvent 返回指令(单元事件.单击, New 事件内容 With {.信息 = 内容(0).内容})
    End Sub
End Class
