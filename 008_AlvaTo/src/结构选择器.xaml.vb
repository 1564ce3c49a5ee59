' A WPF window lets the user pick a structure for a card from radio buttons and sends the choice
' back through the 返回指令 event. Closing only hides the window, so the same instance is reused. On
' activation it checks the button that matches the card's current structure. A click fills in the
' card, serializes it to JSON and raises the event.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports RalnoLio.模板
Imports CyvoTo.数据
Imports Newtonsoft.Json

Public Class 结构选择器
    Public Property 序号 As Integer = 0
    Public Property 编号 As Long = 0
    Public Property 卡片 As New CyvoTo.Card
    Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)
    ''' <summary>
    ''' Cancelling the close keeps this instance alive, so callers can set 序号 and 编号 again and show
    ''' it later.
    ''' </summary>
    Private Sub 结构选择器_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        MyBase.Hide() '只是隐藏此窗体
        e.Cancel = True
    End Sub
    Private Sub RadioButton_Click(sender As Object, e As RoutedEventArgs)
        Dim 选择 As String = DirectCast(sender, System.Windows.Controls.RadioButton).Content.ToString
        卡片.结构 = 选择
        卡片.编号 = 编号
        Dim 内容 As New 事件内容
        内容.编号 = 卡片.编号
        内容.序号 = 序号
        Dim tb As New CyvoTo.数据.编号
        ' 组号 is read from 编号 after 分解 runs, so this must come after 卡片.编号 is assigned.
        tb.分解(卡片.编号)
        卡片.组号 = tb.组
        内容.信息 = JsonConvert.SerializeObject(卡片)
        RaiseEvent 返回指令(单元事件.结构选择, 内容)
        MyBase.Hide()
    End Sub
    Private Sub 结构选择器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    End Sub
    Private Sub 结构选择器_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            For Each Rb As RadioButton In Rbox.Children
                ' The match is by substring, so the first button whose trimmed text contains the
                ' stored 结构 is checked; any exception is ignored.
                If Rb.Content.ToString.Trim.IndexOf(卡片.结构) >= 0 Then
                    Rb.IsChecked = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If MyBase.Visibility = Visibility.Visible Then
            MyBase.Topmost = True
        Else
            MyBase.Topmost = False
        End If
    End Sub
End Class
