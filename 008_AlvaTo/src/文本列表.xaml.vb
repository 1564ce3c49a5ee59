' Displays one label Li as a list row with alternating and hover backgrounds. Its buttons raise
' 返回指令 carrying Li.Id and Li serialized to JSON: 插入 for apply and 移除 for delete. Edit opens a
' modal SignEdit dialog, and when that dialog reports back, the row replaces Li and raises the
' event with code 142.
Imports Newtonsoft.Json
Imports System.Windows
Imports System.Windows.Controls
Imports RalnoLio
Imports RalnoLio.模板
Public Class 文本列表

    Public Property Li As RalnoLio.Label
    Public Event 返回指令(ByVal 指令 As RalnoLio.模板.单元事件, ByVal 编号 As RalnoLio.模板.事件内容)

    Private _偶 As Boolean = False

    ''' <summary>
    ''' Setting 偶 recolours the row at once, and MouseLeave reapplies the same colour after the
    ''' hover highlight.
    ''' </summary>
    Public Property 偶 As Boolean
        Get
            Return _偶
        End Get
        Set(value As Boolean)
            _偶 = value
            Gbox.Background = IIf(value, CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.铅白), CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.白))
        End Set
    End Property

    ''' <summary>
    ''' Li must be assigned before this is called, because its Content is read directly.
    ''' </summary>
    Public Sub 重载()
        内容.Content = Li.Content
    End Sub

    Private Sub 应用_Click(sender As Object, e As RoutedEventArgs)

        Dim dic As New 事件内容
        dic.编号 = Li.Id
        dic.信息 = JsonConvert.SerializeObject(Li)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.插入, dic)

    End Sub

    Private Sub 文本列表_MouseEnter(sender As Object, e As Input.MouseEventArgs) Handles Me.MouseEnter
        Gbox.Background = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.雪白)
    End Sub

    Private Sub 文本列表_MouseLeave(sender As Object, e As Input.MouseEventArgs) Handles Me.MouseLeave
        Gbox.Background = IIf(偶, CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.铅白), CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.白))
    End Sub

    Private Sub 修改_Click(sender As Object, e As RoutedEventArgs)
        Dim st As New Template.SignEdit
        AddHandler st.ReEdit, AddressOf St_ReEdit
        st.InLa = Li
        st.ShowDialog()
    End Sub

    ''' <summary>
    ''' The edited label replaces Li and the shown text. The raw value 142 is passed as the event
    ''' kind.
    ''' </summary>
    Private Sub St_ReEdit(ByVal r As RalnoLio.Label)
        Li = r
        Dim dic As New 事件内容
        dic.编号 = Li.Id
        dic.信息 = JsonConvert.SerializeObject(r)
        内容.Content = r.Content
        RaiseEvent 返回指令(142, dic)
    End Sub

    Private Sub 删除_Click(sender As Object, e As RoutedEventArgs)

        Dim dic As New 事件内容
        dic.编号 = Li.Id
        dic.信息 = JsonConvert.SerializeObject(Li)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.移除, dic)

    End Sub
End Class
