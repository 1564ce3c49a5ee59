' Wraps 部首选择器 in a window that hides instead of closing and passes 页码 to it on each activation. It
' sets its height from 版本 (550 for 标准版, otherwise 450) and forwards the selector's 返回指令 unchanged.
Imports System.ComponentModel
Imports CyvoTo.软件版本
Imports RalnoLio

Public Class bushou
    Inherits MoluControls.WindowBase
    Public Property 页码 As Integer = 0
    Public Property 版本 As CyvoTo.软件版本 = CyvoTo.软件版本.免费版
    Public Event 返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)

    Private Sub bushou_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Hide()
        e.Cancel = True
    End Sub

    Private Sub bushou_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        部首选择器.页码 = 页码
        If 版本 = CyvoTo.软件版本.标准版 Then
            Height = 550
        Else
            Height = 450
        End If
    End Sub

    Private Sub bushou_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded

    End Sub

    Private Sub 部首选择器_返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        RaiseEvent 返回指令(指令, 内容)

    End Sub
End Class
