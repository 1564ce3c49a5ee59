''' <summary>
''' Edits shadow settings through three numeric text boxes (angle, distance, radius) and also lays
''' out the labels and widths for color and transparency fields. Each edit in the three boxes, typed
''' or stepped by the mouse wheel, raises 返回阴影 with a new 阴影 built by the 设置 getter from the current
''' texts. 标签, 标宽 and 输宽 push one value onto all five fields. The name label's tooltip is rebuilt
''' from 项目名称 and 提示 whenever either changes.
''' </summary>
Public Class 阴影设置
    Inherits System.Windows.Controls.UserControl
    '返回阴影代理
    Public Event 返回阴影(V As RalnoLio.模板.阴影)
    ''' <summary>
    ''' Five comma-separated captions, applied in order to angle, distance, radius, color and
    ''' transparency.
    ''' </summary>
    Private _标签 As String = "角度,距离,半径,颜色,透明"
    Public Property 标签 As String
        Get
            Return _标签
        End Get
        Set(value As String)
            _标签 = value
            ' Four blank items are appended so that a value with fewer than five captions still
            ' reaches index 4.
            Dim V = CyvoTo.替换.字符串转列表(value + ", , , , ", ",")
            FenmetraControls.ControlAttachProperty.SetLabel(角度, V(0))
            FenmetraControls.ControlAttachProperty.SetLabel(距离, V(1))
            FenmetraControls.ControlAttachProperty.SetLabel(半径, V(2))
            FenmetraControls.ControlAttachProperty.SetLabel(颜色, V(3))
            FenmetraControls.ControlAttachProperty.SetLabel(透明, V(4))
        End Set
    End Property
    Public Property 标宽 As Single
        Get
            ' Only the angle field is read, because the setter always gives all five fields the
            ' same width.
            Return FenmetraControls.ControlAttachProperty.GetLwidth(角度)
        End Get
        Set(value As Single)
            FenmetraControls.ControlAttachProperty.SetLwidth(角度, value)
            FenmetraControls.ControlAttachProperty.SetLwidth(距离, value)
            FenmetraControls.ControlAttachProperty.SetLwidth(半径, value)
            FenmetraControls.ControlAttachProperty.SetLwidth(颜色, value)
            FenmetraControls.ControlAttachProperty.SetLwidth(透明, value)
        End Set
    End Property
    Public Property 输宽 As Single
        Get
            Return 角度.Width
        End Get
        Set(value As Single)
            角度.Width = value
            距离.Width = value
            半径.Width = value
            颜色.Width = value
            透明.Width = value
        End Set
    End Property
    ''' <summary>
    ''' 设置 值不包括颜色
    ''' </summary>
    Public Property 设置 As RalnoLio.模板.阴影
        Get
            ' A new object is built on every read from the current texts, so color and
            ' transparency are never part of the result.
            Return New RalnoLio.模板.阴影 With {.半径 = CyvoTo.替换.转数字(半径.Text), .角度 = CyvoTo.替换.转数字(角度.Text), .距离 = CyvoTo.替换.转数字(距离.Text)}
        End Get
        Set(value As RalnoLio.模板.阴影)
            角度.Text = value.角度
            半径.Text = value.半径
            距离.Text = value.距离
        End Set
    End Property
    Public Property 边色 As System.Windows.Media.SolidColorBrush
        Get
            Return 边框.BorderBrush
        End Get
        Set(value As System.Windows.Media.SolidColorBrush)
            边框.BorderBrush = value
        End Set
    End Property
    ''' <summary>
    ''' 边线
    ''' </summary>
    Public Property 边线 As System.Windows.Thickness
        Get
            Return 边框.BorderThickness
        End Get
        Set(value As System.Windows.Thickness)
            边框.BorderThickness = value
        End Set
    End Property
    Private Sub 角度_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        ' The event carries all three current values, not just the one that changed.
        RaiseEvent 返回阴影(设置)
    End Sub
    Private Sub 距离_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        RaiseEvent 返回阴影(设置)
    End Sub
    Private Sub 半径_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        RaiseEvent 返回阴影(设置)
    End Sub
    Private Sub 角度_MouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs)
        ' The text is converted to an integer, so "12" steps to 13 on wheel-up and 11 on
        ' wheel-down, and the angle can go below zero.
        Dim v As Integer = CyvoTo.替换.转数字(角度.Text)
        角度.Text = IIf(e.Delta > 0, v + 1, v - 1)
        ' Marking the wheel event handled keeps it from also scrolling a parent container.
        e.Handled = True
    End Sub
    Private Sub 距离_MouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs)
        ' Unlike the angle, the distance stops at zero on wheel-down: 3 becomes 2, but 0 stays 0.
        Dim v As Integer = CyvoTo.替换.转数字(距离.Text)
        距离.Text = IIf(e.Delta > 0, v + 1, IIf(v > 0, v - 1, v))
        e.Handled = True
    End Sub
    Private Sub 半径_MouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs)
        ' The radius follows the same zero floor as the distance.
        Dim v As Integer = CyvoTo.替换.转数字(半径.Text)
        半径.Text = IIf(e.Delta > 0, v + 1, IIf(v > 0, v - 1, v))
        e.Handled = True
    End Sub
    Public Property 项目名称 As String
        Get
            Return 名称.Content
        End Get
        Set(value As String)
            名称.Content = value
            名称.ToolTip = value & IIf(提示 = "", "", "：" & 提示)
        End Set
    End Property
    Private _提示 As String = ""
    Public Property 提示 As String
        Get
            Return _提示
        End Get
        Set(value As String)
            ' The tooltip is the name alone when the hint is empty, otherwise the name, a
            ' full-width colon and the hint.
            _提示 = value
            名称.ToolTip = 项目名称 & IIf(value = "", "", "：" & value)
        End Set
    End Property
    Public Event 返回操作(类型 As RalnoLio.模板.属性控件类型, 名称 As String, 操作 As RalnoLio.模板.鼠标动作)
End Class
