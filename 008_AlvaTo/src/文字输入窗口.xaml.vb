' A reusable text-entry window that hides rather than closes, retitles itself for the current 事件
' mode when activated, and on confirm (OK button or Enter) hands the typed text back through ReCon
' or 返回指令. Callers set 事件 and the related properties before showing it, and 确定 reads them to pick
' the event and build the payload.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports CyvoTo
Imports RalnoLio.模板
Public Class 文字输入窗口
    Inherits FenmetraControls.WindowBase
    Public Event ReCon(id As Integer, con As String)
    Public Property 事件 As 单元事件
    Public Property 整文 As String
    Public Property 起点 As Integer
    Public Property 长度 As Integer
    Public Property 追加 As Integer
    Public Property 标记 As Integer
    Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)
    ''' <summary>
    ''' Captured after InitializeComponent so that modes without their own labels can restore the
    ''' designer's title and button content.
    ''' </summary>
    Private 默认标题 As String
    Private 默认按钮 As Object
    Sub New()

        事件 = 单元事件.无
        整文 = ""
        起点 = 0
        长度 = 0
        追加 = 3
        标记 = -1
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        默认标题 = Me.Title
        默认按钮 = InputOK.Content

    End Sub
    Public Property 内容 As String
        Get
            Return Input.Text
        End Get
        Set(value As String)
            Input.Text = value
        End Set
    End Property
    ''' <summary>
    ''' Cancelling the close keeps this instance alive for reuse; it is only hidden.
    ''' </summary>
    Private Sub 文字输入窗口_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub Clear_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
    End Sub

    Private Sub InputOK_Click(sender As Object, e As RoutedEventArgs)
        确定()
    End Sub

    Private Sub 文字输入窗口_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Select Case 事件
            Case 单元事件.修改总页
                Me.Title = "修改字帖总页数"
                InputOK.Content = "修改"
            Case 单元事件.跳转
                Me.Title = "页面跳转"
                InputOK.Content = "跳转"
            Case Else
                Me.Title = 默认标题
                InputOK.Content = 默认按钮
        End Select
    End Sub

    Private Sub Input_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            确定()
        End If
    End Sub
    Private Sub 确定()
        ' Hidden before raising events, so handlers see the window already dismissed.
        Me.Hide()
        Select Case 事件
            Case 单元事件.入格文字
                RaiseEvent ReCon(标记, 内容)
            Case 单元事件.改字
                ' The typed text is passed through 替换.补齐 with 长度, then spliced into 整文 at 起点 - 1
                ' over 长度 characters.
                Dim a As String = 替换.补齐(内容, 长度)
                Dim b As New 事件内容 With {.信息 = 替换.文本更新(整文, a, 起点 - 1, 长度)}

                RaiseEvent 返回指令(单元事件.更改字帖, b)
            Case 单元事件.修改总页
                Dim b As New 事件内容 With {.信息 = 内容}
                RaiseEvent 返回指令(单元事件.修改总页, b)
            Case 单元事件.跳转
                Dim b As New 事件内容 With {.信息 = 内容}
                RaiseEvent 返回指令(单元事件.跳转, b)
            Case Else
                ' The fallback mode appends what 替换.追加 builds from 追加 (3 by default) and a space.
                Dim a As String = 内容 & 替换.追加(追加, " ", False)
                RaiseEvent ReCon(标记, a)
        End Select
    End Sub

    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        ' Topmost only while visible, so a hidden instance does not stay topmost.
        If Me.Visibility = System.Windows.Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If

    End Sub
End Class
