' A labelled input control pairs a 选择组 option list (选择项) with a text box (输入区) and reports what
' the user picks or types through 返回数据. Most list, label and layout properties pass straight to
' 选择项 and then re-apply it with 重载 or 设置. Each text edit is submitted to a 全局.请求 (BD). Its 可否执行
' answer, together with the 返回 flag that only user key, mouse or wheel actions set, decides
' whether 延迟执行 clamps the text and reports it. 提示, 枚举 and 来源 are read by other setters, so assign
' them before 项目名称, 待选项 and 默认 respectively.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports CyvoTo
Imports FenmetraControls
Imports RalnoLio

Partial Public Class 预设输入
    Inherits UserControl
    ''' <summary>
    ''' Chooses how the mouse wheel steps the number and how 延迟执行 clamps it; 双向 is stepped like 数字
    ''' but never clamped.
    ''' </summary>
    Public Property 输入类型 As 数据.输入类型 = 数据.输入类型.数字
    ''' <summary>
    ''' Upper clamp for 数字 and 可负. 极小值 is used only by 可负, because 数字 clamps at 0 instead.
    ''' </summary>
    Public Property 极大值 As Integer = 100
    Public Property 极小值 As Integer = -100
    Public Property 有默认 As Boolean = False
    ''' <summary>
    ''' Passed to 变换.字符串转列表 when 待选项 is set, so it must already hold its final value by then.
    ''' </summary>
    Public Property 枚举 As 枚举 = 枚举.待定
    Public Property 类型 As 选择组.选择类型
        Get
            Return 选择项.类型
        End Get
        Set(value As 选择组.选择类型)
            选择项.类型 = value
            ' In list mode the border and the rightmost column are removed and the input field
            ' moves into column 1. Any other type restores the border, the Auto column and column
            ' 2, and always makes the field visible again.
            If value = 选择组.选择类型.列表 Then
                输入区.BorderThickness = New Thickness(0)
                Grid.SetColumn(输入域, 1)
                最右.Width = New GridLength(0)
                输入域.HorizontalAlignment = HorizontalAlignment.Left
            Else
                输入域.Visibility = Visibility.Visible
                输入区.BorderThickness = New Thickness(1)
                最右.Width = GridLength.Auto
                Grid.SetColumn(输入域, 2)
            End If
            选择项.重载()
        End Set
    End Property
    ''' <summary>
    ''' The first argument is a selected item's Val, the selection string, 选择项.未项, or -1 when the
    ''' list is empty. The second argument is always the current text.
    ''' </summary>
    Public Event 返回数据(ByVal 类型 As String, ByVal 数据 As String)
    Public Property 项目名称() As String
        Get
            Return 名称.Content
        End Get
        Set(ByVal value As String)
            名称.Content = value
            名称.ToolTip = value & IIf(提示 = "", "", "：" & 提示)
            选择项.组名 = value
        End Set
    End Property
    ''' <summary>
    ''' Read only inside the 项目名称 setter, so a hint assigned afterwards never reaches the tooltip.
    ''' </summary>
    Public Property 提示 As String = ""
    Public Property 后缀 As String
        Get
            Return 输入后缀.Text
        End Get
        Set(ByVal value As String)
            输入后缀.Text = value
        End Set
    End Property
    Public Property 待选项() As String
        Get
            Return 替换.列表转字符串(选择项.列表)
        End Get
        Set(ByVal value As String)
            选择项.列表 = 变换.字符串转列表(value, 枚举, ",")
            选择项.重载()
        End Set
    End Property
    ''' <summary>
    ''' Uses the first selected index. The last item stands for free input, so its value is the
    ''' text. Any exception, such as a missing selection, also falls back to the text.
    ''' </summary>
    Public ReadOnly Property 已选项() As String
        Get
            Try
                Dim n As Integer = 选择项.选项(0)
                If n = 选择项.列表.Count - 1 Then
                    Return 输入区.Text
                Else
                    Return 选择项.列表(n).Val
                End If
            Catch ex As Exception
                Return 输入区.Text
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Sets the text as a program action: it clears 返回 so that the resulting TextChanged is not
    ''' reported back.
    ''' </summary>
    Public Property 赋值() As String
        Get
            Return 输入区.Text
        End Get
        Set(ByVal value As String)
            输入区.Text = value
            返回 = False
        End Set
    End Property
    ''' <summary>
    ''' When non-empty, this value replaces the text on Loaded.
    ''' </summary>
    Public Property 参数 As String = ""
    Public Property 输入() As String
        Get
            Return 输入区.Text
        End Get
        Set(ByVal value As String)
            Try
                输入区.Text = value
            Catch ex As Exception
            End Try
        End Set
    End Property
    Public Property 来源 As String = ""
    ''' <summary>
    ''' Copies 来源 into 选择项 before converting and reselecting, so 来源 has to be set first.
    ''' </summary>
    Public Property 默认 As String
        Get
            Return 替换.短整转字符串(选择项.默认)
        End Get
        Set(value As String)
            选择项.来源 = 来源
            选择项.默认 = 替换.字符串转短整(value)
            选择项.重选()
            输入区.Text = value
        End Set
    End Property
    Public Property 倒角() As Integer
        Get
            Return 选择项.倒角
        End Get
        Set(ByVal value As Integer)
            选择项.倒角 = value
            选择项.设置()
        End Set
    End Property
    Public Property 背色 As SolidColorBrush
        Get
            Return 名称.Background
        End Get
        Set(value As SolidColorBrush)
            名称.Background = value
        End Set
    End Property
    Public Property 字色 As SolidColorBrush
        Get
            Return 名称.Foreground
        End Get
        Set(value As SolidColorBrush)
            名称.Foreground = value
        End Set
    End Property
    Public Property 标号() As Integer
        Get
            Return 选择项.标号
        End Get
        Set(ByVal value As Integer)
            选择项.标号 = value
            选择项.设置()
        End Set
    End Property
    Public Property 标距() As Thickness
        Get
            Return 选择项.标距
        End Get
        Set(ByVal value As Thickness)
            选择项.标距 = value
            选择项.设置()
        End Set
    End Property
    Public Property 高度() As Integer
        Get
            Return 选择项.高度
        End Get
        Set(ByVal value As Integer)
            选择项.高度 = value
            选择项.设置()
        End Set
    End Property
    ''' <summary>
    ''' 121 is the marker width: only while 宽度 equals it does 输入宽度 stretch the text box to fill the
    ''' row.
    ''' </summary>
    Private _宽度 As Integer = 121
    Public Property 宽度() As Integer
        Get
            Return _宽度
        End Get
        Set(ByVal value As Integer)
            _宽度 = value
            输入宽度(121)
        End Set
    End Property
    Public Property 公差() As Integer
        Get
            Return 选择项.公差
        End Get
        Set(ByVal value As Integer)
            选择项.公差 = value
        End Set
    End Property
    Private Sub 输入_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        返回 = True
        ' For 数字 and 双向, scrolling down only decrements while n > 0. Text "0" therefore stays 0,
        ' and "-3" stays -3. 可负 always steps by one in either direction.
        Select Case 输入类型
            Case 数据.输入类型.数字
                Dim n As Integer = 替换.转数字(输入区.Text)
                输入区.Text = IIf(e.Delta > 0, n + 1, IIf(n > 0, n - 1, n))
            Case 数据.输入类型.可负
                Dim n As Integer = 替换.转数字(输入区.Text)
                输入区.Text = IIf(e.Delta > 0, n + 1, n - 1)
            Case 数据.输入类型.双向
                Dim n As Integer = 替换.转数字(输入区.Text)
                输入区.Text = IIf(e.Delta > 0, n + 1, IIf(n > 0, n - 1, n))
        End Select
        ' Marks the wheel event as handled so it is not passed on to the elements around the
        ' control.
        e.Handled = True
    End Sub
    Public Property 边色 As SolidColorBrush
        Get
            Return 边框.BorderBrush
        End Get
        Set(value As SolidColorBrush)
            边框.BorderBrush = value
        End Set
    End Property
    Public Property 边线 As Thickness
        Get
            Return 边框.BorderThickness
        End Get
        Set(value As Thickness)
            边框.BorderThickness = value
        End Set
    End Property
    '选择输入框组所选项的变化，若发生变化，则触发值修改
    Private Sub 选择项_重新选择() Handles 选择项.重新选择
        Trace.WriteLine("选择项_重新选择")
        Dim n As Integer = 选择项.选项(0)
        ' Reports the Val of the first selected item. The text is sent along unchanged.
        RaiseEvent 返回数据(选择项.列表(n).Val, 输入区.Text)
    End Sub
    '框组初始化
    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Removing the handler first keeps a single subscription when Loaded fires more than once.
        RemoveHandler BD.可否执行, AddressOf BD_可否执行
        AddHandler BD.可否执行, AddressOf BD_可否执行
        If 类型 = 选择组.选择类型.列表 Then
            输入域.Width = 1
        End If
        返回 = False
        输入区.Text = IIf(参数 = "", 输入, 参数)
    End Sub
    ''' <summary>
    ''' True only after a user key-up, left click or wheel turn. Programmatic writes through 赋值 and
    ''' Loaded clear it, so those text changes stay silent.
    ''' </summary>
    Private 返回 As Boolean = True
    ''' <summary>
    ''' Every text change builds an 输入修改 record and submits it to BD with 延时 200. Reporting happens
    ''' only later, through BD_可否执行.
    ''' </summary>
    Private Sub 输入区_TextChanged(sender As Object, e As TextChangedEventArgs)
        Dim cz As New 全局.操作记录
        cz.操作 = "输入修改"
        cz.编号 = 10000
        BD.延时 = 200
        BD.CZ = cz
        BD.执行()
    End Sub
    Private BD As New 全局.请求
    Private Sub BD_可否执行(v As Boolean)
        If v AndAlso 返回 Then 延迟执行()
    End Sub
    Private Sub 延迟执行()
        Try
            '触发数据更新事件，返回通过文本框输入的新数据
            '当框组内无选项时，返回文本框数据
            If 选择项.列表.Count <= 0 Then
                ' The Integer -1 is passed where a String is expected and arrives as "-1".
                RaiseEvent 返回数据(-1, 输入区.Text)
                Exit Sub
            End If
            '仅当选择最后哪一项时，返回文本框输入的数据
            If 选择项.首项 = 选择项.列表.Count - 1 Then
                Try
                    Select Case 输入类型
                        Case 数据.输入类型.数字
                            ' The text is compared numerically with the bounds. If the text is not
                            ' numeric, the comparison throws, the catch skips clamping, and the
                            ' text is still reported. Writing a clamped value changes the text,
                            ' which starts a new request.
                            If 输入区.Text > 极大值 Then 输入区.Text = 极大值
                            If 输入区.Text < 0 Then 输入区.Text = 0
                        Case 数据.输入类型.可负
                            If 输入区.Text > 极大值 Then 输入区.Text = 极大值
                            If 输入区.Text < 极小值 Then 输入区.Text = 极小值
                    End Select
                Catch ex As Exception
                End Try
                RaiseEvent 返回数据(选择项.未项, 输入区.Text)
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub 名称_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles 名称.MouseUp
        RaiseEvent 返回操作(模板.属性控件类型.预设输入, 项目名称, 模板.鼠标动作.点击)
    End Sub
    Public Event 返回操作(类型 As 模板.属性控件类型, 名称 As String, 操作 As 模板.鼠标动作)
    Private Sub 预设输入_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        Try
            ' Example: ActualWidth 300 with a label 80 wide gives 选择项 220 and an input width of
            ' 220 − 20 − 12 = 188.
            If 类型 = 选择组.选择类型.列表 Then
                选择项.Width = Me.ActualWidth - 名称.ActualWidth
                输入域.Width = 选择项.Width - 20 - 12
                输入区.Width = 选择项.Width - 20 - 12
            Else
                输入宽度()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub 输入宽度(Optional ByVal v As Integer = 121, Optional ByVal 留白 As Integer = 0)
        ' For any other 宽度 this does nothing, leaving 输入区.Width as it was.
        If 宽度 = v Then
            Try
                输入区.Width = Me.ActualWidth - 名称.ActualWidth - 留白
            Catch ex As Exception
                输入区.Width = 宽度
            End Try
        End If
    End Sub
    Private Sub 选择项_返回选择(s As String) Handles 选择项.返回选择
        Select Case s
            ' These two selections open the input field to the group width minus 32, or to 360 if
            ' that fails. Every other selection shrinks it to 1 so that only the list shows.
            Case "自定页", "自定义"
                Try
                    输入域.Width = 选择项.Width - 20 - 12
                    输入区.Width = 输入区.ActualWidth
                Catch ex As Exception
                    输入域.Width = 360
                    输入区.Width = 输入区.ActualWidth
                End Try
            Case Else
                输入域.Width = 1
        End Select
        RaiseEvent 返回数据(s, 输入区.Text)
    End Sub
    Private Sub 输入区_PreviewKeyUp(sender As Object, e As KeyEventArgs) Handles 输入区.PreviewKeyUp
        返回 = True
    End Sub
    Private Sub 输入区_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles 输入区.PreviewMouseLeftButtonUp
        返回 = True
    End Sub
End Class
