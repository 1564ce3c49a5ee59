' Edits the properties of one vector-image element held in 元: 重载 copies its values into the child
' controls, and each control's callback writes its new value back into 元. Most image and sampling
' values live in one of two places chosen by 元.扩展.模式: the current page's entry from 提取(该页).矢源 in
' 独自 mode, otherwise 首项.原图. The getters and setters all repeat that same switch. After a change,
' handlers call 返回, which sends an operation record through 全局.请求; when the request succeeds, 返回数据
' is raised on the dispatcher thread.
Imports System.Printing
Imports System.Windows

Imports System.Windows.Controls

Imports CyvoTo
Imports FenmetraControls
Imports RalnoLio
Imports RalnoLio.模板

Imports QuaraLor

Public Class 矢画图属性
    ''' <summary>
    ''' Raised with the edited element and a target naming what changed. Some handlers raise it
    ''' directly, and 返回 raises it after its request succeeds.
    ''' </summary>
    Public Event 返回数据(ByVal 元 As 图元, ByVal 对 As 操作对象)
    ''' <summary>
    ''' Raised with a command name and the element's 编号; only 控件关联_返回数据 raises it.
    ''' </summary>
    Public Event 返回指令(ByVal 指令 As String, ByVal 编号 As Long)

    Public Property 已加载 As Boolean = False
    Public Property 当前页 As Integer = -1
    ''' <summary>
    ''' When True, 所属页面_返回数据 ignores every page selection.
    ''' </summary>
    Public Property 模块 As Boolean = True
    Public Property 元 As New RalnoLio.模板.图元

    ''' <summary>
    ''' Each 有返回 flag is cleared before its control gets a value and set again only after every
    ''' control is filled, so those controls are assigned while the flag is off. 内容模式 index 0 stands
    ''' for 统一 and 1 for any other mode, the same indexes 内容模式_返回选择 reads back.
    ''' </summary>
    Public Sub 重载(Optional ByVal 提示 As String = "")
        ' K comes from the same entry that 获取内部位置 and 获取缩放值 read, so all the sampling values shown
        ' belong to the current mode's source.
        Dim K = 获取采集值()
        所属页面.默认 = 所属页()
        内容模式.默认 = IIf(元.扩展.模式 = 页码扩展.内容模式.统一, 0, 1)
        外部位置.有返回 = False : 外部位置.参数 = CInt(元.坐标.X) & "," & CInt(元.坐标.Y)
        外部尺寸.有返回 = False : 外部尺寸.参数 = CInt(元.尺寸.Width) & "," & CInt(元.尺寸.Height)
        内部位置.有返回 = False : 内部位置.参数 = 获取内部位置.ToString
        采集阈值.有返回 = False : 采集阈值.选值 = K.阈值
        采集公差.有返回 = False : 采集公差.选值 = K.公差
        采集角阈.有返回 = False : 采集角阈.选值 = K.角阈
        缩放比例.默认 = 获取缩放值()
        线框颜色.选色 = 元.首项.线色
        背景颜色.选色 = 元.首项.填充
        噪点比例.选值 = K.忽略
        歧义策略.默认 = K.歧意
        背景透明.输入 = 元.首项.透明
        线框透明.输入 = 元.首项.线透
        外部尺寸.有返回 = True
        内部位置.有返回 = True
        外部位置.有返回 = True
        采集阈值.有返回 = True
        采集公差.有返回 = True
        采集角阈.有返回 = True
    End Sub

    Private Function 获取内部位置() As Point

        Dim p As New Point(0, 0)
        ' In 独自 mode the position comes from the current page's entry via 提取(该页); any other mode
        ' reads 首项.原图, so the starting (0,0) is always replaced.
        Select Case 元.扩展.模式
            Case 页码扩展.内容模式.独自
                p = 元.扩展.提取(元.扩展.该页).矢源.区域.Location
            Case Else
                p = 元.首项.原图.区域.Location
        End Select
        Return p
    End Function

    Private Function 获取缩放值() As Single
        Dim v As Single
        Select Case 元.扩展.模式
            Case 页码扩展.内容模式.独自
                v = 元.扩展.提取(元.扩展.该页).矢源.缩放
            Case Else
                v = 元.首项.原图.缩放
        End Select
        Return v
    End Function

    Private Function 获取采集值() As 采集器
        Dim p As 采集器
        Select Case 元.扩展.模式
            Case 页码扩展.内容模式.独自
                p = 元.扩展.提取(元.扩展.该页).矢源.采集
            Case Else
                p = 元.首项.原图.采集
        End Select
        Return p
    End Function

    Private Sub 图片选择_返回数据(类型 As 加载文件.返回类型, 数据 As String)
        Trace.WriteLine("图片选择_返回数据>>>>>>" & 类型.ToString)
        ' For an image result in 独自 mode, a new 补充页 for the current page is built and handed to
        ' 追加; in other modes the path goes into 首项.原图. Either way 数据 is blanked next to the new
        ' 图片.
        Select Case 类型
            Case 加载文件.返回类型.图片
                Select Case 元.扩展.模式
                    Case 页码扩展.内容模式.独自
                        Dim p As New RalnoLio.模板.页码扩展.补充页
                        p.页码 = 元.扩展.总页.当前
                        p.矢源.图片 = 数据 : p.矢源.数据 = ""
                        元.扩展.追加(p)
                    Case Else
                        元.首项.原图.图片 = 数据 : 元.首项.原图.数据 = ""
                End Select
                返回("图片选择_返回数据")
            Case 加载文件.返回类型.矢量
                Select Case 元.扩展.模式
                    Case 页码扩展.内容模式.独自
                        If 元.扩展.提取(元.扩展.该页).矢源.图片 = "" Then Msg.Warning("请选择图源后再进行矢量化", 200, Nothing, 14)
                    Case Else
                        元.路径.First.原图.图片 = 数据
                End Select
                返回("图片选择_返回数据")
        End Select

    End Sub
    Public Sub 设置图源(ByVal P As String)
        图片选择.默认 = P
    End Sub

    Private Sub 背景颜色_返回颜色(颜 As CyvoTo.颜色.色彩)
        元.首项.填充 = New System.Windows.Media.SolidColorBrush(颜.色彩)
        ' 返回数据 fires here directly with target 色彩, and 返回 may fire it a second time with 组件 once
        ' its request succeeds.
        RaiseEvent 返回数据(元, 操作对象.色彩)
        返回("背景颜色_返回颜色")
    End Sub

    Private Sub 元素旋转_返回单值(默认 As Boolean, V As Single)
        元.角度 = V
        ' As with the background colour, the event is raised directly with 旋转 and may be raised
        ' again through 返回.
        RaiseEvent 返回数据(元, 操作对象.旋转)
        返回("元素旋转_返回单值")
    End Sub

    Private Sub 线框透明_返回单值(默认 As Boolean, V As Single)
        元.首项.线透 = V
        返回("线框透明_返回单值")
    End Sub

    Private Sub 背景透明_返回单值(默认 As Boolean, V As Single)
        元.首项.透明 = V
        返回("背景透明_返回单值")
    End Sub

    Private Sub 外部尺寸_返回三维(值 As CyvoTo.维度.三维)
        元.尺寸 = New Point(值.X, 值.Y)
        返回("外部尺寸_返回三维")
    End Sub

    Private Sub 内部位置_返回三维(值 As CyvoTo.维度.三维)
        Select Case 元.扩展.模式
            Case 页码扩展.内容模式.独自
                Dim p = 元.扩展.提取(元.扩展.该页)
                ' Only the origin moves; width and height are kept. For example, a region
                ' (10,20,300,200) given X=5, Y=6 becomes (5,6,300,200).
                p.矢源.区域 = New Rect(值.X, 值.Y, p.矢源.区域.Width, p.矢源.区域.Height)
            Case Else
                元.首项.原图.区域 = New Rect(值.X, 值.Y, 元.首项.原图.区域.Width, 元.首项.原图.区域.Height)
        End Select
        返回("内部位置_返回三维")
    End Sub

    Private Sub 缩放比例_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    End Sub

    Private Sub 线框颜色_返回颜色(颜 As CyvoTo.颜色.色彩)
        元.首项.线色 = New System.Windows.Media.SolidColorBrush(颜.色彩)
        返回("线框颜色_返回颜色")
    End Sub

    Private Sub 外部位置_返回三维(值 As CyvoTo.维度.三维)
        元.坐标 = New Point(值.X, 值.Y)
        返回("外部位置_返回三维")
    End Sub

#Region "所属页面"
    '--------------------------------------------------------
    Private Sub 所属页面_返回数据(类型 As String, 数据 As String)
        If 模块 = False Then
            ' An unrecognised 类型 leaves 扩展.类型 as it was, but 该页 and 页码 are still overwritten
            ' below.
            Select Case 类型
                Case "当前页"
                    元.扩展.类型 = 页码扩展.扩展类型.本页
                Case "其他页"
                    元.扩展.类型 = 页码扩展.扩展类型.他页
                Case "所有页"
                    元.扩展.类型 = 页码扩展.扩展类型.总页
                Case "奇数页"
                    元.扩展.类型 = 页码扩展.扩展类型.单页
                Case "偶数页"
                    元.扩展.类型 = 页码扩展.扩展类型.双页
                Case "自定页"
                    元.扩展.类型 = 页码扩展.扩展类型.指定
            End Select
            元.扩展.该页 = 元.扩展.总页.当前
            元.扩展.页码 = 数据
            返回("所属页面_返回数据")
        End If
    End Sub
    ''' <summary>
    ''' Turns 扩展.类型 into the 所属页面 index: 本页 0, 总页 1, 单页 2, 双页 3, 指定 4. 他页 and any other type also
    ''' give 0, so a 他页 choice shows as index 0 after 重载.
    ''' </summary>
    Private Function 所属页() As Integer
        Select Case 元.扩展.类型
            Case 页码扩展.扩展类型.本页
                Return 0
            Case 页码扩展.扩展类型.总页
                Return 1
            Case 页码扩展.扩展类型.单页
                Return 2
            Case 页码扩展.扩展类型.双页
                Return 3
            Case 页码扩展.扩展类型.指定
                Return 4
            Case Else
                Return 0
        End Select
    End Function
    Private Sub 内容模式_返回指令(指令 As String)
        Select Case 指令
            Case "统一"
                元.扩展.模式 = 页码扩展.内容模式.统一
            Case "独自"
                元.扩展.模式 = 页码扩展.内容模式.独自
        End Select
        返回("内容模式")
    End Sub

    Private Sub 内容模式_返回选择(数据 As QuaraLor.项目选择.返回数据)
        ' Index 0 selects 统一 and 1 selects 独自; any other index keeps the mode but still calls 返回.
        Select Case 数据.单选
            Case 0 : 元.扩展.模式 = 页码扩展.内容模式.统一
            Case 1 : 元.扩展.模式 = 页码扩展.内容模式.独自
        End Select
        返回("")
    End Sub
#End Region

#Region "采集控制"
    Private Sub 歧义策略_返回选择(数据 As QuaraLor.项目选择.返回数据)
        ' An index outside 0–4 leaves s at its default enum value, and that value is then stored.
        Dim s As mPotrace.TurnPolicy
        Select Case 数据.单选
            Case 0
                s = mPotrace.TurnPolicy.Black
            Case 1
                s = mPotrace.TurnPolicy.White
            Case 2
                s = mPotrace.TurnPolicy.Right
            Case 3
                s = mPotrace.TurnPolicy.Left
            Case 4
                s = mPotrace.TurnPolicy.Minority
        End Select
        Select Case 元.扩展.模式
            Case 页码扩展.内容模式.独自
                元.扩展.提取(元.扩展.该页).矢源.采集.歧意 = s
            Case Else
                元.首项.原图.采集.歧意 = s
        End Select

        返回("歧义策略_返回选择")
    End Sub

    Private Sub 歧义策略_返回指令(指令 As String)

    End Sub
    ''' <summary>
    ''' Writes the same field as 采集阈值_返回单值. This text path converts with 替换.转数字 and reports with the
    ''' default 组件 target instead of 通道.
    ''' </summary>
    Private Sub 采集阈值_返回数据(类型 As String, 数据 As String)
        Select Case 元.扩展.模式
            Case 页码扩展.内容模式.独自
                元.扩展.提取(元.扩展.该页).矢源.采集.阈值 = 替换.转数字(数据)
            Case Else
                元.首项.原图.采集.阈值 = 替换.转数字(数据)
        End Select
        返回("采集阈值_返回数据")
    End Sub
#End Region

    ''' <summary>
    ''' Keeps the image picker as wide as the whole control.
    ''' </summary>
    Private Sub 矢画图属性_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        图片选择.Width = Me.ActualWidth
    End Sub

    Private Sub 线框透明_返回数据(类型 As String, 数据 As String)
        元.首项.线透 = 替换.转数字(数据)
        返回("线框透明_返回数据")
    End Sub

    Private Sub 背景透明_返回数据(类型 As String, 数据 As String)
        元.首项.透明 = 替换.转数字(数据)
        返回("背景透明_返回数据")
    End Sub

    Private Sub 元素旋转_返回数据(类型 As String, 数据 As String)
        元.角度 = 替换.转数字(数据)
        返回("元素旋转_返回数")
    End Sub

    Private Sub 控件关联_返回数据(类型 As 加载文件.返回类型, 数据 As String)
        Select Case 类型
            Case 加载文件.返回类型.指令
                Select Case 数据
                    Case "添加关联"
                        RaiseEvent 返回指令("添加关联", 元.编号)
                    Case "控件关联"
                End Select
        End Select
    End Sub

    Private Sub 停靠规则_返回选择(数据 As QuaraLor.项目选择.返回数据)

    End Sub

    Private Sub 停靠规则_返回指令(指令 As String)

    End Sub

    ''' <summary>
    ''' Every show or hide reapplies 属性切换, so changes to 为模 or 元.为模 show up the next time visibility
    ''' changes.
    ''' </summary>
    Private Sub Me_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        Call 属性切换()
    End Sub

    Public Property 为模 As Boolean = False
    Public Sub 属性切换()
        ' Either flag hides the page and mode pickers and shows 关联设置; otherwise the reverse.
        If 元.为模 Or 为模 Then
            所属页面.Visibility = System.Windows.Visibility.Collapsed
            内容模式.Visibility = System.Windows.Visibility.Collapsed
            关联设置.Visibility = System.Windows.Visibility.Visible
        Else
            所属页面.Visibility = System.Windows.Visibility.Visible
            内容模式.Visibility = System.Windows.Visibility.Visible
            关联设置.Visibility = System.Windows.Visibility.Collapsed
        End If

    End Sub

    Private Sub 颜色处理_返回选择(数据 As QuaraLor.项目选择.返回数据)
        ' Indexes 0–8 map in order onto 颜色处理 values. Any other index leaves 改色 unchanged but still
        ' reports with target 改色.
        Select Case 数据.单选
            Case 0
                元.改色 = RalnoLio.模板.颜色处理.无处理
            Case 1
                元.改色 = RalnoLio.模板.颜色处理.去剩色
            Case 2
                元.改色 = RalnoLio.模板.颜色处理.反色
            Case 3
                元.改色 = RalnoLio.模板.颜色处理.反线框
            Case 4
                元.改色 = RalnoLio.模板.颜色处理.重制色
            Case 5
                元.改色 = RalnoLio.模板.颜色处理.反色配合重载色
            Case 6
                元.改色 = RalnoLio.模板.颜色处理.重载色分层1
            Case 7
                元.改色 = RalnoLio.模板.颜色处理.重载色分层2
            Case 8
                元.改色 = RalnoLio.模板.颜色处理.重载色分层3
        End Select
        返回("颜色处理_返回选择", 操作对象.改色)
    End Sub

    Private Sub 颜色处理_返回指令(指令 As String)

    End Sub

    ''' <summary>
    ''' Each call builds a fresh record and creates a new 全局.请求 with its own QQ_数据执行 handler, then
    ''' runs it. The record holds the operation name, the element's 编号, the caller's label in 数据,
    ''' and a target that defaults to 组件. Shadows hides any inherited member named 返回.
    ''' </summary>
    Private Shadows Sub 返回(ByVal 数据 As String, Optional ByVal 目标 As 操作对象 = 操作对象.组件)
        Dim BJ As New 全局.操作记录
        BJ.操作 = "矢量图属性返回"
        BJ.编号 = 元.编号
        BJ.数据 = 数据
        BJ.目标 = 目标
        Dim QQ As New 全局.请求 With {.CZ = BJ}
        AddHandler QQ.数据执行, AddressOf QQ_数据执行
        QQ.执行(BJ)
    End Sub

    Private Sub QQ_数据执行(可以 As Boolean, 数据 As String, 目标 As 操作对象)
        ' The notification goes on only when the request reports 可以. Dispatcher.Invoke runs 延迟执行
        ' on this control's dispatcher thread and waits for it to finish.
        If 可以 Then
            Dim dd As New RunHandler(AddressOf 延迟执行)
            Dispatcher.Invoke(dd, 数据, 目标)
        End If
    End Sub
    Public Delegate Sub RunHandler(数据 As String, 目标 As 操作对象)
    Private Sub 延迟执行(数据 As String, 目标 As 操作对象)
        Try
            ' Holding LeftAlt, LeftShift or RightShift suppresses the event, so the host is not
            ' told about that change.
            If Not Input.Keyboard.IsKeyDown(Input.Key.LeftAlt) And Not Input.Keyboard.IsKeyDown(Input.Key.LeftShift) And Not Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                RaiseEvent 返回数据(元, 目标)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    Private Sub 噪点比例_返回单值(默认 As Boolean, V As Single)
        ' Like the other sampling setters, this writes to the entry chosen by 扩展.模式 and reports
        ' with target 通道.
        Select Case 元.扩展.模式
            Case 页码扩展.内容模式.独自
                元.扩展.提取(元.扩展.该页).矢源.采集.忽略 = V
            Case Else
                元.首项.原图.采集.忽略 = V
        End Select
        返回("噪点比例_返回单值", 操作对象.通道)
    End Sub

    Private Sub 采集阈值_返回单值(默认 As Boolean, V As Single)
        Select Case 元.扩展.模式
            Case 页码扩展.内容模式.独自
                元.扩展.提取(元.扩展.该页).矢源.采集.阈值 = V
            Case Else
                元.首项.原图.采集.阈值 = V
        End Select
        返回("采集阈值_返回单值", 操作对象.通道)
    End Sub

    Private Sub 采集公差_返回单值(默认 As Boolean, V As Single)
        Select Case 元.扩展.模式
            Case 页码扩展.内容模式.独自
                元.扩展.提取(元.扩展.该页).矢源.采集.公差 = V
            Case Else
                元.首项.原图.采集.公差 = V
        End Select
        返回("采集公差_返回数据", 操作对象.通道)
    End Sub

    Private Sub 采集角阈_返回单值(默认 As Boolean, V As Single)
        Select Case 元.扩展.模式
            Case 页码扩展.内容模式.独自
                元.扩展.提取(元.扩展.该页).矢源.采集.角阈 = V
            Case Else
                元.首项.原图.采集.角阈 = V
        End Select
        返回("采集角阈_返回数据", 操作对象.通道)
    End Sub
End Class
