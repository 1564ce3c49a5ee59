' Implements a WPF input control for a four-sided border thickness, with left, top, right and
' bottom boxes plus an optional "all" box, a header button, and a "default" checkbox. Typing or
' wheel-scrolling in a box changes the text, and its TextChanged handler rebuilds 边宽. It then
' sends a 全局.请求 through 返回. If that request reports 可以, and 有返回 is on, 延迟执行 raises 返回边框 and 返回默认
' on the UI thread. 默认值_Click raises 返回默认 directly, bypassing that request path.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports RalnoLio
Imports RalnoLio.模板.常量

Public Class 边框输入
    Public Event 返回边框(四 As Thickness)
    Public Event 返回默认(四 As Thickness, 默认 As Boolean)
    Public Property 有返回 As Boolean = True
    Private _标签 As String = "左,上,右,下,全"
    Public Property 标签 As String
        Get
            Return _标签
        End Get
        Set(ByVal value As String)
            _标签 = value
            ' Appending ", , , , " pads the list so that indexes 0 to 4 still exist when fewer
            ' than five labels are given, e.g. "左,上" leaves blank labels on the last three boxes.
            Dim temp = CyvoTo.替换.字符串转列表(value & ", , , , ", ",")
            MoluControls.ControlAttachProperty.SetLabel(左, temp(0))
            MoluControls.ControlAttachProperty.SetLabel(上, temp(1))
            MoluControls.ControlAttachProperty.SetLabel(右, temp(2))
            MoluControls.ControlAttachProperty.SetLabel(下, temp(3))
            MoluControls.ControlAttachProperty.SetLabel(全, temp(4))
            ' The "all" box is shown only when the label string ends with 全, and this setter only
            ' ever collapses it, never restores it.
            If Right(value, 1) <> "全" Then
                全.Visibility = Visibility.Collapsed
            End If
        End Set
    End Property
    Public Property 标宽 As Single
        Get
            Return MoluControls.ControlAttachProperty.GetLwidth(左)
        End Get
        Set(ByVal value As Single)
            MoluControls.ControlAttachProperty.SetLwidth(左, value)
            MoluControls.ControlAttachProperty.SetLwidth(上, value)
            MoluControls.ControlAttachProperty.SetLwidth(右, value)
            MoluControls.ControlAttachProperty.SetLwidth(下, value)
            MoluControls.ControlAttachProperty.SetLwidth(全, value)
        End Set
    End Property
    Public Property 输宽 As Single
        Get
            Return 左.Width
        End Get
        Set(ByVal value As Single)
            左.Width = value
            上.Width = value
            右.Width = value
            下.Width = value
            全.Width = value
        End Set
    End Property
    Public Property 有默认 As Boolean
        Get
            ' Any default column wider than 1 counts as on; the setter uses 69 for on and 0 for
            ' off.
            Return IIf(默认项.Width.Value > 1, True, False)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                默认项.Width = New GridLength(69)
            Else
                默认项.Width = New GridLength(0)
            End If
            默认值.IsChecked = value
        End Set
    End Property
    Public Property 背色 As SolidColorBrush
        Get
            Return 名称.Background
        End Get
        Set(ByVal value As SolidColorBrush)
            名称.Background = value
            左.BorderBrush = value
            上.BorderBrush = value
            右.BorderBrush = value
            下.BorderBrush = value
        End Set
    End Property
    Public Property 边宽 As Thickness
        Get
            ' Reads the thickness back from the four box texts, so it always reflects what is
            ' currently typed rather than a stored value.
            Return New Thickness(CyvoTo.替换.转一位小数(左.Text), CyvoTo.替换.转一位小数(上.Text), CyvoTo.替换.转一位小数(右.Text), CyvoTo.替换.转一位小数(下.Text))
        End Get
        Set(ByVal value As Thickness)
            左.Text = value.Left
            上.Text = value.Top
            右.Text = value.Right
            下.Text = value.Bottom
        End Set
    End Property
    Public Property 边色 As SolidColorBrush
        Get
            Return 边框.BorderBrush
        End Get
        Set(ByVal value As SolidColorBrush)
            边框.BorderBrush = value
        End Set
    End Property
    Public Property 边线 As Thickness
        Get
            Return 边框.BorderThickness
        End Get
        Set(ByVal value As Thickness)
            边框.BorderThickness = value
        End Set
    End Property
    Private Sub 左_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Negative input is reset to 0 before the side is merged into 边宽, and the change is then
        ' reported through 返回.
        If CyvoTo.替换.转一位小数(左.Text) < 0 Then
            左.Text = 0
        End If
        边宽 = CyvoTo.替换.边框.左(边宽, CyvoTo.替换.转一位小数(左.Text))
        返回("左_TextChanged")
    End Sub
    Private Sub 上_TextChanged(sender As Object, e As TextChangedEventArgs)
        If CyvoTo.替换.转一位小数(上.Text) < 0 Then
            上.Text = 0
        End If
        边宽 = CyvoTo.替换.边框.上(边宽, CyvoTo.替换.转一位小数(上.Text))
        返回("上_TextChanged")
    End Sub
    Private Sub 右_TextChanged(sender As Object, e As TextChangedEventArgs)
        If CyvoTo.替换.转一位小数(右.Text) < 0 Then
            右.Text = 0
        End If
        边宽 = CyvoTo.替换.边框.右(边宽, CyvoTo.替换.转一位小数(右.Text))
        返回("右_TextChanged")
    End Sub
    Private Sub 下_TextChanged(sender As Object, e As TextChangedEventArgs)
        If CyvoTo.替换.转一位小数(下.Text) < 0 Then
            下.Text = 0
        End If
        边宽 = CyvoTo.替换.边框.下(边宽, CyvoTo.替换.转一位小数(下.Text))
        返回("下_TextChanged")
    End Sub
    Private Sub 左_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        ' Wheel up adds 1 and wheel down subtracts 1 only while the value is above 0. A parsed 0.5
        ' steps down to -0.5, which 左_TextChanged then resets to 0.
        Dim temp = CyvoTo.替换.转一位小数(左.Text)
        左.Text = IIf(e.Delta > 0, temp + 1, IIf(temp > 0, temp - 1, temp))
        ' Marking the event handled stops the wheel from also scrolling a parent container.
        e.Handled = True
    End Sub
    Private Sub 上_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        Dim temp = CyvoTo.替换.转一位小数(上.Text)
        上.Text = IIf(e.Delta > 0, temp + 1, IIf(temp > 0, temp - 1, temp))
        e.Handled = True
    End Sub
    Private Sub 右_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        Dim temp = CyvoTo.替换.转一位小数(右.Text)
        右.Text = IIf(e.Delta > 0, temp + 1, IIf(temp > 0, temp - 1, temp))
        e.Handled = True
    End Sub
    Private Sub 下_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        Dim temp = CyvoTo.替换.转一位小数(下.Text)
        下.Text = IIf(e.Delta > 0, temp + 1, IIf(temp > 0, temp - 1, temp))
        e.Handled = True

    End Sub
    ''' <summary>
    ''' Applies the single value to all four sides at once through the 边宽 setter.
    ''' </summary>
    Private Sub 全_TextChanged(sender As Object, e As TextChangedEventArgs)
        Dim temp = CyvoTo.替换.转一位小数(全.Text)
        边宽 = New Thickness(temp)
        返回("全_TextChanged")
    End Sub
    ''' <summary>
    ''' Wraps the change in an operation record whose data is the name of the triggering handler,
    ''' then runs it as a request. The events fire only if that request answers through 可否执行.
    ''' </summary>
    Private Sub 返回(数据 As String)
        Dim QA As New 全局.操作记录
        QA.操作 = "边框输入返回数据"
        QA.编号 = 0
        QA.数据 = 数据
        Dim QE As New 全局.请求 With {.CZ = QA}
        AddHandler QE.可否执行, AddressOf QQ_数据执行
        QE.执行(QA)
    End Sub
    Private Sub QQ_数据执行(可以 As Boolean)
        ' 有返回 lets a caller fill the boxes without the control echoing events back.
        If 可以 And 有返回 Then
            Dim QP As New RunHandler(AddressOf 延迟执行)
            ' Dispatcher.Invoke runs 延迟执行 synchronously on the control's UI thread, even when the
            ' request answers from another thread.
            Me.Dispatcher.Invoke(QP)
        End If
    End Sub
    Delegate Sub RunHandler()
    Private Sub 延迟执行()
        Try
            ' Holding left Alt or either Shift key suppresses both events, so edits made with
            ' these keys held are not reported.
            If Not Keyboard.IsKeyDown(Key.LeftAlt) And Not Keyboard.IsKeyDown(Key.LeftShift) And Not Keyboard.IsKeyDown(Key.RightShift) Then
                RaiseEvent 返回边框(边宽)
                RaiseEvent 返回默认(边宽, 默认值.IsChecked.Value)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub 全_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        Dim temp = CyvoTo.替换.转一位小数(全.Text)
        全.Text = IIf(e.Delta > 0, temp + 1, IIf(temp > 0, temp - 1, temp))
        e.Handled = True
    End Sub
    Public Property 项目名称 As String
        Get
            Return 名称.Content
        End Get
        Set(ByVal value As String)
            名称.Content = value
            名称.ToolTip = value & IIf(提示 = "", "", "：" & 提示)
        End Set
    End Property
    Private _提示 As String = ""
    Public Property 提示 As String
        Get
            Return _提示
        End Get
        Set(ByVal value As String)
            _提示 = value
            名称.ToolTip = 项目名称 & IIf(value = "", "", "：" & value)
        End Set
    End Property
    Public Property 总宽 As Integer = 0
    Public Property 项目图标 As String
        Get
            Return MoluControls.ControlAttachProperty.GetMIcon(名称)
        End Get
        Set(ByVal value As String)
            MoluControls.ControlAttachProperty.SetMIcon(名称, value)
        End Set
    End Property
    Private Sub 名称_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles 名称.MouseUp
        ' A click on the header reports this control's type, its 项目名称 and a single-click action to
        ' the owner.
        RaiseEvent 返回操作(模板.属性控件类型.框体输入, 项目名称, 模板.鼠标动作.单击)
    End Sub
    Public Event 返回操作(类型 As 模板.属性控件类型, 名称 As String, 操作 As 模板.鼠标动作)
    Public Sub 隐藏(可视 As Boolean)
        ' With 可视 true the call toggles: an editable header becomes read-only and the control
        ' shrinks to a square of its height, otherwise it is re-enabled and widened to 总宽. With
        ' false it always collapses. 总宽 defaults to 0, so expanding before 总宽 is set yields zero
        ' width.
        If 可视 Then
            If MoluControls.ControlAttachProperty.GetReadOnly(名称) = False Then
                MoluControls.ControlAttachProperty.SetReadOnly(名称, True)
                Me.Width = Me.Height
            Else
                MoluControls.ControlAttachProperty.SetReadOnly(名称, False)
                Me.Width = 总宽
            End If
        Else
            MoluControls.ControlAttachProperty.SetReadOnly(名称, True)
            Me.Width = Me.Height
        End If
    End Sub
    Private Sub 默认值_Click(sender As Object, e As RoutedEventArgs)
        ' Unlike the text paths, this reports immediately, with no request, 有返回 check or
        ' modifier-key filter.
        RaiseEvent 返回默认(边宽, 默认值.IsChecked.Value)
    End Sub
End Class
