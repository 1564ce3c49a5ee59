' Window that wraps a 关联选择 control: it shares that control's 关联器, copies 编号 into it before
' loading, and relays its commands. Move commands also close the window.
Imports System.Windows
Imports RalnoLio.模板
Partial Public Class 关联设置器
    Public Property 关联器 As 关联组
        Get
            Return 关联选择.关联器
        End Get
        Set(value As 关联组)
            关联选择.关联器 = value
        End Set
    End Property
    ''' <summary>
    ''' Stays -1 unless the caller sets it before 加载, since the value is only copied into 关联选择
    ''' there.
    ''' </summary>
    Public Property 编号 As Int64 = -1
    Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)
    ''' <summary>
    ''' Set 关联器 and 编号 first, because 载入 reads whatever 关联选择 holds at this moment.
    ''' </summary>
    Public Sub 加载()
        关联选择.编号 = 编号
        关联选择.载入()
    End Sub
    ''' <summary>
    ''' Select only raises the event, and MoveRight only closes. MoveRight_Select raises first, so
    ''' handlers run while the window is still open. Other values are ignored.
    ''' </summary>
    Private Sub 关联选择_返回指令(指令 As 单元事件, 编号 As 事件内容)
        Select 指令
            Case 单元事件.Select
                RaiseEvent 返回指令(指令, 编号)
            Case 单元事件.MoveRight
                Me.Close()
            Case 单元事件.MoveRight_Select
                RaiseEvent 返回指令(指令, 编号)
                Me.Close()
        End Select
    End Sub
    Private Sub 关联设置器_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
    End Sub

    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Me.Visibility = Windows.Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub
End Class
