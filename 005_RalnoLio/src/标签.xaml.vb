' Code-behind for a label control whose settings sit in plain properties and reach its named parts
' only when 设置 is called.
Imports System.Windows
Imports System.Windows.Input
Imports CyvoTo
Imports FenmetraControls
Imports 模板

Public Class 标签
    Public Property 编号 As Integer = -1
    Public Property 圆角 As Integer = 0
    Public Property 文本 As String = "非常棒"
    Public Property 背色 As Media.SolidColorBrush = 颜色.淡红笔刷
    Public Property 字体 As Media.FontFamily = 字体库.正楷
    Public Property 选项 As Boolean = True

    Public Property 尺寸 As Size = New Size(180, 60)
    Private Sub 文字_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
    End Sub

    ''' <summary>
    ''' With 选项 true and the default 180×60 size, the 打勾 column is 60 wide and the text gets a right
    ''' margin of 20; otherwise both are 0.
    ''' </summary>
    Public Sub 设置()
        Width = 尺寸.Width
        Height = 尺寸.Height
        外框.CornerRadius = New CornerRadius(圆角)
        外框.Background = 背色
        文字.FontFamily = 字体
        文字.Content = 文本
        打勾.Width = IIf(选项, New GridLength(尺寸.Height), New GridLength(0))
        文字.Margin = IIf(选项, New Thickness(0, 0, 尺寸.Height / 3, 0), New Thickness(0))
    End Sub

End Class
