' Forwards each command string that the 纵向布局, 横向布局, 间距布局 and 取消选择 handlers receive to listeners of
' 返回指令, with the number always 0; the selection handlers ignore their data.
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Public Class 排版操作
    Public Event 返回数据(行 As RalnoLio.模板.行, 对 As RalnoLio.模板.操作对象, 提示 As String)

    Public Event 返回指令(指令 As String, 编号 As Long)

    Private Sub 纵向布局_返回选择(数据 As QuaraLor.项目选择.返回数据)


    End Sub

    Private Sub 横向布局_返回选择(数据 As QuaraLor.项目选择.返回数据)

    End Sub

    Private Sub 间距布局_返回选择(数据 As QuaraLor.项目选择.返回数据)

    End Sub

    Private Sub 纵向布局_返回指令(指令 As String)
        ' Every handler here passes the same 0, so a listener can tell the source only from the
        ' command text itself.
        RaiseEvent 返回指令(指令, 0)
    End Sub

    Private Sub 横向布局_返回指令(指令 As String)
        RaiseEvent 返回指令(指令, 0)
    End Sub

    Private Sub 间距布局_返回指令(指令 As String)
        RaiseEvent 返回指令(指令, 0)
    End Sub

    Private Sub 取消选择_返回选择(数据 As QuaraLor.项目选择.返回数据)

    End Sub

    Private Sub 取消选择_返回指令(指令 As String)
        RaiseEvent 返回指令(指令, 0)

    End Sub
End Class
