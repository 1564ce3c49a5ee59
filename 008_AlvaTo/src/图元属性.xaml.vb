' A WPF property panel that edits one shape element, 元. 重载 copies the element's values into the
' child controls. Each control's change handler writes its new value back into 元 and then calls
' 返回. 返回 sends an operation record through a 全局.请求. When that request reports success, 延迟执行 runs
' on the UI thread and raises 返回数据 with the whole edited element. Most handlers reach the first
' SVG path through 路径(), which creates that path when the list is empty.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports RalnoLio
Imports QuaraLor
Imports Newtonsoft.Json

Partial Public Class 图元属性

    Public Property 已加载 As Boolean = False '版面系统需要
    Public Property 当前页 As Integer = -1
    ''' <summary>
    ''' 所属页面_返回数据 acts only while this flag is False.
    ''' </summary>
    Public Property 模块 As Boolean = True

    '数据返回
    Public Event 返回数据 As 返回数据EventHandler
    ''' <summary>
    ''' Raised from 延迟执行 with the edited element and the target carried through the request.
    ''' </summary>
    Public Delegate Sub 返回数据EventHandler(元 As 模板.图元, 对 As 模板.操作对象)

    Public Event 返回指令 As 返回指令EventHandler
    ''' <summary>
    ''' Raised only by 控件关联_返回数据, for the "添加关联" command, with the element's 编号.
    ''' </summary>
    Public Delegate Sub 返回指令EventHandler(指令 As String, 编号 As Long)
    '数据返回

    '数据处理
    Public Property 元 As New RalnoLio.模板.图元

    ''' <summary>
    ''' Guarantees a first path exists, so the reads and writes that go through it cannot fail on an
    ''' empty list.
    ''' </summary>
    Private Function 路径() As 模板.图元.SVG
        If 元.路径.Count <= 0 Then 元.路径.Add(New 模板.图元.SVG)
        Return 元.路径.First()
    End Function

    ''' <summary>
    ''' Pushes the element into the controls, and is called again after a JSON update. 内容模式.默认 uses
    ''' 1 for 补充页 and 0 otherwise, which matches the mapping in 内容模式_返回选择.
    ''' </summary>
    Public Sub 重载()
        Trace.WriteLine("元.扩展.模式===========" & 元.扩展.模式.ToString)
        '/内容输入
        新输入.文字 = 路径.原图.数据

        '位置输入
        位置.参数 = 元.坐标.ToString

        '尺寸输入
        尺寸.参数 = 元.尺寸.ToString

        '线框颜色
        线框颜色.选色 = 路径.线色

        '背景颜色
        背景颜色.选色 = 路径.填充

        '线框透明
        线框透明.输入 = 路径.线透

        '底格背景
        底格背景.输入 = 路径.透明

        '表格旋转
        表格旋转.输入 = 元.角度

        '线宽
        线宽.输入 = 路径.线宽

        '阴影效果
        阴影效果.设置 = 元.阴影

        '/线框透明
        线框透明.默认 = 路径.线透
        '/底格背景
        底格背景.默认 = 路径.透明

        内容模式.默认 = IIf(元.扩展.模式 = 模板.页码扩展.内容模式.补充页, 1, 0)
    End Sub

    '内容修改
    Private Sub 新输入_文字更改(s As String)
        ' 统一 and 附加页 overwrite the path data. 补充页 leaves the path data alone and appends a new 补充页
        ' entry for the current page, holding the trimmed text.
        Select Case 元.扩展.模式
            Case 模板.页码扩展.内容模式.统一
                路径.原图.数据 = 新输入.文字
            Case 模板.页码扩展.内容模式.补充页
                Dim 扩展 As New 模板.页码扩展.补充页
                扩展.页码 = 元.扩展.总页.当前
                扩展.文字 = 新输入.文字.Trim()
                元.扩展.追加(扩展)
            Case 模板.页码扩展.内容模式.附加页
                路径.原图.数据 = 新输入.文字
        End Select
        返回("新输入")
    End Sub

    Private Sub 位置_返回三维(值 As CyvoTo.维度.三维)
        元.坐标 = New Point(值.X, 值.Y)
        ' For 为模 elements the boundary is recomputed from the new coordinate and the current size.
        If 元.为模 Then
            元.边界.值 = 属性.边界值(Me, 元.坐标, 元.尺寸, 10, "修坐标")
        End If
        返回("")
    End Sub

    Private Sub 尺寸_返回三维(值 As CyvoTo.维度.三维)
        元.尺寸 = New Point(值.X, 值.Y)
        返回("")
    End Sub

    Private Sub 所属页面_返回数据(类型 As String, 数据 As String)
        ' Page types that are not listed keep the old type, but 该页 and 页码 are still updated.
        If 模块 = False Then
            Select Case 类型
                Case "当前页"
                    元.扩展.类型 = 模板.页码扩展.扩展类型.当前页
                Case "其他页"
                    元.扩展.类型 = 模板.页码扩展.扩展类型.他页
                Case "所有页"
                    元.扩展.类型 = 模板.页码扩展.扩展类型.所有页
                Case "奇数页"
                    元.扩展.类型 = 模板.页码扩展.扩展类型.奇页
                Case "偶数页"
                    元.扩展.类型 = 模板.页码扩展.扩展类型.偶页
                Case "自定页"
                    元.扩展.类型 = 模板.页码扩展.扩展类型.自定
            End Select
            元.扩展.该页 = 元.扩展.总页.当前
            元.扩展.页码 = 数据
            返回("")
        End If
    End Sub

    ''' <summary>
    ''' Index 0 maps to 统一 and 1 maps to 补充页. Any other index keeps the current mode but still
    ''' reports.
    ''' </summary>
    Private Sub 内容模式_返回选择(数据 As 项目选择.返回数据)
        Select Case 数据.单选
            Case 0
                元.扩展.模式 = 模板.页码扩展.内容模式.统一
            Case 1
                元.扩展.模式 = 模板.页码扩展.内容模式.补充页
        End Select
        返回("")
    End Sub

    Private Sub 线框颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        路径.线色 = New SolidColorBrush(色.色彩)
        返回("")
    End Sub

    Private Sub 背景颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        路径.填充 = New SolidColorBrush(色.色彩)
        返回("")
    End Sub

    Private Sub 线宽_返回数据(类型 As String, 数据 As String)
        ' If the conversion throws, the width stays unchanged and nothing is reported.
        Try
            路径.线宽 = CyvoTo.替换.转一位小数(数据)
            返回("")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub 线型_返回数据(类型 As String, 数据 As String)
        If 元.路径.Count = 0 Then 元.路径.Add(New 模板.图元.SVG)
        ' Preset names map to dash-pattern strings, and 实线 clears the pattern. 自定义 and any unknown
        ' type take the raw data as the pattern. The result is echoed into 线型.输入, so the control
        ' shows the pattern actually stored.
        Select Case 类型
            Case "实线"
                路径.虚线 = ""
            Case "点线"
                路径.虚线 = "2 2"
            Case "虚线"
                路径.虚线 = "5 2"
            Case "隔线"
                路径.虚线 = "8 8"
            Case "点划线"
                路径.虚线 = "8 3 1 3"
            Case "双点划线"
                路径.虚线 = "8 3 1 3 1 3"
            Case "三点划线"
                路径.虚线 = "8 3 1 3 1 3 1 3"
            Case "自定义"
                路径.虚线 = 数据
            Case Else
                路径.虚线 = 数据
        End Select
        Trace.WriteLine("线型_返回数据====" + 数据)
        线型.输入 = 路径.虚线
        返回("")
    End Sub

    ''' <summary>
    ''' The four Thickness sides carry four numbers: Left is 行距, Top is 列距, Bottom is 横向 and Right
    ''' is 纵向. Right and Bottom are crossed, so keep this order when changing the control.
    ''' </summary>
    Private Sub 矩阵设置_返回边框(四 As Thickness)
        元.矩阵.行距 = 四.Left
        元.矩阵.列距 = 四.Top
        元.矩阵.横向 = 四.Bottom
        元.矩阵.纵向 = 四.Right
        返回("")
    End Sub

    Private Sub 阴影效果_返回阴影(V As 模板.阴影)
        元.阴影 = V
        返回("")
    End Sub

    Private Sub 线框透明_返回数据(类型 As String, 数据 As String)
        元.路径(0).线透 = CyvoTo.替换.转数字(数据)
        返回("")
    End Sub

    Private Sub 底格背景_返回数据(类型 As String, 数据 As String)
        元.路径(0).透明 = CyvoTo.替换.转数字(数据)
        返回("")
    End Sub

    Private Sub 表格旋转_返回数据(类型 As String, 数据 As String)
        元.角度 = CyvoTo.替换.转数字(数据)
        返回("")
    End Sub

    Private Sub 控件关联_返回数据(类型 As 加载文件.返回类型, 数据 As String)
        Select Case 类型
            Case 加载文件.返回类型.指令
                Select Case 数据
                    Case "添加关联" : RaiseEvent 返回指令("添加关联", 元.编号)
                    Case "控件关联"
                End Select
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Edges 0 to 3 (左, 上, 右, 下) are each set from whether that index appears in the
    ''' multi-selection.
    ''' </summary>
    Private Sub 停靠规则_返回选择(数据 As 项目选择.返回数据)
        元.边界.左 = CyvoTo.替换.数字在序列(0, 数据.多选)
        元.边界.上 = CyvoTo.替换.数字在序列(1, 数据.多选)
        元.边界.右 = CyvoTo.替换.数字在序列(2, 数据.多选)
        元.边界.下 = CyvoTo.替换.数字在序列(3, 数据.多选)
        返回("")
    End Sub

    Private Sub 停靠规则_返回指令(指令 As String)
    End Sub

    Private Sub 新输入_返回指令(指令 As 模板.单元事件, s As String)
        Select Case 指令
            ' Reports empty data with the 信号 target instead of the default target.
            Case 模板.单元事件.打开数据
                返回("", 模板.操作对象.信号)
            Case 模板.单元事件.更改
                Try
                    ' Copies only the listed fields from the JSON element, so 编号 keeps its current
                    ' value. 重载 then refreshes the controls. A parse error is only traced and no
                    ' report is sent.
                    Dim 数据 = JsonConvert.DeserializeObject(Of 模板.图元)(s)
                    元.边界 = 数据.边界
                    元.坐标 = 数据.坐标
                    元.尺寸 = 数据.尺寸
                    元.角度 = 数据.角度
                    元.扩展 = 数据.扩展
                    元.关联 = 数据.关联

                    元.阴影 = 数据.阴影
                    元.类型 = 数据.类型
                    元.路径 = 数据.路径
                    元.透明度 = 数据.透明度
                    重载()
                Catch ex As Exception
                    Trace.WriteLine(ex.ToString)
                End Try
            Case 模板.单元事件.编辑
                ' Segments returned by the modal path editor are appended to the content through
                ' CK_返回指令.
                Dim 编辑窗口 As New WpfPath
                AddHandler 编辑窗口.返回指令, AddressOf CK_返回指令
                编辑窗口.ShowDialog()
        End Select

    End Sub

    Private Sub CK_返回指令(m As String)
        ' Blank content is first seeded with the SVG move "M0,0", so the appended segments have a
        ' start point.
        If 新输入.文字.Trim = "" Then
            新输入.文字 = "M0,0"
        End If
        新输入.文字 &= m
    End Sub

    ''' <summary>
    ''' Every report carries the operation "线框属性返回", the element number, the data and the target.
    ''' The default target is 页面_图元.
    ''' </summary>
    Private Sub 返回(数据 As String, Optional 目标 As RalnoLio.模板.操作对象 = RalnoLio.模板.操作对象.页面_图元)
        Dim 记录 As New 全局.操作记录
        记录.操作 = "线框属性返回"
        记录.编号 = 元.编号
        记录.数据 = 数据
        记录.目标 = 目标
        Dim 请求 As New 全局.请求() With {
            .CZ = 记录
        }
        ' Each call creates a new request and subscribes to it before executing.
        AddHandler 请求.数据执行, AddressOf QQ_数据执行
        请求.执行(记录)
    End Sub


    Public Delegate Sub RunHandler(数据 As String, 目标 As RalnoLio.模板.操作对象)
    Private Sub QQ_数据执行(可以 As Boolean, 数据 As String, 目标 As RalnoLio.模板.操作对象)
        ' Dispatcher.Invoke runs 延迟执行 synchronously on the UI thread, and only when the request
        ' allows it.
        If 可以 Then
            Dim 新线程 As RunHandler = New RunHandler(AddressOf 延迟执行)
            Me.Dispatcher.Invoke(新线程, 数据, 目标)
        End If
    End Sub

    Private Sub 延迟执行(数据 As String, 目标 As RalnoLio.模板.操作对象)
        Try
            ' While left Alt or either Shift is held, the update is not raised. Otherwise the
            ' element is marked 新画 before it is sent.
            If Keyboard.IsKeyDown(Key.LeftAlt) = False And Keyboard.IsKeyDown(Key.LeftShift) = False And Keyboard.IsKeyDown(Key.RightShift) = False Then
                元.类型 = 模板.图元.图元类型.新画
                RaiseEvent 返回数据(元, 目标)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    Private Sub 内容模式_返回指令(指令 As String)
        ' "独自" maps to 补充页.
        Select Case 指令
            Case "统一"
                元.扩展.模式 = 模板.页码扩展.内容模式.统一
            Case "独自"
                元.扩展.模式 = 模板.页码扩展.内容模式.补充页
        End Select
        返回("内容模式")
    End Sub

End Class
