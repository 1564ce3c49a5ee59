' Hosts one slider option row that shows either the single-value slider 单选 or the range slider 双选,
' picked by 类型, next to a name label, an optional 默认值 check box and a border. Single-value changes
' are formatted to 小数位 decimals through ControlAttachProperty.SetValue and reported by 返回单值,
' either at once or, when 延迟 is on, only after 计时 raises 返回滚轮 with 结束滚轮. 修改 then compares against
' 原值 so the same value is not reported twice. Range changes clear 默认值 and are reported by 返回双值,
' while 隐藏 shrinks the row to a square or restores it to 总宽.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports CyvoTo
Imports FenmetraControls
Imports RalnoLio


Public Class 滑块选项
    Public Event 返回单值(ByVal 默认 As Boolean, V As Single)
    Public Event 返回双值(ByVal 默认 As Boolean, V1 As Integer, V2 As Integer)
    Public Delegate Sub WatitHandler(m As String)

    Public Enum 滑块类型
        单值 = 0
        区间 = 1
    End Enum

    ''' <summary>
    ''' Gates only 返回单值; 返回双值 is raised whatever this holds.
    ''' </summary>
    Dim _有返回 As Boolean = True
    ''' <summary>
    ''' 是否有返回值，True=有，False=无
    ''' </summary>
    Property 有返回 As Boolean
        Get
            Return _有返回
        End Get
        Set(ByVal value As Boolean)
            _有返回 = value
        End Set
    End Property

    ''' <summary>
    ''' Read in the Loaded handler to decide whether the wheel thread starts, so it must be set
    ''' before the control loads.
    ''' </summary>
    Dim _延迟 As Boolean = False
    ''' <summary>
    ''' 是否延迟，延迟指框值变化后待滚轮结束才触发返回事件
    ''' </summary>
    Property 延迟 As Boolean
        Get
            Return _延迟
        End Get
        Set(ByVal value As Boolean)
            _延迟 = value
        End Set
    End Property

    Dim 计时 As New CyvoTo.计数器
    Dim _类型 As 滑块类型 = 滑块类型.单值
    Property 类型 As 滑块类型
        Get
            Return _类型
        End Get
        Set(ByVal value As 滑块类型)
            _类型 = value
            ' Only the slider matching the type stays visible; the other is collapsed.
            Select Case value
                Case 滑块类型.单值
                    双选.Visibility = Windows.Visibility.Collapsed
                    单选.Visibility = Windows.Visibility.Visible
                Case 滑块类型.区间
                    单选.Visibility = Windows.Visibility.Collapsed
                    双选.Visibility = Windows.Visibility.Visible
            End Select
        End Set
    End Property


    ''' <summary>
    ''' 是否有默认项
    ''' </summary>
    Property 有默认 As Boolean
        Get
            ' Derived from the default column's width, so any width above 1 counts as on; the
            ' setter only ever writes 69 or 0.
            Return IIf(默认项.Width.Value > 1, True, False)
        End Get
        Set(ByVal value As Boolean)
            ' The check box is set to match, so turning the default column on also checks it.
            If value Then
                默认项.Width = New GridLength(69)
            Else
                默认项.Width = New GridLength(0)
            End If
            默认值.IsChecked = value
        End Set
    End Property

    ''' <summary>
    ''' 默认文字
    ''' </summary>
    Property 默认文字 As String
        Get
            Return 默认值.Content
        End Get
        Set(ByVal value As String)
            默认值.Content = value
        End Set
    End Property


    Dim _小数位 As Integer = 0
    ''' <summary>
    ''' 小数位
    ''' </summary>
    Property 小数位 As Integer
        Get
            Return _小数位
        End Get
        Set(ByVal value As Integer)
            _小数位 = value
        End Set
    End Property

    Dim _增值 As Single = 1.0F
    ''' <summary>
    ''' 鼠标滚轮时，按一次增值。默认=1
    ''' </summary>
    Property 增值 As Single
        Get
            Return _增值
        End Get
        Set(ByVal value As Single)
            _增值 = value
        End Set
    End Property

    ''' <summary>
    ''' 最小值
    ''' </summary>
    Property 最小值 As Double
        Get
            Return 单选.Minimum
        End Get
        Set(ByVal value As Double)
            单选.Minimum = value
            双选.Minimum = value
        End Set
    End Property

    ''' <summary>
    ''' 最大值
    ''' </summary>
    Property 最大值 As Double
        Get
            Return 单选.Maximum
        End Get
        Set(ByVal value As Double)
            单选.Maximum = value
            双选.Maximum = value
        End Set
    End Property

    ''' <summary>
    ''' Last value reported in delayed mode; the 选值 setter also updates it, so a value set in code
    ''' is not reported again when the wheel stops.
    ''' </summary>
    Dim 原值 As Double = 0
    ''' <summary>
    ''' 当前值
    ''' </summary>
    Property 选值 As Double
        Get
            Return 单选.Value
        End Get
        Set(ByVal value As Double)
            单选.Value = value
            原值 = value
        End Set
    End Property

    ''' <summary>
    ''' 起名
    ''' </summary>
    Property 起名 As String
        Get
            Return 双选.起
        End Get
        Set(ByVal value As String)
            双选.起 = value
        End Set
    End Property
    ''' <summary>
    ''' 至名
    ''' </summary>
    Property 至名 As String
        Get
            Return 双选.至
        End Get
        Set(ByVal value As String)
            双选.至 = value
        End Set
    End Property

    ''' <summary>
    ''' Both 边宽 and 边线 read and write the same BorderThickness.
    ''' </summary>
    Property 边宽 As Thickness
        Get
            Return 边框.BorderThickness
        End Get
        Set(ByVal value As Thickness)
            边框.BorderThickness = value
        End Set
    End Property
    Property 项宽 As Integer
        Get
            Return 双选.项宽
        End Get
        Set(ByVal value As Integer)
            双选.项宽 = value
        End Set
    End Property

    Private Sub 滑块选项_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        ' The range track gets the width left after the label, two item widths, 45 and the 69-wide
        ' default column, clamped at 0; e.g. width 400, label 80, 项宽 30 and 有默认 on give
        ' 400-80-60-45-69 = 146. The single slider takes the width minus the label and the default
        ' column.
        Try
            双选.SilderWidth = Math.Max(Me.Width - 名称.ActualWidth - 项宽 * 2 - 45 - IIf(有默认, 69, 0), 0)
            单选.Width = Me.Width - 名称.ActualWidth - IIf(有默认, 69, 0)
        Catch ex As Exception

        End Try
    End Sub

    Property 边色 As SolidColorBrush
        Get
            Return 边框.BorderBrush
        End Get
        Set(ByVal value As SolidColorBrush)
            边框.BorderBrush = value
        End Set
    End Property
    Property 边线 As Thickness
        Get
            Return 边框.BorderThickness
        End Get
        Set(ByVal value As Thickness)
            边框.BorderThickness = value
        End Set
    End Property


    Property 后缀 As String
        Get
            Return 单选.Tag
        End Get
        Set(value As String)
            单选.Tag = value
        End Set
    End Property

    ''' <summary>
    ''' Each wheel notch moves the value by 增值 up or down, and marking it handled keeps the wheel
    ''' from also scrolling a parent.
    ''' </summary>
    Private Sub 单选_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        单选.Value = IIf(e.Delta > 0, 单选.Value + 增值, 单选.Value - 增值)
        e.Handled = True
    End Sub


    Private Sub 单选_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        Try
            ' In delayed mode each change restarts 计时, updates the shown text and unchecks the
            ' default, but raises nothing; the event comes later from 修改.
            If 延迟 Then
                计时.初始()
                ControlAttachProperty.SetValue(单选, 数据.整数.转小数(单选.Value, 小数位))
                默认值.IsChecked = False
            Else
                ControlAttachProperty.SetValue(单选, 数据.整数.转小数(单选.Value, 小数位))
                If 有返回 Then RaiseEvent 返回单值(默认值.IsChecked, 单选.Value)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The default is unchecked first, so this event always reports False.
    ''' </summary>
    Private Sub 双选_ReValue(ByVal 小 As Integer, 大 As Integer)
        默认值.IsChecked = False
        RaiseEvent 返回双值(默认值.IsChecked, 小, 大)
    End Sub

    ''' <summary>
    ''' Reports the current check state with the current values; the single-value case respects 有返回,
    ''' and the range case does not.
    ''' </summary>
    Private Sub 默认值_Click(sender As Object, e As RoutedEventArgs)
        Select Case 类型
            Case 滑块类型.单值
                If 有返回 Then RaiseEvent 返回单值(默认值.IsChecked, 单选.Value)
            Case 滑块类型.区间
                RaiseEvent 返回双值(默认值.IsChecked, 双选.StartValue, 双选.EndValue)
        End Select
    End Sub

    ''' <summary>
    ''' The handler is always attached, but the 计时.滚轮 thread is started only when 延迟 is already
    ''' true, with 计时.名称 set to this control's Name.
    ''' </summary>
    Private Sub 滑块选项_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        AddHandler 计时.返回滚轮, AddressOf 计时_返回滚轮
        If 延迟 Then
            计时.名称 = Me.Name
            Dim 线程 As New System.Threading.Thread(AddressOf 计时.滚轮)
            线程.Start()
            线程 = Nothing
        End If
    End Sub
    ''' <summary>
    ''' 开始滚轮 is ignored. On 结束滚轮, 修改 is run through Dispatcher.Invoke so it reads the slider and
    ''' raises events on the control's UI thread, and any failure message goes to Tlog.输出.
    ''' </summary>
    Private Sub 计时_返回滚轮(T As 滚轮状态)
        Select Case T
            Case 滚轮状态.开始滚轮

            Case 滚轮状态.结束滚轮
                Try
                    Dispatcher.Invoke(New WatitHandler(AddressOf 修改), "")
                Catch ex As Exception
                    Tlog.输出(ex.Message, False)
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Raises only when the value really moved since the last report; e.g. 原值 5, wheeled to 7 and
    ''' back to 5 before stopping, raises nothing.
    ''' </summary>
    Private Sub 修改(提示 As String)
        If 原值 <> 选值 Then
            原值 = 选值
            If 有返回 Then RaiseEvent 返回单值(默认值.IsChecked, 单选.Value)
        End If

    End Sub

    ''' <summary>
    ''' 项目名称
    ''' </summary>
    Property 项目名称 As String
        Get
            ' The tooltip is rebuilt here and in the 提示 setter, joining the name and 提示 with "："
            ' only when 提示 is not empty.
            Return 名称.Content
        End Get
        Set(ByVal value As String)
            名称.Content = value
            名称.ToolTip = value & IIf(提示 = "", "", "：" & 提示)
        End Set
    End Property

    Dim _提示 As String = ""
    ''' <summary>
    ''' 项目名称后面的解释
    ''' </summary>
    Property 提示 As String
        Get
            Return _提示
        End Get
        Set(ByVal value As String)
            _提示 = value
            名称.ToolTip = 项目名称 & IIf(value = "", "", "：" & value)
        End Set
    End Property

    ''' <summary>
    ''' Must be set by the caller, because 隐藏 restores the width from it.
    ''' </summary>
    Dim _总宽 As Integer = 0
    ''' <summary>
    ''' 项目隐藏前的宽度
    ''' </summary>
    Property 总宽 As Integer
        Get
            Return _总宽
        End Get
        Set(ByVal value As Integer)
            _总宽 = value
        End Set
    End Property

    Property 项目图标 As String
        Get
            Return ControlAttachProperty.GetMIcon(名称)
        End Get
        Set(ByVal value As String)
            ControlAttachProperty.SetMIcon(名称, value)
        End Set
    End Property

    ''' <summary>
    ''' A click on the label reports this control type, its name and a single click through 返回操作.
    ''' </summary>
    Private Sub 名称_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles 名称.MouseUp
        RaiseEvent 返回操作(模板.属性控件类型.滑块选项, 项目名称, 模板.鼠标动作.单击)
    End Sub

    Public Event 返回操作(类型 As 模板.属性控件类型, 名称 As String, 操作 As 模板.鼠标动作)

    ''' <summary>
    ''' The label's ReadOnly attached flag records the collapsed state: with 可视 True the row toggles
    ''' between a square of its own height and 总宽, and with False it always collapses.
    ''' </summary>
    Public Sub 隐藏(可视 As Boolean)
        If 可视 Then
            If Not ControlAttachProperty.GetReadOnly(名称) Then
                ControlAttachProperty.SetReadOnly(名称, True)
                Me.Width = Me.Height
            Else
                ControlAttachProperty.SetReadOnly(名称, False)
                Me.Width = 总宽
            End If
        Else
            ControlAttachProperty.SetReadOnly(名称, True)
            Me.Width = Me.Height
        End If
    End Sub
End Class
