' A WPF input row built from a label, a text box, a command button and a default-value checkbox,
' reporting every result through the one 返回数据 event tagged with a 返回返回类型. Button commands are
' turned into font choices, a stroke or image file, vector, clear or pass-through commands. A font
' choice updates the shared 字形 object, shows its name in the box and sends 字形 as JSON. Typing,
' wheel steps and checkbox clicks feed the same event. 有返回 decides whether a text change is
' reported: 默认, key presses and the wheel set it True, while 仅赋值 sets it False so that assigning
' text from code stays silent.
Imports CyvoTo
Imports RalnoLio
Imports System.Windows
Imports System.Windows.Controls
Imports Newtonsoft.Json

Public Class 加载文件
    Public Property 有返回 As Boolean = True
    ''' <summary>
    ''' The payload is JSON of the 字库 for fonts, a file path for images, an empty string for 矢量 and
    ''' 清除, and the command or text otherwise.
    ''' </summary>
    Public Event 返回数据(类型 As 返回类型, 数据 As String)
    ''' <summary>
    ''' This tag is used by TextChanged and the checkbox click. With the default 字体, typed text is
    ''' never reported.
    ''' </summary>
    Public Property 类型 As 返回类型 = 返回类型.字体
    Enum 返回类型
        字体
        图片
        矢量
        文本
        指令
        清除
        笔画
        其他
    End Enum
    ''' <summary>
    ''' This picks the wheel behaviour. With the default 文本, the wheel changes nothing but is still
    ''' marked handled.
    ''' </summary>
    Public Property 输入类型 As 数据.输入类型 = 数据.输入类型.文本
    Public Property 后缀 As String
        Set(value As String)
            输入后缀.Text = value
        End Set
        Get
            Return 输入后缀.Text
        End Get
    End Property
    Private 输入区宽度 As Nullable(Of GridLength)
    Public Property 输入项 As Boolean
        Set(value As Boolean)
            ' Only a positive width is saved, so hiding twice keeps the real width. For example, a
            ' width of 120 is saved as 120 and set to 0; a second hide sees 0 and keeps 120;
            ' showing again restores 120.
            If Not value AndAlso 输入区.Width.Value > 0 Then 输入区宽度 = 输入区.Width
            输入.Visibility = IIf(value, Visibility.Visible, Visibility.Collapsed)
            If Not value Then
                输入区.Width = New GridLength(0)
            ElseIf 输入区宽度.HasValue Then
                输入区.Width = 输入区宽度.Value
            End If
        End Set
        Get
            If 输入.Visibility = Visibility.Collapsed Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    Public Property 文件夹 As String = ""
    Public Property 只读 As Boolean
        Set(value As Boolean)
            输入.IsReadOnly = value
        End Set
        Get
            Return 输入.IsReadOnly
        End Get
    End Property
    Public Property 有默认 As Boolean
        Set(value As Boolean)
            ' The column is 69 wide when shown and 0 when hidden. The getter treats anything over
            ' 1 as present. Setting this also checks or unchecks 默认值.
            If value Then
                默认项.Width = New GridLength(69)
            Else
                默认项.Width = New GridLength(0)
            End If
            默认值.IsChecked = value
        End Set
        Get
            Return IIf(默认项.Width.Value > 1, True, False)
        End Get
    End Property
    ''' <summary>
    ''' The current font state is changed in place by most font commands and replaced whole by
    ''' F_返回字库.
    ''' </summary>
    Private 字形 As New 系统字体.字库
    Public Property 默认 As String
        Set(value As String)
            有返回 = True
            输入.Text = value
        End Set
        Get
            Return 输入.Text
        End Get
    End Property
    Public Property 仅赋值 As String
        Set(value As String)
            有返回 = False
            输入.Text = value
        End Set
        Get
            Return 输入.Text
        End Get
    End Property
    Public Property 输入边距 As Thickness
        Set(value As Thickness)
            输入.Padding = value
        End Set
        Get
            Return 输入.Padding
        End Get
    End Property
    Public Property 图标 As String
        Set(value As String)
            按钮.图标 = value
        End Set
        Get
            Return 按钮.图标
        End Get
    End Property
    Public Property 文本 As String
        Set(value As String)
            按钮.文本 = value
        End Set
        Get
            Return 按钮.文本
        End Get
    End Property
    Public Property 间距 As Integer
        Set(value As Integer)
            按钮.间距 = value
        End Set
        Get
            Return 按钮.间距
        End Get
    End Property
    Public Property 留白 As Thickness
        Set(value As Thickness)
            按钮.留白 = value
        End Set
        Get
            Return 按钮.留白
        End Get
    End Property
    Public Property 圆角 As Integer
        Set(value As Integer)
            按钮.圆角 = value
        End Set
        Get
            Return 按钮.圆角
        End Get
    End Property
    Public Property 边色 As System.Windows.Media.SolidColorBrush
        Set(value As System.Windows.Media.SolidColorBrush)
            边框.BorderBrush = value
        End Set
        Get
            Return 边框.BorderBrush
        End Get
    End Property
    Public Property 边线 As Thickness
        Set(value As Thickness)
            边框.BorderThickness = value
        End Set
        Get
            Return 边框.BorderThickness
        End Get
    End Property
    ''' <summary>
    ''' Fills 字形 and shows the font name, but raises no event itself.
    ''' </summary>
    Public Property 字体 As Media.FontFamily
        Set(value As Media.FontFamily)
            字形.名称 = CyvoTo.字体.名称(value)
            字形.字体 = value
            输入.Text = 字形.名称
        End Set
        Get
            Return 字形.字体
        End Get
    End Property
    Private Sub 按钮_返回指令(指令 As String) Handles 按钮.返回指令
        ' Every font case sets 字形, writes a name into the box and raises 返回数据 with 字形 as JSON.
        Select Case 指令
            Case "手写汉字", "手写" '手写 结果返回字体 正则通配和手写
                字形.字体 = 模板.字体库.手输
                字形.名称 = CyvoTo.mFont.Name(字形.字体)
                输入.Text = 字形.名称
                RaiseEvent 返回数据(返回类型.字体, JsonConvert.SerializeObject(字形))
            Case "系统字体", "系统", "终端字库"
                ' 终端字库 (the fonts on this machine) is the 自定列表 文字属性's font rows give.
                ' The chosen font is not returned here; it arrives later through F_返回字库.
                Try
                    Dim dl = New 字体选择器
                    AddHandler dl.返回字库, AddressOf F_返回字库
                    dl.加载()
                    dl.ShowDialog()
                Catch ex As Exception
                    MsgBox(ex.Message.ToString)
                End Try
            Case "加载字体", "加载" '加载文件
                Dim 路径 As String = 文件.路径(文件夹, 文件.后缀类型.TTF)
                ' An empty path ends the handler with 字形 unchanged and nothing raised.
                If 路径 = "" Then Exit Sub
                字形.名称 = 文件.名称(路径)
                字形.字体 = 模板.字库.其他(路径)
                输入.Text = 字形.名称
                RaiseEvent 返回数据(返回类型.字体, JsonConvert.SerializeObject(字形))
            Case "默认字体", "默认" '默认
                字形.字体 = 模板.字库.默认字体
                字形.名称 = CyvoTo.mFont.Name(字形.字体)
                输入.Text = "默认字体"
                RaiseEvent 返回数据(返回类型.字体, JsonConvert.SerializeObject(字形))
            Case "拆解笔顺"
                FenmetraControls.Msg.Warning("任意字体的笔顺拆解功能暂不对外开放,请耐心等待。", 200, Nothing, 12)
            ' A stroke file is loaded through the same 字库.其他 path and reported as the 字体 type.
            Case "加载笔顺"
                Dim 路径 As String = 文件.路径(文件夹, 文件.后缀类型.BLI)
                If 路径 = "" Then Exit Sub
                字形.名称 = 文件.名称(路径)
                字形.字体 = 模板.字库.其他(路径)
                输入.Text = 字形.名称
                RaiseEvent 返回数据(返回类型.字体, JsonConvert.SerializeObject(字形))
            Case "加载图片", "加载图源"
                Dim 路径 As String = 文件.路径(文件夹, 文件.后缀类型.图片)
                If 路径 = "" Then Exit Sub
                ' Only the path is sent; 字形 is left untouched.
                RaiseEvent 返回数据(返回类型.图片, 路径)
            Case "矢量图源"
                RaiseEvent 返回数据(返回类型.矢量, "")
            Case "清除设置"
                RaiseEvent 返回数据(返回类型.清除, "")
            Case Else
                ' Any unmatched command is forwarded as it stands, tagged 指令.
                RaiseEvent 返回数据(返回类型.指令, 指令)
        End Select
    End Sub
    ''' <summary>
    ''' Receives the picker's chosen font, replaces 字形 with it and reports it as JSON.
    ''' </summary>
    Private Sub F_返回字库(F As 系统字体.字库)
        字形 = F
        输入.Text = F.名称
        RaiseEvent 返回数据(返回类型.字体, JsonConvert.SerializeObject(F))
    End Sub
    Private Sub 输入_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Empty text is skipped, so clearing the box never reports anything and leaves the
        ' checkbox alone.
        If 输入.Text = "" Then Exit Sub
        Select Case 类型
            Case 加载文件.返回类型.字体
            ' Stroke input only clears the default mark and raises nothing.
            Case 加载文件.返回类型.笔画
                默认值.IsChecked = False
            Case Else
                ' This only reports when 有返回 is True, which is when the text came from typing, the
                ' wheel or 默认 rather than 仅赋值. Any edit unchecks 默认值.
                If 有返回 Then RaiseEvent 返回数据(类型, 输入.Text)
                默认值.IsChecked = False
        End Select
    End Sub
    ''' <summary>
    ''' Steps by 1 per notch. 数字 turns 3 into 2 and leaves 0 as 0. 正数 stops at 1. 可负 has no
    ''' floor.
    ''' </summary>
    Private Sub 输入_MouseWheel(sender As Object, e As Input.MouseWheelEventArgs)
        有返回 = True
        Select Case 输入类型
            Case 数据.输入类型.数字 '数值（小于 0 按照表达式取值，大于 0 为常数）
                ' The text is first turned into an integer by 替换.转数字 before stepping.
                Dim v As Integer = 替换.转数字(输入.Text)
                输入.Text = IIf(e.Delta > 0, v + 1, IIf(v > 0, v - 1, v))
            Case 数据.输入类型.正数 '大于等于1
                Dim v As Integer = 替换.转数字(输入.Text)
                输入.Text = IIf(e.Delta > 0, v + 1, IIf(v > 1, v - 1, v))
            Case 数据.输入类型.可负 '任意数值
                Dim v As Integer = 替换.转数字(输入.Text)
                输入.Text = IIf(e.Delta > 0, v + 1, v - 1)
        End Select
        ' Marking the wheel event handled keeps it from reaching parent controls for every 输入类型.
        e.Handled = True
    End Sub
    Private Sub 默认值_Click(sender As Object, e As RoutedEventArgs)
        ' When checked, the fixed marker "默认值" is sent in place of the text, so the receiver can
        ' tell the default from a typed value.
        RaiseEvent 返回数据(类型, IIf(默认值.IsChecked, "默认值", 输入.Text))
    End Sub
    ''' <summary>
    ''' Marks the next text change as user input, so TextChanged reports it.
    ''' </summary>
    Private Sub 输入_KeyDown(sender As Object, e As Input.KeyEventArgs) Handles 输入.KeyDown
        有返回 = True
    End Sub
    Public Property 项目名称 As String
        Get
            Return CStr(名称.Content)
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
            _提示 = value
            名称.ToolTip = 项目名称 & IIf(value = "", "", "：" & value)
        End Set
    End Property
    Public Property 项目图标 As String
        Get
            Return FenmetraControls.ControlAttachProperty.GetMIcon(名称)
        End Get
        Set(value As String)
            FenmetraControls.ControlAttachProperty.SetMIcon(名称, value)
        End Set
    End Property
    Public Event 返回操作(类型 As 模板.属性控件类型, 名称 As String, 操作 As 模板.鼠标动作)
    Private Sub 输入_MouseUp(sender As Object, e As Input.MouseButtonEventArgs)
    End Sub
    Private Sub 输入_PreviewMouseRightButtonUp(sender As Object, e As Input.MouseButtonEventArgs) Handles 输入.PreviewMouseRightButtonUp
        '2024-4-12令加载控件右键不再响应一般指令
    End Sub
    Private Sub 输入_PreviewMouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs) Handles 输入.PreviewMouseLeftButtonUp
        ' Any left click in the box raises an empty 指令.
        RaiseEvent 返回数据(返回类型.指令, "")
    End Sub
End Class
