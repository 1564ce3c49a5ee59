Imports CyvoTo
Imports RalnoLio
Imports RalnoLio.模板
Imports Newtonsoft.Json

''' <summary>
''' Modal colour picker around ColorPick. Each colour is reported through ReColor and, with 编号 (the
''' cell or item it is for), through 返回颜色; the picker's "Close" closes it.
''' </summary>
Public Class 颜色选择器
    Inherits FenmetraControls.WindowBase
    Public Event ReColor(S As 颜色.色彩)
    Public Event 返回颜色(编号 As Long, S As 颜色.色彩)
    Public Property 编号 As Long = 0
    Private WithEvents Cp As New ColorPick
    Public Property SelColor As 颜色.色彩
        Get
            Return Cp.SelColor
        End Get
        Set(value As 颜色.色彩)
            Cp.SelColor = value
        End Set
    End Property
    Public Sub New()
        Title = "取色器"
        Width = 600
        Height = 382
        WindowStartupLocation = WindowStartupLocation.CenterScreen
        Content = Cp
    End Sub
    Private Sub Cp_ReColor(S As 颜色.色彩) Handles Cp.ReColor
        RaiseEvent ReColor(S)
        RaiseEvent 返回颜色(编号, S)
    End Sub
    Private Sub Cp_ReAction(A As String) Handles Cp.ReAction
        If A = "Close" Then Close()
    End Sub
End Class

''' <summary>
''' Modal symbol palette: a double-click reports the symbol through 返回符号 and closes.
''' </summary>
Public Class 特殊字符选择
    Inherits FenmetraControls.WindowBase
    Public Event 返回符号(s As String)
    Private Const 符号 As String = "，。、；：？！…—·“”‘’（）《》〈〉【】〖〗「」『』［］｛｝•※☆★○●◎◇◆□■△▲→←↑↓√×÷±≈≠≤≥∞°℃①②③④⑤⑥⑦⑧⑨⑩㊀㊁㊂㊃㊄㊅㊆㊇㊈㊉"
    Public Sub New()
        Title = "特殊字符"
        Width = 486
        Height = 360
        WindowStartupLocation = WindowStartupLocation.CenterScreen
        Dim wp As New WrapPanel With {.Margin = New Thickness(5)}
        For Each c In 符号
            Dim l As New System.Windows.Controls.Label With {.Content = c.ToString, .Width = 42, .Height = 42, .FontSize = 22, .Margin = New Thickness(1),
                .BorderThickness = New Thickness(1), .BorderBrush = Brushes.LightGray,
                .HorizontalContentAlignment = HorizontalAlignment.Center, .VerticalContentAlignment = VerticalAlignment.Center}
            AddHandler l.MouseDoubleClick, Sub(s, e)
                                               RaiseEvent 返回符号(CStr(CType(s, System.Windows.Controls.Label).Content))
                                               Close()
                                           End Sub
            wp.Children.Add(l)
        Next
        Content = New ScrollViewer With {.Content = wp, .VerticalScrollBarVisibility = ScrollBarVisibility.Auto}
    End Sub
End Class

''' <summary>
''' Edits a 关联组: one box per link type, ticked when the group holds it. 确定 reports the group as JSON
''' with 编号 (MoveRight_Select), 取消 reports MoveRight; each tick reports Select.
''' </summary>
Public Class 关联选择器
    Inherits UserControl
    Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)
    Public Property 关联器 As New 关联组
    Public Property 编号 As Long = -1
    Private ReadOnly 列 As New WrapPanel
    Public Sub New()
        Dim ok As New Button With {.Content = "确定", .Margin = New Thickness(4), .Padding = New Thickness(12, 2, 12, 2)}
        Dim no As New Button With {.Content = "取消", .Margin = New Thickness(4), .Padding = New Thickness(12, 2, 12, 2)}
        AddHandler ok.Click, Sub() RaiseEvent 返回指令(单元事件.MoveRight_Select, 内容())
        AddHandler no.Click, Sub() RaiseEvent 返回指令(单元事件.MoveRight, 内容())
        Dim bar As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
        bar.Children.Add(ok)
        bar.Children.Add(no)
        Dim dp As New DockPanel
        DockPanel.SetDock(bar, Dock.Bottom)
        dp.Children.Add(bar)
        dp.Children.Add(列)
        Content = dp
    End Sub
    ''' <summary>Shows the link types, ticking those 关联器 holds.</summary>
    Public Sub 载入()
        列.Children.Clear()
        For Each t As 关联组.关联.关联类型 In [Enum].GetValues(GetType(关联组.关联.关联类型))
            If t = 关联组.关联.关联类型.无 Then Continue For
            Dim c As New CheckBox With {.Content = t.ToString, .Tag = t, .Width = 100, .Margin = New Thickness(4),
                .IsChecked = 关联器.列表.Exists(Function(x) x.类型 = t)}
            AddHandler c.Click, AddressOf 勾选_Click
            列.Children.Add(c)
        Next
    End Sub
    Private Sub 勾选_Click(sender As Object, e As RoutedEventArgs)
        Dim c = CType(sender, CheckBox)
        If c.IsChecked Then
            关联器.添加(New 关联组.关联 With {.类型 = c.Tag})
        Else
            关联器.删除(c.Tag.ToString)
        End If
        RaiseEvent 返回指令(单元事件.Select, 内容())
    End Sub
    Private Function 内容() As 事件内容
        Return New 事件内容(编号, JsonConvert.SerializeObject(关联器))
    End Function
End Class
