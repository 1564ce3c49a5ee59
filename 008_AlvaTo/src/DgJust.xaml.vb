' Code-behind for a panel that reports user actions to its host in two ways. ReAction carries
' plain string codes, such as the code for hiding the panel or "AjG". 返回指令 carries a 模板.单元事件 value
' plus a 模板.事件内容 built from 0.
Imports System.Windows
Imports System.Windows.Controls

Imports RalnoLio
Public Class DgJust
    Public Shadows Event ReAction(Act As String)
    Public Event 返回指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)
    Private Sub StackPanel_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        RaiseEvent ReAction("HideGj")
    End Sub
    Private Sub UpDown_ReAction(A As String)
        ' Maps four row and column codes to fixed 单元事件 values 135–138. Any other code matches no
        ' Case and is dropped without raising anything.
        Select Case A
            Case "RowAdd"
                RaiseEvent 返回指令(135, New 模板.事件内容(0))
            Case "RowLess"
                RaiseEvent 返回指令(136, New 模板.事件内容(0))
            Case "ColAdd"
                RaiseEvent 返回指令(137, New 模板.事件内容(0))
            Case "ColLess"
                RaiseEvent 返回指令(138, New 模板.事件内容(0))
        End Select
    End Sub
    Private Sub AdjustG_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("AjG")
    End Sub

    Private Sub AdjustL_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent 返回指令(模板.单元事件.调整格子, New 模板.事件内容(0))
    End Sub

    Private Sub AdjustL_Click_1(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub 手动输入_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent 返回指令(模板.单元事件.录入框, New 模板.事件内容(0))
    End Sub
End Class
