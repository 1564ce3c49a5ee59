' A WPF panel that edits one picture record, 图, and reports each change. 重载 copies the record into
' the child input controls; each child's handler writes the new value back into 图 and calls 返回
' with the name of the setting. 返回 wraps that name in an operation record and hands it to the
' request object QQ with a delay of 500. When QQ raises 数据执行 with 可以 set, 延迟执行 runs on the
' dispatcher and raises 返回数据 with the whole picture. In 单独 content mode the source path and region
' are kept per page in 图.扩展.补充, keyed by 总页.当前, instead of on 图 itself.
Imports System.Printing
Imports System.Windows.Ink
Imports System.IO
Imports RalnoLio
Imports CyvoTo
Imports System.Drawing.Imaging
Imports Newtonsoft.Json
Imports System.Windows.Media
Imports System.Windows.Media.Effects
Public Class 图片属性
    '======================================================================================================图片属性.xaml
    '事件定义与声明=======================================================================================
    Public Event 返回指令(指令 As String, 编号 As Long)
    '全局属性定义=======================================================================================
    Public Property 已加载 As Boolean = False                           '用于判断是否已加载完成初始化
    Public Property 当前页 As Integer = -1                              '用于确定是否完成初始化
    ''' <summary>
    ''' When False, page-scope edits from 所属页面 are applied and 读取图源 looks for a per-page source;
    ''' when True, both are skipped.
    ''' </summary>
    Public Property 模块 As Boolean = True                              '用于确定所属页面设置是否应该发生
    ''' <summary>
    ''' The record every handler reads and writes; 返回数据 passes this same object out.
    ''' </summary>
    Public Property 图 As New 模板.图片                                 '用于保持当前的图片信息
    Private 属性库 As New List(Of 模板.属性控件)                        '用于保持当前的属性库
    '私有属性定义=======================================================================================
    Public Event 返回数据(图 As 模板.图片, 对 As 模板.操作对象, 提示 As String)
    ''' <summary>
    ''' Signature used to hand 延迟执行 and its two arguments to Dispatcher.Invoke.
    ''' </summary>
    Public Delegate Sub RunHandler(数据 As String, 目标 As 模板.操作对象)
    '通用函数表==========================================================================================
    Public Sub 重载()
        ' The region is carried in the 图形区域 control as a Thickness: Left and Top hold X and Y, and
        ' Right and Bottom hold Width and Height. 图形区域_返回边框 unpacks it the same way. 单元尺寸.有返回 is
        ' set False before the size values are assigned and set back to True at the end of this
        ' method.
        Dim DW_区域 As New Rect With {.X = 0, .Y = 0, .Width = 0, .Height = 0}           '用于设置图形区域的参数

        ' Packs the two mirror flags into the option index used by 图片镜像. Horizontal only gives
        ' "1", vertical only "2", both "3" and neither "0". 图片镜像_返回选择 reads back the same mapping.
        Dim CC_浏览行为 As String = Microsoft.VisualBasic.IIf(图.镜像.水平, Microsoft.VisualBasic.IIf(图.镜像.垂直, "3", "1"), Microsoft.VisualBasic.IIf(图.镜像.垂直, "2", "0"))

        图片选择.默认 = 读取图源()      '用于设置图片库
        位置.参数 = 图.坐标.ToString    '设置位置
        单元尺寸.有返回 = False         '不进行返回设置
        单元尺寸.三相 = New CyvoTo.维度.三维(图.尺寸.Width, 图.尺寸.Height, Microsoft.VisualBasic.IIf(图.全幅, QuaraLor.二维输入.长宽比.极值, 0)) '设置宽高
        单元尺寸.比例 = 图.比例
        单元尺寸.默认 = Microsoft.VisualBasic.IIf(图.全幅, QuaraLor.二维输入.长宽比.极值, 0)
        图片布局.默认 = 图.布局
        图片形式.默认 = Microsoft.VisualBasic.IIf(图.背景, 0, 1)        '设置图片形式
        图片镜像.默认 = CC_浏览行为
        平铺.默认 = 图.平铺
        所属页面.默认 = 图.扩展.类型
        内容模式.默认 = 图.扩展.模式
        密度.输入 = 图.密度            '密度
        垂直密度.输入 = 图.密度        '密度
        水平密度.输入 = 图.水密        '密度
        图片透明.输入 = 图.透明        '图片透明
        图片模糊.输入 = 图.模糊        '图片模糊
        图片旋转.输入 = 图.角度        '图片旋转

        ' Mode 1 keeps a separate region per page. It uses the entry for page 总页.当前 and falls back to
        ' the shared region when that page has none.
        If 图.扩展.模式 = 模板.页码扩展.内容模式.单独 Then
            Dim ZL As Integer = 图.扩展.补充.FindIndex(Function(x As 模板.页码扩展.补充页) x.页码 = 图.扩展.总页.当前)
            If ZL >= 0 Then
                DW_区域 = 图.扩展.补充(ZL).区域
            Else
                DW_区域 = 图.区域
            End If
        Else
            DW_区域 = 图.区域
        End If
        图形区域.边宽 = New Thickness With {.Left = DW_区域.X, .Top = DW_区域.Y, .Right = DW_区域.Width, .Bottom = DW_区域.Height}
        单元尺寸.有返回 = True
    End Sub
    ''' <summary>
    ''' Loads the chosen file into the picture and reports it. Any failure, such as an unreadable
    ''' file, is caught and ignored, so nothing is reported.
    ''' </summary>
    Private Sub 图片选择_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)
        Try
            更新图源(数据)
            返回("图片选择")
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the file only to take its pixel size. The default region covers the whole image, and
    ''' the aspect ratio is width over height: an 800 by 600 image gives a ratio of 1.333 and a
    ''' region of 0,0,800,600.
    ''' </summary>
    Private Sub 更新图源(路径 As String)
        Dim DW_图片 As System.Drawing.Image = 文件.图片(路径)
        ' In 单独 mode a new supplementary entry for the current page is appended through 追加, and
        ' 图.图源 is left unchanged.
        If 图.扩展.模式 = 模板.页码扩展.内容模式.单独 Then
            Dim DW_补充页 As New 模板.页码扩展.补充页
            ' In mode 1 the entry is keyed on 总页.当前, the same page that reads look entries up by.
            DW_补充页.页码 = 图.扩展.总页.当前
            DW_补充页.图源 = 寻址.相对地址(路径)
            DW_补充页.区域 = New Rect With {.X = 0, .Y = 0, .Width = DW_图片.Width, .Height = DW_图片.Height}
            图.扩展.追加(DW_补充页)
        Else
            图.图源 = 寻址.相对地址(路径)
            图.区域 = New Rect With {.X = 0, .Y = 0, .Width = DW_图片.Width, .Height = DW_图片.Height}
        End If
        图.比例 = DW_图片.Width / DW_图片.Height
        单元尺寸.比例 = 图.比例
        图形区域.边宽 = New Thickness With {.Left = 0, .Top = 0, .Right = DW_图片.Width, .Bottom = DW_图片.Height}
        ' Releases the image once its size has been read; only the relative path is kept.
        DW_图片.Dispose()
    End Sub
    Private Sub 位置_返回三维(值 As CyvoTo.维度.三维)
        图.坐标 = New Point(值.X, 值.Y)
        返回("位置")
    End Sub
    ''' <summary>
    ''' 值.Z carries the aspect choice; X and Y are stored as the size whatever Z is.
    ''' </summary>
    Private Sub 单元尺寸_返回三维(值 As CyvoTo.维度.三维)
        Try
            图.尺寸 = New Point(值.X, 值.Y)
            Select Case 值.Z      '设置真实高比
                Case QuaraLor.二维输入.长宽比.极值
                    图.全幅 = True
                ' Keep-ratio mode pushes the stored ratio back to the size control.
                Case QuaraLor.二维输入.长宽比.等比
                    图.全幅 = False
                    单元尺寸.比例 = 图.比例
                Case Else
                    图.全幅 = False
            End Select
            返回("单元尺寸")

        Catch ex As Exception

        End Try
    End Sub
    Private Sub 图片形式_返回选择(数据 As QuaraLor.项目选择.返回数据)
        图.背景 = Microsoft.VisualBasic.IIf(数据.单选 = 0, True, False)    '设置类型
        返回("图片形式")
    End Sub
    Private Sub 图片形式_返回指令(指令 As String)
    End Sub
    '此处是进行行为与动作设置的地方
    Private Sub 水平镜像_Click(sender As Object, e As RoutedEventArgs)
    End Sub
    Private Sub 垂直镜像_Click(sender As Object, e As RoutedEventArgs)
    End Sub
    Private Sub 保持比例_Click(sender As Object, e As RoutedEventArgs)
    End Sub
    Private Sub 亮度_返回单值(默认 As Boolean, V As Single)
    End Sub
    ''' <summary>
    ''' Option indexes 0 to 2 map to original size, stretched and fit. Any other index leaves 图.布局
    ''' unchanged but still reports.
    ''' </summary>
    Private Sub 图片布局_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Select Case 数据.单选
            Case 0
                图.布局 = 模板.图片.布局形式.原尺寸
            Case 1
                图.布局 = 模板.图片.布局形式.展开
            Case 2
                图.布局 = 模板.图片.布局形式.自适应
        End Select
        返回("图片布局")
    End Sub
    Private Sub 图片布局_返回指令(指令 As String)
    End Sub
    ''' <summary>
    ''' Inverse of the mirror code built in 重载; any index other than 1 to 3 clears both mirrors.
    ''' </summary>
    Private Sub 图片镜像_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Select Case 数据.单选
            Case 1
                图.镜像 = New 镜像(True, False)
            Case 2
                图.镜像 = New 镜像(False, True)
            Case 3
                图.镜像 = New 镜像(True, True)
            Case Else
                图.镜像 = New 镜像(False, False)
        End Select
        返回("图片镜像")
    End Sub
    Private Sub 图片镜像_返回指令(指令 As String)
    End Sub
    ''' <summary>
    ''' Indexes 0 to 3 map to none, horizontal, vertical and both; any other index keeps the old
    ''' value but still reports.
    ''' </summary>
    Private Sub 平铺_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Select Case 数据.单选
            Case 0
                图.平铺 = 模板.图片.对称形式.无
            Case 1
                图.平铺 = 模板.图片.对称形式.水平
            Case 2
                图.平铺 = 模板.图片.对称形式.垂直
            Case 3
                图.平铺 = 模板.图片.对称形式.两向
        End Select
        返回("平铺")
    End Sub
    ''' <summary>
    ''' Applied only when 模块 is False. An unknown type string keeps the old type, yet 该页 and 页码 are
    ''' still overwritten: 该页 records the page being viewed, and 页码 keeps the raw page text as
    ''' given.
    ''' </summary>
    Private Sub 所属页面_返回数据(类型 As String, 数据 As String)
        If 模块 = False Then
            Select Case 类型
                Case "当前页"
                    图.扩展.类型 = 模板.页码扩展.扩展类型.当前页
                Case "其他页"
                    图.扩展.类型 = 模板.页码扩展.扩展类型.其他页
                Case "所有页"
                    图.扩展.类型 = 模板.页码扩展.扩展类型.所有页
                Case "奇数页"
                    图.扩展.类型 = 模板.页码扩展.扩展类型.奇数页
                Case "偶数页"
                    图.扩展.类型 = 模板.页码扩展.扩展类型.偶数页
                Case "自定页"
                    图.扩展.类型 = 模板.页码扩展.扩展类型.自定页
            End Select
            图.扩展.该页 = 图.扩展.总页.当前
            图.扩展.页码 = 数据
            返回("所属页面")
        End If
    End Sub
    ''' <summary>
    ''' Sets a picture from outside. The selector shows the relative path, and 更新图源 loads the file
    ''' as if the user had picked it, but 返回 is not called.
    ''' </summary>
    Public Sub 设置图源(P As String)
        图片选择.默认 = 寻址.相对地址(P)
        更新图源(P)
    End Sub
    '此处是进行读取与保存设置分离的地方
    Private Function 读取图源()
        ' Starts from the shared source and switches to the current page's entry only when 模块 is
        ' False, the mode is 单独 and such an entry exists.
        Dim Path As String = 图.图源
        Dim 展开页 As Integer = -1
        If 模块 = False Then
            If 图.扩展.模式 = 模板.页码扩展.内容模式.单独 Then
                展开页 = 图.扩展.补充.FindIndex(Function(x As 模板.页码扩展.补充页) x.页码 = 图.扩展.总页.当前)
                If 展开页 >= 0 Then
                    Path = 图.扩展.补充(展开页).图源
                End If
            End If
        End If
        Return Path
    End Function
    Private Sub 内容模式_返回选择(数据 As QuaraLor.项目选择.返回数据)
    End Sub
    ''' <summary>
    ''' Maps the command text to the content mode; other commands leave the mode alone but are still
    ''' reported.
    ''' </summary>
    Private Sub 内容模式_返回指令(指令 As String)
        Select Case 指令
            Case "统一"
                图.扩展.模式 = 模板.页码扩展.内容模式.统一
            Case "独自"
                图.扩展.模式 = 模板.页码扩展.内容模式.单独
        End Select
        返回("内容模式")
    End Sub
    Private Sub 边框粗细_返回边框(四 As Thickness)
    End Sub
    ''' <summary>
    ''' In 单独 mode the edit goes to the current page's entry. If that page has no entry, the edit is
    ''' dropped, yet 返回 still runs.
    ''' </summary>
    Private Sub 图形区域_返回边框(四 As Thickness)
        If 图.扩展.模式 = 模板.页码扩展.内容模式.单独 Then
            Dim ZL As Integer = 图.扩展.补充.FindIndex(Function(x As 模板.页码扩展.补充页) x.页码 = 图.扩展.总页.当前)
            If ZL >= 0 Then
                图.扩展.补充(ZL).区域 = New Rect With {.X = 四.Left, .Y = 四.Top, .Width = 四.Right, .Height = 四.Bottom}
            End If
        Else
            图.区域 = New Rect With {.X = 四.Left, .Y = 四.Top, .Width = 四.Right, .Height = 四.Bottom}
        End If
        返回("图形区域")
    End Sub
    Private Sub 属性_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        属性切换()
    End Sub
    ''' <summary>
    ''' Template pictures (为模) show linking and docking and hide page scope and content mode;
    ''' ordinary pictures show the reverse. This runs on every visibility change, so the panel
    ''' follows the current 图.
    ''' </summary>
    Private Sub 属性切换()
        If 图.为模 Then
            所属页面.Visibility = Visibility.Collapsed
            内容模式.Visibility = Visibility.Collapsed
            控件关联.Visibility = Visibility.Visible
            停靠规则.Visibility = Visibility.Visible
        Else
            所属页面.Visibility = Visibility.Visible
            内容模式.Visibility = Visibility.Visible
            控件关联.Visibility = Visibility.Collapsed
            停靠规则.Visibility = Visibility.Collapsed
        End If
    End Sub
    ''' <summary>
    ''' Only the 添加关联 command does anything: it raises 返回指令 with the picture's 编号.
    ''' </summary>
    Private Sub 控件关联_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)
        Select Case 类型
            Case QuaraLor.加载文件.返回类型.指令
                Select Case 数据
                    Case "添加关联"
                        RaiseEvent 返回指令("添加关联", 图.编号)
                    Case "控件关联"
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Each side takes the result of 替换.数字在序列 for its index in the multi-select list: 0 left, 1
    ''' top, 2 right and 3 bottom.
    ''' </summary>
    Private Sub 停靠规则_返回选择(数据 As QuaraLor.项目选择.返回数据)
        图.边界.左 = 替换.数字在序列(0, 数据.多选)
        图.边界.上 = 替换.数字在序列(1, 数据.多选)
        图.边界.右 = 替换.数字在序列(2, 数据.多选)
        图.边界.下 = 替换.数字在序列(3, 数据.多选)
        返回("停靠规则")
    End Sub
    Private Sub 停靠规则_返回指令(指令 As String)
    End Sub
    ''' <summary>
    ''' The overall density is stored in 图.密度 and shown in both directional inputs. This handler
    ''' never writes 图.水密, so the horizontal value in 图 stays as it was.
    ''' </summary>
    Private Sub 密度_返回数据(类型 As String, 数据 As String)
        图.密度 = 替换.转数字(数据)
        垂直密度.输入 = 图.密度        '密度
        水平密度.输入 = 图.密度        '密度

        返回("密度")
    End Sub
    Private Sub 水平密度_返回数据(类型 As String, 数据 As String)
        图.水密 = 替换.转数字(数据)
        返回("水平密度")
    End Sub
    ''' <summary>
    ''' Writes the same field as the overall density, 图.密度.
    ''' </summary>
    Private Sub 垂直密度_返回数据(类型 As String, 数据 As String)
        图.密度 = 替换.转数字(数据)
        返回("垂直密度")
    End Sub
    Private Sub 图片透明_返回数据(类型 As String, 数据 As String)
        图.透明 = 替换.转数字(数据)
        返回("图片透明")
    End Sub
    Private Sub 图片模糊_返回数据(类型 As String, 数据 As String)
        图.模糊 = 替换.转数字(数据)
        返回("图片模糊")
    End Sub
    Private Sub 图片旋转_返回数据(类型 As String, 数据 As String)
        图.角度 = 替换.转数字(数据)
        返回("图片旋转")
    End Sub
    ''' <summary>
    ''' Every change goes through here. The record holds the operation name 图片属性返回, the picture 编号,
    ''' the setting name and the target. It is stored in QQ.CZ and passed to QQ.执行 with a delay of
    ''' 500.
    ''' </summary>
    Private Sub 返回(数据 As String, Optional 目标 As 模板.操作对象 = 模板.操作对象.其他)
        Dim sign As New 全局.操作记录
        sign.操作 = "图片属性返回"
        sign.编号 = 图.编号
        sign.数据 = 数据
        sign.目标 = 目标
        QQ.延时 = 500
        QQ.CZ = sign
        QQ.执行(sign)
    End Sub
    Dim QQ As New 全局.请求
    ''' <summary>
    ''' Does nothing when 可以 is False. Otherwise Dispatcher.Invoke runs 延迟执行 on this control's
    ''' thread and waits for it to finish.
    ''' </summary>
    Private Sub QQ_数据执行(可以 As Boolean, 数据 As String, 目标 As 模板.操作对象)
        If 可以 Then
            Dim run As New RunHandler(AddressOf 延迟执行)
            Dispatcher.Invoke(run, 数据, 目标)
        End If
    End Sub
    Private Sub 延迟执行(数据 As String, 目标 As 模板.操作对象)    '实现增补
        '用于实现画图
        Try
            ' Holding Left Alt or either Shift key suppresses the report, but the change already
            ' made to 图 stays in place.
            If Keyboard.IsKeyDown(Key.LeftAlt) = False And Keyboard.IsKeyDown(Key.LeftShift) = False And Keyboard.IsKeyDown(Key.RightShift) = False Then
                RaiseEvent 返回数据(图, 目标, 数据)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub 图片属性_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
    End Sub
    ''' <summary>
    ''' Removing before adding keeps a single subscription even when Loaded fires more than once, as
    ''' it does when the control is loaded into the tree again.
    ''' </summary>
    Private Sub 图片属性_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        RemoveHandler QQ.数据执行, AddressOf QQ_数据执行
        AddHandler QQ.数据执行, AddressOf QQ_数据执行
    End Sub
End Class
