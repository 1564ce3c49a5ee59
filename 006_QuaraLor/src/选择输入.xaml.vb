' A WPF input control with two numeric text boxes (X and Y), a selection list and a label,
' reporting its state through the 返回二维 event. Typing, the mouse wheel and selection changes all
' write into the shared 三维 instance 三 and then raise that event. The X and Y values are kept in
' 三's X and Y, and the selection state in its Z. The 返回 flag suppresses events while 修改 loads
' values. 输入类型 decides how values are clamped and whether the wheel works.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports CyvoTo.数据
Imports CyvoTo.维度
Imports CyvoTo.替换
Imports FenmetraControls.ControlAttachProperty
Imports RalnoLio.模板

Public Class 选择输入

    Public Event 返回二维(值 As 三维)

    ''' <summary>
    ''' Gates the events raised by the text-changed handlers. 修改 sets it to False around its writes
    ''' and back to True afterwards; 参数 leaves it True.
    ''' </summary>
    Private 返回 As Boolean = True

    Property 输入类型 As 输入类型 = 输入类型.文本

    ''' <summary>
    ''' The setter splits a comma-separated string into the list's values and reloads it; the getter
    ''' joins the current list back into a string.
    ''' </summary>
    Property 待选项 As String
        Set(value As String)
            选择项.列值 = 字符串转列表(value, ",")
            选择项.重载()
        End Set
        Get
            Return 列表转字符串(选择项.列表)
        End Get
    End Property

    Property Xname As String
        Set(value As String)
            SetLabel(参数X, value)
        End Set
        Get
            Return GetLabel(参数X)
        End Get
    End Property

    Property Yname As String
        Set(value As String)
            SetLabel(参数Y, value)
        End Set
        Get
            Return GetLabel(参数Y)
        End Get
    End Property

    Property 宽度 As Integer
        Set(value As Integer)
            参数X.Width = value
            参数Y.Width = value
        End Set
        Get
            Return 参数X.Width
        End Get
    End Property

    Property Lwidth As Integer
        Set(value As Integer)
            SetLwidth(参数X, value)
            SetLwidth(参数Y, value)
        End Set
        Get
            Return GetLwidth(参数X)
        End Get
    End Property

    Property 参数 As String
        Set(value As String)
            ' Each assignment below fires TextChanged if the text differs, and with 返回 True each
            ' changed box raises 返回二维. So one call can raise the event up to twice.
            Dim 二 = 转二维(value)
            返回 = True
            参数X.Text = 二.X
            参数Y.Text = 二.Y
        End Set
        Get
            ' Returns the two box texts joined as "x,y", whatever values are in the boxes.
            Return 参数X.Text & "," & 参数Y.Text
        End Get
    End Property

    Property 修改 As String
        Set(value As String)
            返回 = False
            ' Same write as 参数, but because 返回 is False the TextChanged handlers update 三 without
            ' raising 返回二维.
            Dim 二 = 转二维(value)
            参数X.Text = 二.X
            参数Y.Text = 二.Y
            返回 = True
        End Set
        Get
            Return 参数X.Text & "," & 参数Y.Text
        End Get
    End Property

    Property 连接符 As String
        Set(value As String)
            Dim 字图 = 图标(value)
            ' The style resource key is the icon's font name with "标" appended; the cast yields
            ' Nothing if no such style is found.
            Link.Style = TryCast(FindResource(字图.字体 & "标"), Style)
            Link.Content = 字图.图标
        End Set
        Get
            Return 图标(Link.Content).文本
        End Get
    End Property

    Property 间距 As Integer
        Set(value As Integer)
            选择项.间距 = value
            选择项.设置()
        End Set
        Get
            Return 选择项.间距
        End Get
    End Property

    Property 倒角 As Integer
        Set(value As Integer)
            选择项.倒角 = value
            选择项.设置()
        End Set
        Get
            Return 选择项.倒角
        End Get
    End Property

    Property 字号 As Integer
        Set(value As Integer)
            选择项.字号 = value
            选择项.设置()
        End Set
        Get
            Return 选择项.字号
        End Get
    End Property

    Property 标号 As Integer
        Set(value As Integer)
            选择项.标号 = value
            选择项.设置()
        End Set
        Get
            Return 选择项.标号
        End Get
    End Property

    Property 标距 As Thickness
        Set(value As Thickness)
            选择项.标距 = value
            选择项.设置()
        End Set
        Get
            Return 选择项.标距
        End Get
    End Property

    Property 高度 As Integer
        Set(value As Integer)
            选择项.高度 = value
            选择项.设置()
        End Set
        Get
            Return 选择项.高度
        End Get
    End Property

    Property 默认 As String
        Set(value As String)
            选择项.默认 = 字符串转短整(value)
        End Set
        Get
            Return 短整转字符串(选择项.默认)
        End Get
    End Property

    Property 背色 As SolidColorBrush
        Set(value As SolidColorBrush)
            Me.名称.Background = value
            Me.Link.Background = value

        End Set
        Get
            Return Me.Link.Background
        End Get
    End Property

    Property 字色 As SolidColorBrush
        Set(value As SolidColorBrush)
            Me.名称.Foreground = value
            Me.Link.Foreground = value
        End Set
        Get
            Return Me.Link.Foreground
        End Get
    End Property

    Property 边色 As SolidColorBrush
        Set(value As SolidColorBrush)
            Me.边框.BorderBrush = value
        End Set
        Get
            Return Me.边框.BorderBrush
        End Get
    End Property

    Property 边线 As Thickness
        Set(value As Thickness)
            Me.边框.BorderThickness = value
        End Set
        Get
            Return Me.边框.BorderThickness
        End Get
    End Property

    ''' <summary>
    ''' This single instance is passed in every 返回二维 event, so a handler that keeps it will see
    ''' later edits. Z mirrors whether the first option is selected (0 or 1).
    ''' </summary>
    Property 三 As New 三维(1)

    ''' <summary>
    ''' Editing a value while Z is 0 first selects the first option and sets Z to 1, so an edit
    ''' always counts as selected.
    ''' </summary>
    Private Sub 参数X_TextChanged(sender As Object, e As TextChangedEventArgs)
        '全用整数，不然太多麻烦

        If 三.Z = 0 Then
            选择项.选项(0) = 1
            三.Z = 1
            选择项.选择()
        End If


        ' Floors the value: 0 for 文本, 1 for 滑块. Writing Text re-enters this handler. For example,
        ' typing "-3" in 文本 mode makes the nested call store 0 and raise; the outer call then
        ' reads "0" and raises again.
        Select Case 输入类型
            Case 输入类型.文本
                If 转数字(参数X.Text) < 0 Then 参数X.Text = 0
            Case 输入类型.滑块
                If 转数字(参数X.Text) < 1 Then 参数X.Text = 1
            Case Else

        End Select

        ' Blank text is skipped, so clearing the box keeps the previous X in 三.
        If 参数X.Text.Trim() <> "" Then
            三.X = 参数X.Text
            If 返回 Then RaiseEvent 返回二维(三)
        End If

    End Sub
    ''' <summary>
    ''' Same steps as the X handler, applied to the Y box and 三.Y.
    ''' </summary>
    Private Sub 参数Y_TextChanged(sender As Object, e As TextChangedEventArgs)
        '全用整数，不然太多麻烦

        If 三.Z = 0 Then
            选择项.选项(0) = 1
            三.Z = 1
            选择项.选择()
        End If

        Select Case 输入类型
            Case 输入类型.文本
                If 转数字(参数Y.Text) < 0 Then 参数Y.Text = 0
            Case 输入类型.滑块
                If 转数字(参数Y.Text) < 1 Then 参数Y.Text = 1
            Case Else

        End Select

        If 参数Y.Text.Trim() <> "" Then
            三.Y = 参数Y.Text
            If 返回 Then RaiseEvent 返回二维(三)
        End If

    End Sub

    ''' <summary>
    ''' Each wheel notch adds or subtracts 1, and scrolling down stops at 0. In 滑块 mode, going down
    ''' from 1 gives 0, which TextChanged then raises back to 1. Handled is set in every mode, so
    ''' the wheel never scrolls a parent.
    ''' </summary>
    Private Sub 参数X_MouseWheel(sender As Object, e As MouseWheelEventArgs)

        Select Case 输入类型
            Case 输入类型.文本
                Dim x As Integer = 转数字(参数X.Text)
                参数X.Text = IIf(e.Delta > 0, x + 1, IIf(x > 0, x - 1, x))
            Case 输入类型.滑块
                Dim x As Integer = 转数字(参数X.Text)
                参数X.Text = IIf(e.Delta > 0, x + 1, IIf(x > 0, x - 1, x))
            Case Else
        End Select
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Same wheel stepping as for X, applied to the Y box.
    ''' </summary>
    Private Sub 参数Y_MouseWheel(sender As Object, e As MouseWheelEventArgs)

        Select Case 输入类型
            Case 输入类型.文本
                Dim y As Integer = 转数字(参数Y.Text)
                参数Y.Text = IIf(e.Delta > 0, y + 1, IIf(y > 0, y - 1, y))
            Case 输入类型.滑块
                Dim y As Integer = 转数字(参数Y.Text)
                参数Y.Text = IIf(e.Delta > 0, y + 1, IIf(y > 0, y - 1, y))
            Case Else
        End Select
        e.Handled = True

    End Sub

    ''' <summary>
    ''' The wheel hint is shown only when the input type is not 无.
    ''' </summary>
    Private Sub 参数Y_MouseMove(sender As Object, e As MouseEventArgs)
        If 输入类型 = 输入类型.无 Then
            参数Y.ToolTip = ""
        Else
            参数Y.ToolTip = "滚动鼠标滚轮可快速加减数字"
        End If
    End Sub
    Private Sub 参数X_MouseMove(sender As Object, e As MouseEventArgs)
        If 输入类型 = 输入类型.无 Then
            参数X.ToolTip = ""
        Else
            参数X.ToolTip = "滚动鼠标滚轮可快速加减数字"
        End If
    End Sub

    ''' <summary>
    ''' Keeps 三.Z in step with the first option and raises 返回二维 whatever 返回 is. With an empty option
    ''' list nothing happens.
    ''' </summary>
    Private Sub 选择项_重新选择() Handles 选择项.重新选择
        If 选择项.选项.Count > 0 Then
            If 选择项.选项(0) = 0 Then
                三.Z = 0
            Else
                三.Z = 1

            End If
            RaiseEvent 返回二维(三)
        End If
    End Sub

    ''' <summary>
    ''' The name also becomes the selection group name. The tooltip is the name, followed by "：" and
    ''' the hint when one is set.
    ''' </summary>
    Property 项目名称 As String
        Set(value As String)
            名称.Content = value
            选择项.组名 = value
            名称.ToolTip = value & IIf(提示 = "", "", "：" & 提示)
        End Set
        Get
            Return 名称.Content
        End Get
    End Property

    Private _提示 As String = ""

    ''' <summary>
    ''' Rebuilds the same tooltip, so name and hint can be set in either order.
    ''' </summary>
    Property 提示 As String
        Set(value As String)
            _提示 = value
            名称.ToolTip = 项目名称 & IIf(value = "", "", "：" & value)
        End Set
        Get
            Return _提示
        End Get
    End Property

    ''' <summary>
    ''' The width 隐藏 restores. It is 0 until set, so restoring before it is assigned gives a width
    ''' of 0.
    ''' </summary>
    Property 总宽 As Integer = 0

    Property 项目图标 As String
        Set(value As String)
            SetMIcon(名称, value)
        End Set
        Get
            Return GetMIcon(名称)
        End Get
    End Property

    ''' <summary>
    ''' A click on the label is reported as an 输入名称 single-click, together with the item name.
    ''' </summary>
    Private Sub 名称_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles 名称.MouseUp
        RaiseEvent 返回操作(属性控件类型.输入名称, 项目名称, 鼠标动作.单击)
    End Sub

    Public Event 返回操作(类型 As 属性控件类型, 名称 As String, 操作 As 鼠标动作)

    ''' <summary>
    ''' With True, this toggles: an editable label becomes read-only and the control shrinks to a
    ''' square as wide as its height, while a read-only label becomes editable and the width returns
    ''' to 总宽. With False it always collapses.
    ''' </summary>
    Public Sub 隐藏(可视 As Boolean)

        If 可视 Then
            If GetReadOnly(名称) = False Then
                SetReadOnly(名称, True)
                Me.Width = MyBase.Height
            Else
                SetReadOnly(名称, False)
                Me.Width = 总宽
            End If
        Else
            SetReadOnly(名称, True)
            Me.Width = MyBase.Height
        End If
    End Sub

End Class
