' Edits the display settings of one stroke-order grid record held in 行 and reports each change to
' the host through the 返回数据 event. 重载 copies the record into the child editors while 统一返回 is set,
' then raises one 返回数据. Each editor handler writes the changed field into 行 and reports it in one
' of two ways. Some raise 返回数据 at once, but only while 统一返回 is False. Others call 返回, which hands
' an 操作记录 to the shared 请求 QQ on a new thread; QQ's 数据执行 event, wired in Loaded, comes back
' through Dispatcher.Invoke to 延迟执行, which raises the event.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports FenmetraControls
Imports CyvoTo
Imports RalnoLio
Imports RalnoLio.模板
Imports RalnoLio.属性
Imports RalnoLio.全局
Imports QuaraLor
Imports Newtonsoft.Json

Public Class 笔顺格属性

    ''' <summary>
    ''' The record being edited. Handlers change it in place, and 返回数据 passes this same instance,
    ''' not a copy of it.
    ''' </summary>
    Public Property 行 As New 模板.笔顺()
    Public Property 已加载 As Boolean = False
    ''' <summary>
    ''' Only while this is False does 所属页面_返回数据 apply page choices.
    ''' </summary>
    Public Property 模块 As Boolean = True
    ''' <summary>
    ''' Delay handed to QQ on every 返回 call.
    ''' </summary>
    Public Property 延时 As Integer = 150
    Public Property 对象 As 模板.从属对象 = Nothing
    ''' <summary>
    ''' Set only during 重载. It stops the handlers that raise 返回数据 directly from reporting each field
    ''' as the editors are filled; the 返回 path does not check it.
    ''' </summary>
    Private 统一返回 As Boolean = False
    Public Event 返回数据(ByVal 行 As 模板.笔顺, 对 As 模板.操作对象)
    ''' <summary>
    ''' Raised by 控件关联_返回数据 with the command text and the record's 编号.
    ''' </summary>
    Public Event 返回指令(ByVal 指令 As String, ByVal 编号 As Long)

    ''' <summary>
    ''' One request object shared by every 返回 call, so each call overwrites its CZ and 延时 before
    ''' starting a thread.
    ''' </summary>
    Dim QQ As New 全局.请求
    Delegate Sub RunHandler(ByVal 数据 As String, 目标 As 模板.操作对象)

    ''' <summary>
    ''' In template mode (为模) the page and content-mode panels are hidden and the association panel
    ''' is shown; otherwise the reverse.
    ''' </summary>
    Private Sub 属性切换()
        If Me.行.为模 Then
            Me.所属页面.Visibility = Visibility.Collapsed
            Me.内容模式.Visibility = Visibility.Collapsed
            Me.关联设置.Visibility = Visibility.Visible
        Else
            Me.所属页面.Visibility = Visibility.Visible
            Me.内容模式.Visibility = Visibility.Visible
            Me.关联设置.Visibility = Visibility.Collapsed
        End If
    End Sub


    Public Sub 重载()
        属性切换()
        统一返回 = True
        文字.默认 = 提取文字()

        文字_返回数据(3, 文字.默认)
        所属页面.默认 = 所属页()
        内容模式.默认 = IIf(行.扩展.模式 = 模板.页码扩展.内容模式.统一, 0, IIf(行.扩展.模式 = 模板.页码扩展.内容模式.独自, 1, 2))
        位置.参数 = 行.坐标.ToString
        行列.默认 = CInt(行.行式)
        行列.参数 = 行.行数 & "," & 行.列数
        单元尺寸.参数 = 行.尺寸.ToString
        文字字号.默认 = 行.字号
        单元间距.默认 = 行.间距
        外框粗细.边宽 = 行.外框
        外框间距.边宽 = 行.框距
        边框粗细.边宽 = 行.边框
        默认底格.默认 = RalnoLio.变换.底格编号(行.底格.Name)
        外框透明.默认 = 行.外框透明度
        线框透明.默认 = 行.线框透明度
        文字透明.默认 = 行.文字透明度
        底格透明.默认 = 行.底格透明度
        底格背景.默认 = CInt((行.单元背景.Color.A / 255) * 100)
        表格旋转.默认 = 行.角度
        例字颜色.选色 = 行.例字颜色
        描字颜色.选色 = 行.文字颜色
        底格颜色.选色 = 行.底格颜色
        底背颜色.选色 = CyvoTo.颜色.笔刷(行.单元背景.Color)
        线框颜色.选色 = 行.线框颜色
        外框颜色.选色 = 行.外框颜色
        文字样式.默认 = 行.字样
        有无例字.默认 = IIf(行.例字, 0, 1)
        停靠规则.选项(属性.边界转换(行.边界))

        统一返回 = False
        ' One notification for the whole record, after the flag is cleared.
        RaiseEvent 返回数据(Me.行, 操作对象.部件)
    End Sub

    ''' <summary>
    ''' Returns the option index for the page scope, and may also correct 扩展.类型. A 该页 record whose
    ''' stored page is not the current page becomes 其他页 (5), and a 其他页 record that is on the current
    ''' page becomes 该页 (0). For example, 该页 = 3 while on page 3 gives 0.
    ''' </summary>
    Private Function 所属页() As Integer
        Dim I As Integer = 0
        Select Case 行.扩展.类型
            Case 页码扩展.扩展类型.该页
                If 行.扩展.该页 = 行.扩展.总页.当前 Then
                    I = 0
                Else
                    行.扩展.类型 = 页码扩展.扩展类型.其他页
                    I = 5
                End If
            Case 页码扩展.扩展类型.所有页
                I = 1
            Case 页码扩展.扩展类型.奇数页
                I = 2
            Case 页码扩展.扩展类型.偶数页
                I = 3
            Case 页码扩展.扩展类型.自定页
                I = 4
            Case 页码扩展.扩展类型.其他页
                If 行.扩展.该页 = 行.扩展.总页.当前 Then
                    行.扩展.类型 = 页码扩展.扩展类型.该页
                    I = 0
                Else
                    I = 5
                End If
            Case Else
                I = 0
        End Select
        Return I
    End Function

    ''' <summary>
    ''' In 独自 mode the text comes from the supplement entry for the current page, or "" when that
    ''' page has none. Other modes use the shared 单字.
    ''' </summary>
    Private Function 提取文字() As String
        Dim S As String = ""
        If Me.行.扩展.模式 = 页码扩展.内容模式.独自 Then
            Dim Y As Integer = 行.扩展.补充.FindIndex(Function(x) x.页码 = 行.扩展.总页.当前)
            If Y >= 0 Then
                S = 行.扩展.补充(Y).文字
            End If
        Else
            S = 行.单字
        End If
        Return S
    End Function

    '###############################【打印属性】###############################

    '打印属性------------------------------------------------------------------

    Private Sub 单元尺寸_返回三维(值 As 维度.三维)
        行.尺寸 = New Size(值.X, 值.Y)
        返回("单元尺寸_返回三维", 操作对象.透明)
    End Sub


    '打印属性-----------------------------------------------------------------
    Private Sub 位置_返回三维(值 As 维度.三维)
        行.坐标 = New Point(值.X, 值.Y)
        ' For templates, the boundary value is recalculated from the new position and size.
        If 行.为模 Then 行.边界.值 = 属性.边界值(Me, 行.坐标, 行.尺寸, 10, "修坐标")
        返回("位置_返回三维", 操作对象.透明)
    End Sub


    ''' <summary>
    ''' The parameters hide the 行 property here, so 行 is the Single argument. The result is text
    ''' such as "3,4".
    ''' </summary>
    Public Sub 设置行列(ByVal 行 As Single, ByVal 列 As Single)
        Me.行列.参数 = 行 & "," & 列
    End Sub

    ''' <summary>
    ''' Z = 0 selects 递加 rows, and any other Z selects 叠加. 补位 is rows times columns, so 3 × 4 gives
    ''' 12.
    ''' </summary>
    Private Sub 行列_返回二维(值 As 维度.三维)
        行.行式 = IIf((值.Z = 0), 模板.笔顺行式.递加, 模板.笔顺行式.叠加)
        行.行数 = 值.X
        行.列数 = 值.Y
        行.补位 = 值.X * 值.Y
        返回("行列_返回二维", 操作对象.透明)
    End Sub

    Private Sub 有无例字_返回选择(数据 As 项目选择.返回数据)

    End Sub

    Private Sub 文字字体_返回数据(类型 As 加载文件.返回类型, 数据 As String)
        ' Only shows a notice; the record is not changed.
        Msg.Warning("当前字体的笔顺库正在联系官方授权,请耐心等待", 200, Nothing, 14)
    End Sub

    Private Sub 文字样式_返回选择(数据 As 项目选择.返回数据)

    End Sub

    Private Sub 文字样式_返回指令(指令 As String)
        Select Case 指令
            Case "描红字" : Me.行.字样 = 实心字样.描红字
            Case "笔势字" : Me.行.字样 = 实心字样.笔势字
            Case Else : Me.行.字样 = 实心字样.无
        End Select
        返回("", 操作对象.样式)
    End Sub

    Private Sub 文字_返回数据(类型 As 加载文件.返回类型, 数据 As String)
        ' Keeps only the first character after trimming. The appended space makes empty input give
        ' " " rather than fail, so "  永字" gives "永".
        Dim C As String = Left(数据.Trim & " ", 1)
        Select Case 类型
            Case 加载文件.返回类型.文本
                ' In 独自 mode, each call appends a new supplement entry for the current page, with
                ' its card filled from the lookup.
                If Me.行.扩展.模式 = 页码扩展.内容模式.独自 Then
                    Dim M As New 模板.页码扩展.补充页
                    M.页码 = 行.扩展.总页.当前
                    M.文字 = C
                    M.文字转字卡()
                    Dim Y As Card = New Dbconn().GetLite("笔顺格属性:::::文字返回数据", C, -1, 0, 2)
                    M.字卡赋值(Y, 0)
                    行.扩展.追加(M)
                    If 统一返回 = False Then RaiseEvent 返回数据(Me.行, 操作对象.文字)
                Else
                    ' In the other modes the lookup runs, and its strokes are copied, only when
                    ' the character actually changes.
                    If Me.行.单字 <> C Then '笔顺格
                        Me.行.单字 = C
                        Dim Y As HanYin
                        Y = New Dbconn().GetLite("笔顺格属性>>>>>>>>文字返回数据", C, -1, 0, 2)

                        Me.行.笔划 = Y.笔顺
                        Me.行.笔势 = Y.笔势
                        If 统一返回 = False Then RaiseEvent 返回数据(Me.行, 操作对象.文字)
                    End If
                End If
        End Select
    End Sub

    Private Sub 笔顺样式_返回选择(数据 As 项目选择.返回数据)
        Select Case 数据.单选
            Case 0 : 行.形态 = 模板.笔画形态.递加
            Case Else : 行.形态 = 模板.笔画形态.描笔
        End Select
        ' Option 0 is 递加, and any other option is 描笔.
        If 统一返回 = False Then RaiseEvent 返回数据(Me.行, 操作对象.样式)
    End Sub

    Private Sub 叠加样式_返回选择(数据 As 项目选择.返回数据)
        Select Case 数据.单选
            Case 0 : 行.叠加 = 模板.叠加形态.空白
            Case 1 : 行.叠加 = 模板.叠加形态.追加
            Case Else : 行.叠加 = 模板.叠加形态.重复
        End Select
        返回("叠加样式_返回选择", 操作对象.样式)
    End Sub

    Private Sub 边框粗细_返回边框(ByVal 四 As Thickness)
        行.边框 = 四
        返回("边框粗细_返回边框", 操作对象.透明)
    End Sub

    Private Sub 外框粗细_返回边框(ByVal 四 As Thickness)
        行.外框 = 四
        返回("外框粗细_返回边框", 操作对象.透明)
    End Sub

    Private Sub 外框间距_返回边框(ByVal 四 As Thickness)
        行.框距 = 四
        返回("外框间距_返回边框", 操作对象.透明)
    End Sub

    Private Sub 文字字号_返回数据(类型 As 加载文件.返回类型, 数据 As String)
        Select Case 类型
            Case 加载文件.返回类型.文本
                行.字号 = 替换.转数字(数据)
                If 统一返回 = False Then RaiseEvent 返回数据(Me.行, 操作对象.样式)
        End Select
    End Sub

    Private Sub 单元间距_返回数据(类型 As 加载文件.返回类型, 数据 As String)
        Select Case 类型
            Case 加载文件.返回类型.文本
                行.间距 = 替换.转数字(数据)
                返回("单元间距_返回数据", 操作对象.透明)
        End Select
    End Sub

    Private Sub 表格行距_返回数据(类型 As 加载文件.返回类型, 数据 As String)
        Select Case 类型
            Case 加载文件.返回类型.文本
                行.行距 = 替换.转数字(数据)
                返回("表格行距_返回数据", 操作对象.透明)
        End Select
    End Sub


    Private Sub 默认底格_返回选择(数据 As 项目选择.返回数据)

    End Sub

    Private Sub 默认底格_返回指令(指令 As String)
        Select Case 指令
            ' Opens a modal picker whose commands come back through 接收指令. The early Return skips
            ' the 返回 below, because the picker reports for itself.
            Case "更多"
                指令 = "更多底格"
                Dim Y As New DigeSel With {.版本 = 软件版本.汉字频道}
                AddHandler Y.返回指令, AddressOf 接收指令
                Y.ShowDialog()
                Return
            Case "米字格"
                行.底格 = New DLineS With {.Name = "米字格"}
            Case "田字格"
                行.底格 = New DLineS With {.Name = "田字格"}
            Case "回字格"
                行.底格 = New DLineS With {.Name = "回字格"}
            Case "拼音格"
                行.底格 = New DLineS With {.Name = "拼音格"}
            ' Several labels map to differently named grids: 四线 gives 两线三格, 圆格 gives 方圆格, 线格 gives
            ' 横格, and 线条 gives 横线. An unknown label leaves 底格 unchanged but still reports.
            Case "四线"
                行.底格 = New DLineS With {.Name = "两线三格"}
            Case "圆格"
                行.底格 = New DLineS With {.Name = "方圆格"}
            Case "方格"
                行.底格 = New DLineS With {.Name = "方格"}
            Case "横格"
                行.底格 = New DLineS With {.Name = "横格"}
            Case "线格"
                行.底格 = New DLineS With {.Name = "横格"}
            Case "线条"
                行.底格 = New DLineS With {.Name = "横线"}
            Case "横线"
                行.底格 = New DLineS With {.Name = "横线"}
            Case "纵线"
                行.底格 = New DLineS With {.Name = "纵线"}
        End Select
        返回("默认底格_返回指令", 操作对象.透明)
    End Sub

    ''' <summary>
    ''' Handles commands from the grid picker and from the designer. The designer is wired back to
    ''' this same method, so it can chain further commands.
    ''' </summary>
    Private Sub 接收指令(ByVal 指令 As 模板.单元事件, ByVal 内容 As 模板.事件内容)

        Select Case 指令
            Case 模板.单元事件.底格设计器
                Dim Y As New 底格设计器
                AddHandler Y.返回指令, AddressOf 接收指令
                Y.关闭 = 模板.窗口关闭.隐藏

                Y.ShowDialog()
            Case 模板.单元事件.更多底格
                ' The payload is a JSON-serialized 模板.行, and only its 底格 is taken.
                Dim R As 模板.行 = JsonConvert.DeserializeObject(Of 模板.行)(内容.信息)
                行.底格 = R.底格
                返回("接收指令", 操作对象.透明)
            Case 模板.单元事件.选择底格
                行.底格.Name = 内容.信息
                返回("接收指令", 操作对象.透明)
        End Select
    End Sub

    Private Sub 例字颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        行.例字颜色 = New SolidColorBrush(色.色彩)
        If 统一返回 = False Then RaiseEvent 返回数据(Me.行, 操作对象.样式)
    End Sub

    Private Sub 描字颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        行.文字颜色 = New SolidColorBrush(色.色彩)
        If 统一返回 = False Then RaiseEvent 返回数据(Me.行, 操作对象.样式)
    End Sub

    Private Sub 底格颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        行.底格颜色 = New SolidColorBrush(色.色彩)
        返回("底格颜色_返回颜色", 操作对象.透明)
    End Sub

    Private Sub 底背透明_返回颜色(色 As CyvoTo.颜色.色彩)
        行.单元背景 = 颜色.笔刷(CInt(行.单元背景.Color.A / 255 * 100), 色.色彩)
        If 统一返回 = False Then RaiseEvent 返回数据(Me.行, 操作对象.透明)
        返回("接收指令", 操作对象.透明)
    End Sub

    Private Sub 线框颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        行.线框颜色 = New SolidColorBrush(色.色彩)
        返回("线框颜色_返回颜色", 操作对象.透明)
    End Sub

    Private Sub 外框颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        行.外框颜色 = New SolidColorBrush(色.色彩)
        返回("外框颜色_返回颜色", 操作对象.透明)
    End Sub

    Private Sub 底字颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        行.底字颜色 = New SolidColorBrush(色.色彩)
        返回("底字颜色_返回颜色", 操作对象.透明)
    End Sub

    ''' <summary>
    ''' V is the opacity percentage, the same scale 重载 derives from the alpha channel, applied to
    ''' the existing colour.
    ''' </summary>
    Private Sub 底格背景_返回单值(M As Boolean, V As Single)
        行.单元背景 = 颜色.笔刷(CInt(V), 行.单元背景.Color)
        返回("底格背景_返回单值", 操作对象.透明)
    End Sub

    Private Sub 所属页面_返回数据(类型 As String, 数据 As String)
        If 模块 = False Then
            Select Case 类型
                ' An unrecognised label leaves the type as it is, but the current page and the
                ' page spec in 数据 are still stored.
                Case "当前页" : 行.扩展.类型 = 页码扩展.扩展类型.该页
                Case "其他页" : 行.扩展.类型 = 页码扩展.扩展类型.其他页
                Case "所有页" : 行.扩展.类型 = 页码扩展.扩展类型.所有页
                Case "奇数页" : 行.扩展.类型 = 页码扩展.扩展类型.奇数页
                Case "偶数页" : 行.扩展.类型 = 页码扩展.扩展类型.偶数页
                Case "自定页" : 行.扩展.类型 = 页码扩展.扩展类型.自定页
            End Select
            行.扩展.该页 = 行.扩展.总页.当前
            行.扩展.页码 = 数据
            返回("所属页面_返回数据", 操作对象.透明)
        End If
    End Sub

    Private Sub 内容模式_返回选择(数据 As 项目选择.返回数据)

    End Sub

    Private Sub 内容模式_返回指令(指令 As String)
        Select Case 指令
            Case "统一模式" : Me.行.扩展.模式 = 页码扩展.内容模式.统一
            Case "独自模式" : Me.行.扩展.模式 = 页码扩展.内容模式.独自
        End Select
        文字.默认 = 提取文字()

        文字_返回数据(加载文件.返回类型.文本, 文字.默认)

        返回("内容模式_返回指令", 操作对象.透明)
    End Sub

    Private Sub 笔顺格属性_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        文字.Width = Me.ActualWidth
    End Sub

    Private Sub 外框透明_返回数据(类型 As String, 数据 As String)
        行.外框透明度 = 替换.转数字(数据)
        返回("外框透明_返回数据", 操作对象.透明)
    End Sub

    Private Sub 线框透明_返回数据(类型 As String, 数据 As String)
        行.线框透明度 = 替换.转数字(数据)
        返回("线框透明_返回数据", 操作对象.透明)
    End Sub

    Private Sub 文字透明_返回数据(类型 As String, 数据 As String)
        行.文字透明度 = 替换.转数字(数据)
        If 统一返回 = False Then RaiseEvent 返回数据(Me.行, 操作对象.样式)
    End Sub

    Private Sub 底字透明_返回数据(类型 As String, 数据 As String)
        行.底字透明度 = 替换.转数字(数据)
        返回("底字透明_返回数据", 操作对象.透明)
    End Sub

    Private Sub 底格透明_返回数据(类型 As String, 数据 As String)
        行.底格透明度 = 替换.转数字(数据)
        返回("底格透明_返回数据", 操作对象.透明)
    End Sub

    Private Sub 表格旋转_返回数据(类型 As String, 数据 As String)
        行.角度 = 替换.转数字(数据)
        If 统一返回 = False Then RaiseEvent 返回数据(Me.行, 操作对象.结构)
    End Sub

    Private Sub 横向校正_返回数据(类型 As String, 数据 As String)
        行.位移 = New Thickness(替换.转数字(数据) / 行.尺寸.Width, 行.位移.Top, (替换.转数字(数据) * -1) / 行.尺寸.Width, 行.位移.Bottom)
        返回("横向校正_返回数据", 操作对象.透明)
    End Sub

    Private Sub 纵向矫正_返回数据(类型 As String, 数据 As String)
        行.位移 = New Thickness(行.位移.Left, 替换.转数字(数据) / 行.尺寸.Height, 行.位移.Right, (替换.转数字(数据) * -1) / 行.尺寸.Height)
        返回("纵向矫正_返回数据", 操作对象.透明)
    End Sub

    Private Sub 有无例字_返回指令(指令 As String)
        Select Case 指令
            ' Any command other than 有例字 turns the example character off.
            Case "有例字"
                行.例字 = True
            Case Else
                行.例字 = False
        End Select
        返回("", 操作对象.样式)
    End Sub

    Private Sub 笔顺样式_返回指令(指令 As String)
        Select Case 指令
            Case "递加" : Me.行.形态 = 模板.笔画形态.递加
            Case Else : Me.行.形态 = 模板.笔画形态.描笔
        End Select
        If 统一返回 = False Then RaiseEvent 返回数据(Me.行, 操作对象.样式)
    End Sub

    Private Sub 叠加样式_返回指令(指令 As String)
        Select Case 指令
            Case "空白" : Me.行.叠加 = 模板.叠加形态.空白
            Case "追加" : Me.行.叠加 = 模板.叠加形态.追加
            ' 前加 maps to 前空, an option the selection handler above does not offer.
            Case "前加" : Me.行.叠加 = 模板.叠加形态.前空
            Case Else : Me.行.叠加 = 模板.叠加形态.重复
        End Select
        If 统一返回 = False Then RaiseEvent 返回数据(Me.行, 操作对象.样式)
    End Sub


    Private Sub 笔顺格属性_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        属性切换()
    End Sub

    Private Sub 控件关联_返回数据(类型 As 加载文件.返回类型, 数据 As String)
        Select Case 类型
            Case 加载文件.返回类型.指令
                Select Case 数据
                    Case "添加关联"
                        RaiseEvent 返回指令("添加关联", 行.编号)
                    ' Accepted, but does nothing.
                    Case "控件关联"
                End Select
        End Select
    End Sub

    Private Sub 停靠规则_返回选择(数据 As 项目选择.返回数据)
        行.边界.左 = 替换.数字在序列(0, 数据.多选)
        行.边界.上 = 替换.数字在序列(1, 数据.多选)
        行.边界.右 = 替换.数字在序列(2, 数据.多选)
        行.边界.下 = 替换.数字在序列(3, 数据.多选)
        返回("停靠规则_返回选择", 操作对象.透明)
    End Sub

    Private Sub 停靠规则_返回指令(指令 As String)

    End Sub


    Private Sub 留白占位_返回选择(数据 As 项目选择.返回数据)

    End Sub

    Private Sub 留白占位_返回指令(指令 As String)
        Select Case 指令
            Case "占位" : Me.行.留白 = 模板.留白状态.占位
            Case "留白" : Me.行.留白 = 模板.留白状态.显示
            Case Else : Me.行.留白 = 模板.留白状态.隐藏
        End Select
        ' Reports directly, without checking 统一返回.
        RaiseEvent 返回数据(行, 操作对象.部件)
    End Sub


    Private Sub 底格背景_返回数据(类型 As String, 数据 As String)
        ' The text is read as the background opacity percentage.
        Dim Y As Integer = 替换.转数字(数据)
        Me.行.单元背景 = 颜色.笔刷(Y, Me.行.单元背景.Color)
        返回("底格背景_返回数据", 操作对象.透明)
    End Sub


    ''' <summary>
    ''' Packs the change source name, record number and target into an 操作记录 and starts QQ.执行 on a
    ''' new thread. The host hears about it later through QQ's 数据执行, not during this call.
    ''' </summary>
    Private Sub 返回(ByVal 数据 As String, Optional 目标 As 模板.操作对象 = 操作对象.部件)
        Dim X As New 操作记录
        X.操作 = "笔顺格属性返回"
        X.编号 = 行.编号
        X.数据 = 数据
        X.目标 = 目标
        QQ.CZ = X
        QQ.延时 = 延时
        Dim W1 As New Thread(AddressOf QQ.执行)
        W1.Start()
    End Sub


    Private Sub QQ_数据执行(可以 As Boolean, 数据 As String, 目标 As 模板.操作对象)
        If 可以 = True Then
            Dim U As New RunHandler(AddressOf 延迟执行)
            ' Invoke runs 延迟执行 on the UI thread and blocks the worker until it finishes. The
            ' keyboard state and the event handlers both need the UI thread.
            Me.Dispatcher.Invoke(U, 数据, 目标)
        End If
    End Sub


    Private Sub 延迟执行(ByVal 数据 As String, 目标 As 模板.操作对象)
        Try
            ' While Left Alt or either Shift key is held, the delayed report is dropped.
            If Keyboard.IsKeyDown(Key.LeftAlt) = False And Keyboard.IsKeyDown(Key.LeftShift) = False And Keyboard.IsKeyDown(Key.RightShift) = False Then
                RaiseEvent 返回数据(行, 目标)
            End If
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub


    Private Sub 笔顺格属性_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Removing first means a repeated Loaded does not attach the handler twice and report each
        ' change twice.
        RemoveHandler QQ.数据执行, AddressOf QQ_数据执行
        AddHandler QQ.数据执行, AddressOf QQ_数据执行
    End Sub
End Class
