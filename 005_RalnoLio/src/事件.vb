Imports System.Windows
Imports System.Windows.Input

''' <summary>
''' The program's last mouse press: every press on any element is seen first (tunnelling), and 鼠标
''' tells whether it was a double click or a single click.
''' </summary>
Public Module 事件
    Private 最近 As 模板.鼠标动作 = 模板.鼠标动作.无

    Sub New()
        EventManager.RegisterClassHandler(GetType(UIElement), UIElement.PreviewMouseDownEvent, New MouseButtonEventHandler(AddressOf 记录), True)
    End Sub

    Private Sub 记录(sender As Object, e As MouseButtonEventArgs)
        最近 = If(e.ClickCount >= 2, 模板.鼠标动作.双击, 模板.鼠标动作.单击)
    End Sub

    Public Function 鼠标() As 模板.鼠标动作
        Return 最近
    End Function
End Module
