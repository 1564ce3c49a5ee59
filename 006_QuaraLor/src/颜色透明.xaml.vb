' Color row control that only exposes a settable title width; its swatch, default-checkbox,
' text-input and mouse-wheel handlers have empty bodies.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports CyvoTo
Imports Newtonsoft.Json
Imports RalnoLio
Imports RalnoLio.模板

Partial Public Class 颜色透明

    ''' <summary>
    ''' Setting writes Width but reading returns ActualWidth, which reflects the new value only
    ''' after layout runs.
    ''' </summary>
    Public Property 标题宽度 As Single
        Get
            Return 名称.ActualWidth
        End Get
        Set(value As Single)
            名称.Width = value
        End Set
    End Property

    Private Sub 当选色_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)

    End Sub

    Private Sub 默认值_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub 输入区_TextChanged(sender As Object, e As TextChangedEventArgs)

    End Sub

    Private Sub 输入区_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)

    End Sub
End Class
