' Edits one text element of a template, 文, through a WPF property panel. 重载 copies the element's
' fields into the child editor controls. Each child's handler writes its new value back into 文 and
' calls 返回 with an 操作对象 target that names the kind of update needed. 返回 sends an operation record
' through a RalnoLio.全局.请求. On success, the request handler switches to the UI thread and raises
' 返回数据 with the whole element. 序号, 总量 and 当前页 together choose which slice of the content the text
' box edits, and 文.为模 decides which page-related controls are visible.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Partial Public Class 文字属性
    ''' <summary>
    ''' Slot of this text within the current page; it is used with 总量 and 当前页 in 重载, 文字形式_返回指令 and
    ''' 新输入_文字更改.
    ''' </summary>
    Public Property 序号 As Integer = 0
    Public Property 总量 As Integer = 1
    Public Property 已加载 As Boolean = False
    ''' <summary>
    ''' Raised only from 延迟执行, and always carries the whole 文 rather than the changed field.
    ''' </summary>
    Public Event 返回数据(元 As RalnoLio.模板.文本, 对 As RalnoLio.模板.操作对象)
    ''' <summary>
    ''' Raised only for the "添加关联" command, together with 文.编号.
    ''' </summary>
    Public Event 返回指令(指令 As String, 编号 As Long)
    ''' <summary>
    ''' With the defaults 总量 1 and 序号 0, the shared-content index 总量 * (当前页 - 1) + 序号 is 1 * (-2) +
    ''' 0 = -2 until this is set.
    ''' </summary>
    Public Property 当前页 As Integer = -1
    ''' <summary>
    ''' When True, the pattern commands fill the text box with sample text, Loaded sets 尺寸's Z to 0,
    ''' and 所属页面_返回数据 ignores every change.
    ''' </summary>
    Public Property 模块 As Boolean = True
    Public Property 文 As New RalnoLio.模板.文本
    Dim 属性库 As New List(Of RalnoLio.模板.属性控件)
    ''' <summary>
    ''' Loads every field from 文. The text shown is one slice of the content at index 总量 * (当前页 - 1)
    ''' + 序号, or at 序号 alone in supplement mode. For example, 总量 3, 当前页 2 and 序号 1 give index 4.
    ''' </summary>
    Public Sub 重载()
        ' Any exception is written to Trace, so the controls after the failing step keep their
        ' earlier values.
        Try

            属性切换()
            Dim 文字 As String = ""
            ' Supplement mode reads the per-page record from 扩展.提取; every other mode reads the
            ' shared 内容.
            Select Case 文.扩展.模式
                Case RalnoLio.模板.页码扩展.内容模式.补充
                    文字 = 文.扩展.提取.文字
                Case Else
                    文字 = 文.内容
            End Select

            ' An empty source is replaced by one space before slicing.
            If 文字 = "" Then 文字 = " "

            新输入.文字 = CyvoTo.替换.按序号提取文本(文字, If(文.扩展.模式 = RalnoLio.模板.页码扩展.内容模式.补充, 序号, 总量 * (当前页 - 1) + 序号))
            位置.参数 = 文.坐标.ToString
            间距.默认 = 文.间距.ToString
            尺寸.默认 = IIf(文.适应, 0, 1)
            尺寸.参数 = 文.尺寸.ToString
            字色.选色 = 文.字色
            字号.默认 = 文.字号
            字体.字体 = 文.字体
            背色.选色 = 文.背色
            文字形式.默认 = 文.类型
            ' These indices must stay the inverse of 流式布局_返回选择, which maps 0, 1 and 2 back to the
            ' enum.
            Select Case 文.方向
                Case RalnoLio.模板.流式排列.流向上
                    流式布局.默认 = 0
                Case RalnoLio.模板.流式排列.止处回头
                    流式布局.默认 = 1
                Case Else
                    流式布局.默认 = 2
            End Select

            ' These indices must match 横向布局_返回选择.
            Select Case 文.居中
                Case RalnoLio.模板.水平布局.靠左对齐
                    横向布局.默认 = 0
                Case RalnoLio.模板.水平布局.水平对齐
                    横向布局.默认 = 1
                Case Else
                    横向布局.默认 = 2
            End Select

            ' These indices must match 纵向布局_返回选择.
            Select Case 文.垂直
                Case RalnoLio.模板.垂直布局.靠上对齐
                    纵向布局.默认 = 0
                Case RalnoLio.模板.垂直布局.垂直对齐
                    纵向布局.默认 = 1
                Case Else
                    纵向布局.默认 = 2
            End Select

            文字透明.赋值 = 文.透明
            背景透明.赋值 = 文.背透
            表格旋转.默认 = 文.角度
            所属页面.默认 = 文.扩展.类型
            所属页面.输入 = 文.扩展.页码

            ' Supplement maps to 1, paging to 2 and anything else to 0; changes from this control
            ' arrive as strings in 内容模式_返回指令.
            Select Case 文.扩展.模式
                Case RalnoLio.模板.页码扩展.内容模式.补充
                    内容模式.默认 = 1
                Case RalnoLio.模板.页码扩展.内容模式.分页
                    内容模式.默认 = 2
                Case Else
                    内容模式.默认 = 0
            End Select
            ' The four built-in format strings map to 0–3, and any other format counts as custom
            ' (4); 页码形式_返回数据 stores these same strings.
            Select Case 文.扩展.总页.格式
                Case "X"
                    页码形式.默认 = 0
                Case "X/Y"
                    页码形式.默认 = 1
                Case "第X页"
                    页码形式.默认 = 2
                Case "第X/Y页"
                    页码形式.默认 = 3
                Case Else
                    页码形式.默认 = 4

            End Select

            ' The Else branch covers 罗马数字, which is index 2 in 页码字形_返回选择.
            Select Case 文.扩展.总页.字形
                Case RalnoLio.模板.数字类型.阿拉伯数字
                    页码字形.默认 = 0
                Case RalnoLio.模板.数字类型.汉字数字
                    页码字形.默认 = 1
                Case Else
                    页码字形.默认 = 2
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Refreshes only the size control, through 修改 rather than 默认, without a full 重载.
    ''' </summary>
    Public Sub 尺寸重载()
        尺寸.修改 = 文.尺寸.ToString
    End Sub
    ''' <summary>
    ''' Position is edited as a three-value input whose Z is always 0.
    ''' </summary>
    Public Sub 位置重载()
        位置.三相 = New CyvoTo.维度.三维(文.坐标.X, 文.坐标.Y, 0)
    End Sub

    Private Sub 位置_返回三维(值 As CyvoTo.维度.三维)
        文.坐标 = New Point(值.X, 值.Y)
        ' For a template element, the boundary value is recomputed from the new position and the
        ' current size.
        If 文.为模 Then
            文.边界.值 = RalnoLio.属性.边界值(Me, 文.坐标, 文.尺寸, 10, "修坐标")
        End If

        返回("", RalnoLio.模板.操作对象.重绘)
    End Sub

    Private Sub 尺寸_返回二维(值 As CyvoTo.维度.三维)
        ' Z carries the auto-fit flag with the same encoding 重载 writes: 0 sets 适应 True and 1 sets
        ' it False. Any other Z leaves 适应 unchanged, but the size is still applied.
        Select Case 值.Z
            Case 0
                文.适应 = True
            Case 1
                文.适应 = False
        End Select
        文.尺寸 = CType(New Point(值.X, 值.Y), Size)
        返回("", RalnoLio.模板.操作对象.尺寸)
    End Sub

    Private Sub 文字形式_返回选择(数据 As QuaraLor.项目选择.返回数据)

    End Sub

    Private Sub 文字形式_返回指令(指令 As String)
        ' Each command sets 文.类型. In module mode, the pattern types show a sample with an X
        ' placeholder, and "文本" maps to 起行 and reloads this slot's slice of 内容. An unknown command
        ' still reports a 表格 update.
        Select Case 指令
            Case "常规"
                文.类型 = RalnoLio.模板.文本类型.常规
            Case "临时"
                文.类型 = RalnoLio.模板.文本类型.临时
            Case "页码"
                文.类型 = RalnoLio.模板.文本类型.页码
            Case "拼音"
                文.类型 = RalnoLio.模板.文本类型.拼音

                If 模块 Then
                    新输入.文字 = "拼音：X"
                End If
            Case "部首"
                文.类型 = RalnoLio.模板.文本类型.部首
                If 模块 Then
                    新输入.文字 = "部首：X"
                End If
            Case "结构"
                文.类型 = RalnoLio.模板.文本类型.结构
                If 模块 Then
                    新输入.文字 = "结构：X结构"
                End If
            Case "笔数"
                文.类型 = RalnoLio.模板.文本类型.笔数
                If 模块 Then
                    新输入.文字 = "笔画：X画"
                End If
            Case "文本"
                文.类型 = RalnoLio.模板.文本类型.起行
                If 模块 Then
                    新输入.文字 = CyvoTo.替换.按序号提取文本(文.内容, 总量 * (当前页 - 1) + 序号)
                End If

        End Select
        返回("", RalnoLio.模板.操作对象.表格)
    End Sub


    Private Sub 流式布局_返回选择(数据 As QuaraLor.项目选择.返回数据)
        ' An out-of-range index leaves 方向 unchanged but still reports a 尺寸 update.
        Select Case 数据.单选
            Case 0
                文.方向 = RalnoLio.模板.流式排列.流向上
            Case 1
                文.方向 = RalnoLio.模板.流式排列.止处回头
            Case 2
                文.方向 = RalnoLio.模板.流式排列.顺流向下
        End Select
        返回("", RalnoLio.模板.操作对象.尺寸)
    End Sub

    Private Sub 流式布局_返回指令(指令 As String)
    End Sub

    Private Sub 文字颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        文.字色 = New SolidColorBrush(色.色彩)
        返回("", RalnoLio.模板.操作对象.重绘)
    End Sub

    Private Sub 文字字体_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)
        Try
            ' Bad JSON, or a null result that then fails on .字体, is caught and dropped, so nothing
            ' is reported.
            Dim ZK As QuaraLor.系统字体.字库 = Newtonsoft.Json.JsonConvert.DeserializeObject(Of QuaraLor.系统字体.字库)(数据)
            文.字体 = ZK.字体
            返回("", RalnoLio.模板.操作对象.重绘)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub 输入_TextChanged(sender As Object, e As TextChangedEventArgs)

    End Sub

    Private Sub 文字字号_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)
        文.字号 = CyvoTo.替换.转数字(数据)
        返回("", RalnoLio.模板.操作对象.重绘)
    End Sub

    ''' <summary>
    ''' Sets 尺寸's Z to 0 in module mode and 1 otherwise before the first visibility pass.
    ''' </summary>
    Private Sub 文字属性_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        尺寸.三.Z = IIf(模块, 0, 1)
        属性切换()
    End Sub

    Private Sub 属性_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        属性切换()
    End Sub

    Private Sub 属性切换()
        ' A template element hides page scope and content mode and shows the association settings;
        ' a page element shows the reverse.
        If 文.为模 Then
            所属页面.Visibility = Visibility.Collapsed
            内容模式.Visibility = Visibility.Collapsed
            关联设置.Visibility = Visibility.Visible
        Else
            所属页面.Visibility = Visibility.Visible
            内容模式.Visibility = Visibility.Visible
            关联设置.Visibility = Visibility.Collapsed
        End If

    End Sub

    Private Sub 输入_TextInput(sender As Object, e As TextCompositionEventArgs)

    End Sub

    Private Sub 背色_返回颜色(色 As CyvoTo.颜色.色彩)
        文.背色 = New SolidColorBrush(色.色彩)
        返回("", RalnoLio.模板.操作对象.状态)

    End Sub

    Private Sub 横向布局_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Select Case 数据.单选
            Case 0
                文.居中 = RalnoLio.模板.水平布局.靠左对齐
            Case 1
                文.居中 = RalnoLio.模板.水平布局.水平对齐
            Case 2
                文.居中 = RalnoLio.模板.水平布局.靠右对齐
        End Select
        返回("", RalnoLio.模板.操作对象.尺寸)
    End Sub

    Private Sub 纵向布局_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Select Case 数据.单选
            Case 0
                文.垂直 = RalnoLio.模板.垂直布局.靠上对齐
            Case 1
                文.垂直 = RalnoLio.模板.垂直布局.垂直对齐
            Case 2
                文.垂直 = RalnoLio.模板.垂直布局.靠下对齐
        End Select
        返回("", RalnoLio.模板.操作对象.尺寸)
    End Sub

    Private Sub 内容模式_返回指令(指令 As String)
        新输入.有返回 = False
        Select Case 指令
            Case "统一"
                文.扩展.模式 = RalnoLio.模板.页码扩展.内容模式.通用
                新输入.文字 = 文.内容
            Case "独自"

                文.扩展.模式 = RalnoLio.模板.页码扩展.内容模式.补充
                ' "独自" looks for the supplement record whose 页码 equals the current page. FindIndex
                ' gives -1 when there is none, and then the box is cleared.
                Dim 程 As Integer = 文.扩展.总页.当前
                Dim sn As Integer = 文.扩展.补充.FindIndex(Function(x) x.页码 = 程)
                If sn >= 0 Then
                    新输入.文字 = 文.扩展.补充(sn).文字
                Else
                    新输入.文字 = ""
                End If

            ' "分页" only switches the mode and leaves the text box as it is.
            Case "分页"
                文.扩展.模式 = RalnoLio.模板.页码扩展.内容模式.分页
        End Select
        新输入.有返回 = True
        返回("", RalnoLio.模板.操作对象.属性)
    End Sub

    Private Sub 切换文字()

    End Sub

    Private Sub 所属页面_返回数据(类型 As String, 数据 As String)
        ' Module mode ignores page-scope edits entirely.
        If 模块 Then Exit Sub
        Select Case 类型
            Case "当前页"
                文.扩展.类型 = RalnoLio.模板.页码扩展.扩展类型.当前
            Case "其他页"
                文.扩展.类型 = RalnoLio.模板.页码扩展.扩展类型.其他
            Case "所有页"
                文.扩展.类型 = RalnoLio.模板.页码扩展.扩展类型.所有
            Case "奇数页"
                文.扩展.类型 = RalnoLio.模板.页码扩展.扩展类型.奇数
            Case "偶数页"
                文.扩展.类型 = RalnoLio.模板.页码扩展.扩展类型.偶数
            Case "自定页"
                文.扩展.类型 = RalnoLio.模板.页码扩展.扩展类型.自定
        End Select
        文.扩展.该页 = 文.扩展.总页.当前
        文.扩展.页码 = 数据
        返回("", RalnoLio.模板.操作对象.属性)
    End Sub

    Private Sub 内容模式_返回选择(数据 As QuaraLor.项目选择.返回数据)

    End Sub

    Private Sub 页码字形_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Trace.WriteLine("数据.单选===" & 数据.单选)
        Select 数据.单选
            Case 0
                文.扩展.总页.字形 = RalnoLio.模板.数字类型.阿拉伯数字
            Case 1
                文.扩展.总页.字形 = RalnoLio.模板.数字类型.汉字数字
            Case 2
                文.扩展.总页.字形 = RalnoLio.模板.数字类型.罗马数字
        End Select
        返回("", RalnoLio.模板.操作对象.表格)
    End Sub

    Private Sub 页码字形_返回指令(指令 As String)

    End Sub

    Private Sub 页码形式_返回数据(类型 As String, 数据 As String)
        ' Only page-number text accepts a format. For "自定义" or "-1" the typed data becomes the
        ' format; otherwise the type string itself, for example "X/Y", is stored.
        If 文.类型 = RalnoLio.模板.文本类型.页码 Then
            Select Case 类型
                Case "自定义", "-1"
                    文.扩展.总页.格式 = 数据
                Case Else
                    文.扩展.总页.格式 = 类型
            End Select
            返回("", RalnoLio.模板.操作对象.表格)
        End If


    End Sub

    Private Sub 间距_返回三维(值 As CyvoTo.维度.三维)
        文.间距 = New Point(值.X, 值.Y)
        返回("", RalnoLio.模板.操作对象.尺寸)
    End Sub

    Private Sub 新输入_文字更改(s As String)

        ' Temporary and 起行 text keep several slices, and the typed text fills only this slot: 序号
        ' within the page record in supplement mode, or the page-offset index in the shared 内容.
        ' Every other type replaces the whole string.
        Select Case 文.类型
            Case RalnoLio.模板.文本类型.临时, RalnoLio.模板.文本类型.起行
                Select Case 文.扩展.模式
                    Case RalnoLio.模板.页码扩展.内容模式.补充
                        Dim 内容 As RalnoLio.模板.页码扩展.补充页 = 文.扩展.提取
                        内容.文字 = CyvoTo.替换.按序号填充文本(内容.文字, 序号, s)
                    Case Else
                        文.内容 = CyvoTo.替换.按序号填充文本(文.内容, 总量 * (当前页 - 1) + 序号, s)
                End Select
            Case Else
                Select Case 文.扩展.模式
                    Case RalnoLio.模板.页码扩展.内容模式.补充
                        文.扩展.提取.文字 = s
                    Case Else
                        文.内容 = s
                End Select
        End Select
        返回("", RalnoLio.模板.操作对象.状态)
    End Sub

    Private Sub 控件关联_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)
        ' Only the "添加关联" command has an effect; "控件关联" does nothing.
        Select Case 类型
            Case QuaraLor.加载文件.返回类型.指令
                Select Case 数据
                    Case "添加关联"
                        RaiseEvent 返回指令("添加关联", 文.编号)
                    Case "控件关联"

                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Each side is set from 数字在序列, called with that side's index against the multi-selection: 0
    ''' left, 1 top, 2 right, 3 bottom.
    ''' </summary>
    Private Sub 停靠规则_返回选择(数据 As QuaraLor.项目选择.返回数据)
        文.边界.左 = CyvoTo.替换.数字在序列(0, 数据.多选)
        文.边界.上 = CyvoTo.替换.数字在序列(1, 数据.多选)
        文.边界.右 = CyvoTo.替换.数字在序列(2, 数据.多选)
        文.边界.下 = CyvoTo.替换.数字在序列(3, 数据.多选)
        返回("", RalnoLio.模板.操作对象.属性)
    End Sub

    Private Sub 停靠规则_返回指令(指令 As String)

    End Sub

    Private Sub 文字属性_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        ' The text box follows the panel width minus 10. If the panel is narrower than 10, the
        ' negative width throws, and the exception is swallowed.
        Try
            新输入.Width = Me.ActualWidth() - 10
        Catch ex As Exception

        End Try
    End Sub

    Private Sub 文字透明_返回数据(类型 As String, 数据 As String)
        文.透明 = CyvoTo.替换.转数字(数据)
        返回("", RalnoLio.模板.操作对象.重绘)
    End Sub

    Private Sub 背景透明_返回数据(类型 As String, 数据 As String)
        文.背透 = CyvoTo.替换.转数字(数据)
        返回("", RalnoLio.模板.操作对象.尺寸)
    End Sub

    Private Sub 表格旋转_返回数据(类型 As String, 数据 As String)
        文.角度 = CyvoTo.替换.转数字(数据)
        返回("", RalnoLio.模板.操作对象.旋转)
    End Sub

    Private Sub 边框粗细_返回边框(四 As Thickness)
        文.边框 = 四
        返回("", RalnoLio.模板.操作对象.尺寸)
    End Sub

    Private Sub 线框颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        文.边色 = New SolidColorBrush(色.色彩)
        返回("", RalnoLio.模板.操作对象.状态)
    End Sub

    Private Sub 线框透明_返回数据(类型 As String, 数据 As String)
        文.边透 = CyvoTo.替换.转数字(数据)
        返回("", RalnoLio.模板.操作对象.尺寸)
    End Sub

    ''' <summary>
    ''' The order is not positional: Left→行距, Top→列距, Bottom→横向, Right→纵向.
    ''' </summary>
    Private Sub 矩阵设置_返回边框(四 As Thickness)
        文.矩阵.行距 = 四.Left
        文.矩阵.列距 = 四.Top
        文.矩阵.横向 = 四.Bottom
        文.矩阵.纵向 = 四.Right
        返回("", RalnoLio.模板.操作对象.重绘)
    End Sub
    Private Sub 返回(数据 As String, Optional 目标 As RalnoLio.模板.操作对象 = RalnoLio.模板.操作对象.状态)
        ' A new request is made for each edit, and its handler is attached before 执行 so that its
        ' result reaches QQ_数据执行.
        Dim ARC As New RalnoLio.全局.操作记录
        ARC.操作 = "线框属性返回"
        ARC.编号 = 文.编号
        ARC.数据 = 数据
        ARC.目标 = 目标
        Dim Q As New RalnoLio.全局.请求 With {.CZ = ARC}
        AddHandler Q.数据执行, AddressOf QQ_数据执行
        Q.执行(ARC)
    End Sub

    Private Sub QQ_数据执行(可以 As Boolean, 数据 As String, 目标 As RalnoLio.模板.操作对象)
        ' Dispatcher.Invoke runs 延迟执行 on the UI thread and blocks the calling thread until it
        ' finishes.
        If 可以 Then
            Dim RH As New RunHandler(AddressOf 延迟执行)
            Me.Dispatcher.Invoke(RH, 数据, 目标)
        End If
    End Sub
    Public Delegate Sub RunHandler(数据 As String, 目标 As RalnoLio.模板.操作对象)
    Private Sub 延迟执行(数据 As String, 目标 As RalnoLio.模板.操作对象)
        Try
            ' While left Alt or either Shift is held, no event is raised. 文 still holds the
            ' change, so it goes out with the next event.
            If Not Keyboard.IsKeyDown(Key.LeftAlt) And Not Keyboard.IsKeyDown(Key.LeftShift) And Not Keyboard.IsKeyDown(Key.RightShift) Then
                RaiseEvent 返回数据(文, 目标)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Sends the default 状态 target.
    ''' </summary>
    Private Sub 单字_返回二维(值 As CyvoTo.维度.三维)
        文.占位 = 值
        返回("")
    End Sub

    Private Sub 文字样式_返回选择(数据 As QuaraLor.项目选择.返回数据)
        ' Index 1 gives solid; 0 and any other index give hollow.
        Select Case 数据.单选
            Case 0
                文.字样 = RalnoLio.模板.实心字样.空心
            Case 1
                文.字样 = RalnoLio.模板.实心字样.实心
            Case Else
                文.字样 = RalnoLio.模板.实心字样.空心
        End Select
        返回("", RalnoLio.模板.操作对象.表格)
    End Sub

    Private Sub 文字样式_返回指令(指令 As String)

    End Sub

    Private Sub 留白尺寸_返回边框(四 As Thickness)
        文.留白 = 四
        返回("", RalnoLio.模板.操作对象.尺寸)
    End Sub

    Private Sub 黑体字_Click(sender As Object, e As RoutedEventArgs)
        文.黑体 = 黑体字.IsChecked
        返回("")
    End Sub
End Class
