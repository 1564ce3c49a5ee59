' Hosts a WPF window for designing a layout module: UL raises events as controls are drawn and
' edited, and 操作技巧 keeps a list built from UL.M. Edits flow in a loop. An event arrives, its JSON
' payload is deserialized to the model type of the control, and 属性全隐 shows the matching panel in
' 属性区, which is then loaded with that object. When the panel reports back, its handler
' re-serializes the object into the matching entry of UL.M.控件库, asks UL to redraw and refreshes
' the list. Per-cell styling lives in 参.特殊格 and is pushed to UL as a whole. Saving turns UL.M and
' 参 into a module and writes its JSON into a PNG file; loading reads that text back.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading
Imports Newtonsoft.Json

Partial Public Class 模块设计器
    Inherits MoluControls.WindowBase
    Private 指令 As RalnoLio.模板.模块指令 = Nothing
    ''' <summary>
    ''' 版本 has no storage of its own: it reads and writes the 版本 of the 文特格设置 panel, and 向上/向下追加笔顺
    ''' copy it into each 部首选择器 they open.
    ''' </summary>
    Public Property 版本 As CyvoTo.软件版本
        Get
            Return Me.文特格设置.版本
        End Get
        Set(value As CyvoTo.软件版本)
            Me.文特格设置.版本 = value
        End Set
    End Property
    ''' <summary>
    ''' 手笔 is created once with the window and reused for every 选择录入 event; its 返回指令 is routed to
    ''' UL_返回指令 in the Loaded handler.
    ''' </summary>
    Private 手笔 As New 笔画录入器
    ''' <summary>
    ''' The panel fields below are created eagerly but stay out of the visual tree until 属性全隐 first
    ''' asks for their kind; only then is each added to 属性区 and its events wired, guarded by its 已加载
    ''' flag.
    ''' </summary>
    Private 文字格设置 As New 文字格属性
    Private 模块设置 As New 模块属性
    Private 文特格设置 As New 文特格属性
    Private 笔顺格设置 As New 笔顺格属性
    Private 线框设置 As New 线条属性
    Private 图片设置 As New 图片属性
    Private 矢画图设置 As New 矢画图属性
    Private 图形设置 As New 图元属性
    Private 文字设置 As New 文字属性
    Private 布局设置 As New 排版操作
    ''' <summary>
    ''' 参 holds the module-level row settings; its 列数 and 行数 are overwritten with Div's pixel width
    ''' and height before every save, and its 特殊格 list is the per-cell override store edited by
    ''' 文特格设置_返回指令, 编号录入 and the 字卡 events.
    ''' </summary>
    Public Property 参 As New RalnoLio.模板.行
    ''' <summary>
    ''' 当选组 is the set of cell ids the per-cell commands act on; 多选追加 adds to it, 多选减去 removes one
    ''' id, and a colour change in UL_返回指令 clears it.
    ''' </summary>
    Public Property 当选组 As New List(Of Long)
    ''' <summary>
    ''' O is typed as Window and is set only by 文字格设置器_IsVisibleChanged; 进入文特方格设置 shows it modally
    ''' when it is not Nothing.
    ''' </summary>
    Private O As Window = Nothing
    ''' <summary>
    ''' Maps the clicked button's Name to a drawing command for UL. Names are compared literally, so
    ''' a button whose Name is not one of these eight leaves UL.指令 as it was; the 矢量 button maps to
    ''' 矢画 and 图形 maps to 图元, so the command names differ from the button names in those two cases.
    ''' </summary>
    Private Sub RadioButton_Click(sender As Object, e As RoutedEventArgs)
        ' Handlers that begin with Tlog.写日志(Tlog.类名()) record their entry in the log before doing
        ' any work.
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Dim a = DirectCast(sender, MoluControls.MButton).Name
        Select Case a '矩形、表格、笔顺、文字、图片、矢量、图形
            Case "矩形"
                UL.指令 = RalnoLio.模板.模块指令.矩形
            Case "表格"
                UL.指令 = RalnoLio.模板.模块指令.表格
            Case "文字"
                UL.指令 = RalnoLio.模板.模块指令.文字
            Case "笔顺"
                UL.指令 = RalnoLio.模板.模块指令.笔顺
            Case "图片"
                UL.指令 = RalnoLio.模板.模块指令.图片
            Case "矢量"
                UL.指令 = RalnoLio.模板.模块指令.矢画
            Case "关联"
                UL.指令 = RalnoLio.模板.模块指令.关联
            Case "图形"
                UL.指令 = RalnoLio.模板.模块指令.图元
        End Select
    End Sub
    ''' <summary>
    ''' Sizes UL from Div and copies the same width and height into 页尺寸, 参.列数/行数 and UL.M.尺寸. It
    ''' then hands UL.M to 操作技巧 and rebuilds its list; M has to be assigned before 重载列表 so the list
    ''' is built from the current module.
    ''' </summary>
    Private Sub 模块设计器_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        Try
            AddHandler UL.返回指令, AddressOf 接收指令
            UL.Width = Div.Width
            UL.Height = Div.Height
            UL.页尺寸 = New Size(UL.Width, UL.Height)
            参.列数 = Div.Width
            参.行数 = Div.Height
            UL.M.页码 = 9999
            UL.M.尺寸 = New Size(Div.Width, Div.Height)
            操作技巧.M = UL.M
            操作技巧.重载列表()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
        ' This subscription sits outside the Try, so 手笔 is wired even if the sizing or list
        ' loading above throws; such an exception is only traced.
        AddHandler 手笔.返回指令, AddressOf UL_返回指令

    End Sub
    ''' <summary>
    ''' Topmost is derived from Visibility each time IsVisibleChanged fires, so both Hidden and
    ''' Collapsed clear it.
    ''' </summary>
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Me.Visibility = Windows.Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub
    ''' <summary>
    ''' Reverse of the Loaded sizing: when UL's size changes, Div is resized to match, and 页尺寸 plus
    ''' 参.列数/行数 are refreshed so the next save records the new dimensions. Example: if UL becomes
    ''' 800 by 600, Div becomes 800 by 600, 参.列数 = 800 and 参.行数 = 600.
    ''' </summary>
    Private Sub UL_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        Try
            Div.Width = UL.Width
            Div.Height = UL.Height
            UL.页尺寸 = New Size(UL.Width, UL.Height)
            参.列数 = UL.Width
            参.行数 = UL.Height
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Handles events raised by UL itself. Each case reads 内容.信息 as JSON of the type that event
    ''' carries; the association events and Lost_Click are accepted here but do nothing.
    ''' </summary>
    Private Sub 接收指令(指令 As RalnoLio.模板.单元事件, 内容 As RalnoLio.模板.事件内容)
        Try
            Select Case 指令
                Case RalnoLio.模板.单元事件.矢画图像
                    Try
                        属性全隐(属性类型.矢画)
                        Dim a = CyvoTo.文件.路径(, CyvoTo.文件.后缀类型.矢图)
                        ' An empty path means the prompt was dismissed; the payload is
                        ' deserialized only after a file was chosen.
                        If a <> "" Then
                            ' The payload 图元 supplies the rest of the vector's settings; a failure
                            ' anywhere in this branch is logged through Tlog.输出 by the inner Catch
                            ' and leaves the panel's object unchanged.
                            Dim A元 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图元)(内容.信息)
                            ' The chosen path replaces the source image of the vector's first item
                            ' before the object is handed to the panel, and 设置图源 then loads the
                            ' same path.
                            A元.首项.原图.图片 = a
                            Me.矢画图设置.元 = A元
                            Me.矢画图设置.设置图源(a)
                        End If
                    Catch ex As Exception
                        CyvoTo.Tlog.输出(ex)
                    End Try
                Case RalnoLio.模板.单元事件.插入图片
                    ' For a chosen image, the path is written both to the panel's current 图.图源 and
                    ' to its 图片选择 default, so the picker opens on that file.
                    Dim A = CyvoTo.文件.路径("IMG")
                    If A <> "" Then
                        Dim A图 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图片)(内容.信息)
                        A图.图源 = A
                        Me.图片设置.图.图源 = A
                        Me.图片设置.图片选择.默认 = A
                    End If
                Case RalnoLio.模板.单元事件.选择图片
                    Dim A图 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图片)(内容.信息)
                    ' Only 编号 0 leads to UL.改图片; other numbers are accepted and ignored.
                    Select Case 内容.编号
                        Case 0
                            UL.改图片(A图)
                    End Select
                Case RalnoLio.模板.单元事件.控件锁定状态变化
                    ' The lock flag is copied from the deserialized control into the 控件库 entry
                    ' with the same 编号; FindIndex gives -1 when none matches, in which case the
                    ' library is untouched but the list is still refreshed.
                    Dim a编号 As Long = 内容.编号
                    Dim a控件 = JsonConvert.DeserializeObject(Of RalnoLio.模板.控件)(内容.信息)
                    Dim index = UL.M.控件库.FindIndex(Function(x) x.编号 = a编号)
                    If index >= 0 Then
                        UL.M.控件库(index).锁定 = a控件.锁定
                    End If
                    操作技巧.M = UL.M
                    操作技巧.刷新列表(a编号, True)
                Case RalnoLio.模板.单元事件.更多关联
                Case RalnoLio.模板.单元事件.关联加入
                Case RalnoLio.模板.单元事件.Lost_Click
                Case RalnoLio.模板.单元事件.关联取消
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Dispatches operations on a single control. For 进入属性设置, the control's 数据 string is
    ''' deserialized to the model type of its 类型, the matching panel is shown through 属性全隐 and given
    ''' that object, and 重载 repaints it; the panel's later 返回数据 callback writes the edited object
    ''' back into 控件库.
    ''' </summary>
    Private Sub UL_操作(指令 As RalnoLio.模板.操作类型, 控件 As RalnoLio.模板.控件)
        Try
            Select Case 指令
                ' After a font library is created, the list is rebuilt with the control's 编号 so
                ' the new entry is included.
                Case RalnoLio.模板.操作类型.创建字库
                    操作技巧.M = UL.M
                    操作技巧.刷新列表(控件.编号, True)
                Case RalnoLio.模板.操作类型.创建新控件
                    Dim A类型 = 控件.类型
                    Select Case A类型
                        Case RalnoLio.模板.控件类型.排列网格
                        Case RalnoLio.模板.控件类型.空格子
                    End Select
                Case RalnoLio.模板.操作类型.进入属性设置
                    Select Case 控件.类型
                        Case RalnoLio.模板.控件类型.文字列
                            属性全隐(属性类型.文字格, 控件.编号)
                            Me.文字格设置.行 = JsonConvert.DeserializeObject(Of RalnoLio.模板.行)(控件.数据)
                            ' The rotation editor is seeded from the row's 角度 before 重载, so the
                            ' panel opens on the stored angle; the 笔顺列 branch seeds 表格旋转.输入
                            ' instead of .默认.
                            Me.文字格设置.表格旋转.默认 = Me.文字格设置.行.角度
                            Me.文字格设置.重载()
                        Case RalnoLio.模板.控件类型.文特格
                            属性全隐(属性类型.文特格)
                            ' 属性全隐 already shows this panel; nothing is loaded into it, because
                            ' 文特格 commands act on 当选组 and 参.特殊格 rather than on one control's data.
                            Me.文特格设置.Visibility = Visibility.Visible
                        Case RalnoLio.模板.控件类型.笔顺列
                            属性全隐(属性类型.笔顺格)
                            Me.笔顺格设置.行 = JsonConvert.DeserializeObject(Of RalnoLio.模板.笔顺)(控件.数据)
                            Me.笔顺格设置.表格旋转.输入 = Me.笔顺格设置.行.角度
                            Me.笔顺格设置.重载()
                        Case RalnoLio.模板.控件类型.线框
                            Dim a元 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图元)(控件.数据)
                            ' A 线框 control stores a 图元 whose own 类型 picks the editor. 图元类型.图元 goes
                            ' to the 图形 panel and every other value goes to the 线框 panel, so one
                            ' control kind can open two different panels.
                            Select Case a元.类型
                                Case RalnoLio.模板.图元.图元类型.图元
                                    属性全隐(属性类型.图形)
                                    Me.图形设置.元 = a元
                                    Me.图形设置.重载()
                                Case Else
                                    属性全隐(属性类型.线框)
                                    Me.线框设置.元 = a元
                                    Me.线框设置.重载()
                            End Select

                        Case RalnoLio.模板.控件类型.图片
                            属性全隐(属性类型.图片)
                            Me.图片设置.图 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图片)(控件.数据)
                            Me.图片设置.重载()
                        Case RalnoLio.模板.控件类型.文字
                            属性全隐(属性类型.文字)
                            Me.文字设置.文 = JsonConvert.DeserializeObject(Of RalnoLio.模板.文本)(控件.数据)
                            Me.文字设置.重载()
                        Case RalnoLio.模板.控件类型.矢图
                            属性全隐(属性类型.矢画)
                            Me.矢画图设置.元 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图元)(控件.数据)
                            Me.矢画图设置.重载()
                        Case RalnoLio.模板.控件类型.模板
                            属性全隐(属性类型.模块)
                            Me.模块设置.行 = JsonConvert.DeserializeObject(Of RalnoLio.模板.行)(控件.数据)
                            ' The module row's 特殊格 is copied into 参, so per-cell commands from
                            ' 文特格设置 start from this module's overrides.
                            Me.参.特殊格 = Me.模块设置.行.特殊格
                            Me.模块设置.重载()
                        Case RalnoLio.模板.控件类型.关联
                        Case RalnoLio.模板.控件类型.笔顺格
                    End Select
                ' 编辑格子 and 进入排版设置 set the panel's Visibility directly instead of calling 属性全隐.
                ' Other panels therefore keep their current visibility, and no first-use setup of
                ' the panel happens here. 尺寸重载 and 位置重载 reload only size or only position.
                Case RalnoLio.模板.操作类型.编辑格子
                    Select Case 控件.类型
                        Case RalnoLio.模板.控件类型.文字
                            Me.文字设置.文 = JsonConvert.DeserializeObject(Of RalnoLio.模板.文本)(控件.数据)
                            Me.文字设置.Visibility = Visibility.Visible
                            Me.文字设置.尺寸重载()
                        Case RalnoLio.模板.控件类型.排列网格
                        Case RalnoLio.模板.控件类型.文字列

                    End Select
                Case RalnoLio.模板.操作类型.进入排版设置
                    Select Case 控件.类型
                        Case RalnoLio.模板.控件类型.文字
                            Me.文字设置.文 = JsonConvert.DeserializeObject(Of RalnoLio.模板.文本)(控件.数据)
                            Me.文字设置.Visibility = Visibility.Visible
                            Me.文字设置.位置重载()
                        Case RalnoLio.模板.控件类型.排列网格
                        Case RalnoLio.模板.控件类型.文字列
                            Me.文字格设置.Visibility = Visibility.Visible
                            Me.文字格设置.行 = JsonConvert.DeserializeObject(Of RalnoLio.模板.行)(控件.数据)
                            Me.文字格设置.表格旋转.默认 = Me.文字格设置.行.角度
                            Me.文字格设置.位置重载()
                    End Select
                Case RalnoLio.模板.操作类型.进入文特方格设置

                    ' O is non-null only after the window passed to 文字格设置器_IsVisibleChanged became
                    ' not visible; ShowDialog blocks here until that window closes.
                    If Me.O IsNot Nothing Then Me.O.ShowDialog()
                ' Reload order: 操作技巧 gets the current UL.M first, then both the list and the
                ' module panel are rebuilt.
                Case RalnoLio.模板.操作类型.重载数据
                    操作技巧.M = UL.M
                    操作技巧.重载列表()
                    属性全隐(属性类型.模块)
                    Me.模块设置.重载()

            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Selector for 属性全隐. Each value except 未知 names one panel field; 未知 is also the default
    ''' argument and shows none of them.
    ''' </summary>
    Enum 属性类型
        文字格 = 0
        文特格 = 1
        笔顺格 = 2
        线框 = 3
        图片 = 4
        文字 = 5
        矢画 = 6
        模块 = 7
        布局 = 8
        图形 = 9
        未知 = 10
    End Enum
    ''' <summary>
    ''' Shows one property panel and hides the rest. On first use of a kind, its panel is added to
    ''' 属性区 and its events are attached in the same block that sets 已加载, so no panel is added twice
    ''' and no handler is attached twice; adding an element already in Children would throw. When
    ''' Kid is positive, 操作技巧 is refreshed for that control after the switch; with the default 0 no
    ''' refresh happens.
    ''' </summary>
    Private Sub 属性全隐(Optional 类型 As 属性类型 = 属性类型.未知, Optional Kid As Integer = 0)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Try
            Select Case 类型
                Case 属性类型.文字格
                    If Me.文字格设置.已加载 = False Then
                        ' 文字格设置 is the only panel whose 返回数据 goes to 文格_返回数据. Its 返回指令 shares
                        ' 文格_返回指令 with the 笔顺格, 线框, 图片, 图形 and 文字 panels.
                        AddHandler Me.文字格设置.返回数据, AddressOf 文格_返回数据
                        AddHandler Me.文字格设置.返回指令, AddressOf 文格_返回指令
                        Me.文字格设置.已加载 = True
                        Me.属性区.Children.Add(Me.文字格设置)
                    End If
                    Me.文字格设置.Visibility = Visibility.Visible
                    Me.文特格设置.Visibility = Visibility.Hidden
                    Me.笔顺格设置.Visibility = Visibility.Hidden
                    Me.线框设置.Visibility = Visibility.Hidden
                    Me.图片设置.Visibility = Visibility.Hidden
                    Me.文字设置.Visibility = Visibility.Hidden
                    Me.矢画图设置.Visibility = Visibility.Hidden
                    Me.模块设置.Visibility = Visibility.Hidden
                    Me.布局设置.Visibility = Visibility.Hidden
                    Me.图形设置.Visibility = Visibility.Hidden

                Case 属性类型.模块
                    If Me.模块设置.已加载 = False Then
                        AddHandler Me.模块设置.返回数据, AddressOf 模块设置_返回数据
                        Me.模块设置.已加载 = True
                        Me.属性区.Children.Add(Me.模块设置)
                    End If
                    Me.模块设置.Visibility = Visibility.Visible
                    Me.文字格设置.Visibility = Visibility.Hidden
                    Me.文特格设置.Visibility = Visibility.Hidden
                    Me.笔顺格设置.Visibility = Visibility.Hidden
                    Me.线框设置.Visibility = Visibility.Hidden
                    Me.图片设置.Visibility = Visibility.Hidden
                    Me.文字设置.Visibility = Visibility.Hidden
                    Me.矢画图设置.Visibility = Visibility.Hidden
                    Me.布局设置.Visibility = Visibility.Hidden
                    Me.图形设置.Visibility = Visibility.Hidden
                    ' Switching to the module panel also calls UL.取消多选; no other panel switch here
                    ' touches UL's selection.
                    Me.UL.取消多选()
                Case 属性类型.文特格
                    If Me.文特格设置.已加载 = False Then
                        ' 文特格设置 gets only a 返回指令 handler; all of its cell commands land in
                        ' 文特格设置_返回指令.
                        AddHandler Me.文特格设置.返回指令, AddressOf 文特格设置_返回指令
                        Me.文特格设置.已加载 = True
                        Me.属性区.Children.Add(Me.文特格设置)
                    End If
                    Me.文字格设置.Visibility = Visibility.Hidden
                    Me.文特格设置.Visibility = Visibility.Visible
                    Me.笔顺格设置.Visibility = Visibility.Hidden
                    Me.线框设置.Visibility = Visibility.Hidden
                    Me.图片设置.Visibility = Visibility.Hidden
                    Me.文字设置.Visibility = Visibility.Hidden
                    Me.矢画图设置.Visibility = Visibility.Hidden
                    Me.模块设置.Visibility = Visibility.Hidden
                    Me.布局设置.Visibility = Visibility.Hidden
                    Me.图形设置.Visibility = Visibility.Hidden
                Case 属性类型.笔顺格
                    If Me.笔顺格设置.已加载 = False Then
                        AddHandler Me.笔顺格设置.返回数据, AddressOf 笔顺格设置_返回数据
                        AddHandler Me.笔顺格设置.返回指令, AddressOf 文格_返回指令
                        Me.笔顺格设置.已加载 = True
                        Me.属性区.Children.Add(Me.笔顺格设置)
                    End If
                    Me.文字格设置.Visibility = Visibility.Hidden
                    Me.文特格设置.Visibility = Visibility.Hidden
                    Me.笔顺格设置.Visibility = Visibility.Visible
                    Me.线框设置.Visibility = Visibility.Hidden
                    Me.图片设置.Visibility = Visibility.Hidden
                    Me.文字设置.Visibility = Visibility.Hidden
                    Me.矢画图设置.Visibility = Visibility.Hidden
                    Me.模块设置.Visibility = Visibility.Hidden
                    Me.布局设置.Visibility = Visibility.Hidden
                    Me.图形设置.Visibility = Visibility.Hidden
                Case 属性类型.线框
                    If Me.线框设置.已加载 = False Then
                        AddHandler Me.线框设置.返回数据, AddressOf 线框设置_返回数据
                        AddHandler Me.线框设置.返回指令, AddressOf 文格_返回指令
                        Me.线框设置.已加载 = True
                        Me.属性区.Children.Add(Me.线框设置)
                    End If
                    Me.文字格设置.Visibility = Visibility.Hidden
                    Me.文特格设置.Visibility = Visibility.Hidden
                    Me.笔顺格设置.Visibility = Visibility.Hidden
                    Me.线框设置.Visibility = Visibility.Visible
                    Me.图片设置.Visibility = Visibility.Hidden
                    Me.文字设置.Visibility = Visibility.Hidden
                    Me.矢画图设置.Visibility = Visibility.Hidden
                    Me.模块设置.Visibility = Visibility.Hidden
                    Me.布局设置.Visibility = Visibility.Hidden
                    Me.图形设置.Visibility = Visibility.Hidden
                Case 属性类型.图片
                    If Me.图片设置.已加载 = False Then
                        AddHandler Me.图片设置.返回数据, AddressOf 图片设置_返回数据
                        AddHandler Me.图片设置.返回指令, AddressOf 文格_返回指令
                        Me.图片设置.已加载 = True
                        Me.属性区.Children.Add(Me.图片设置)
                    End If
                    Me.文字格设置.Visibility = Visibility.Hidden
                    Me.文特格设置.Visibility = Visibility.Hidden
                    Me.笔顺格设置.Visibility = Visibility.Hidden
                    Me.线框设置.Visibility = Visibility.Hidden
                    Me.图片设置.Visibility = Visibility.Visible
                    Me.文字设置.Visibility = Visibility.Hidden
                    Me.矢画图设置.Visibility = Visibility.Hidden
                    Me.模块设置.Visibility = Visibility.Hidden
                    Me.模块设置.Visibility = Visibility.Hidden
                    Me.布局设置.Visibility = Visibility.Hidden
                    Me.图形设置.Visibility = Visibility.Hidden
                Case 属性类型.图形
                    If Me.图形设置.已加载 = False Then
                        AddHandler Me.图形设置.返回数据, AddressOf 图形设置_返回数据
                        AddHandler Me.图形设置.返回指令, AddressOf 文格_返回指令
                        Me.图形设置.已加载 = True
                        Me.属性区.Children.Add(Me.图形设置)
                    End If
                    Me.文字格设置.Visibility = Visibility.Hidden
                    Me.文特格设置.Visibility = Visibility.Hidden
                    Me.笔顺格设置.Visibility = Visibility.Hidden
                    Me.线框设置.Visibility = Visibility.Hidden
                    Me.图片设置.Visibility = Visibility.Hidden
                    Me.文字设置.Visibility = Visibility.Hidden
                    Me.矢画图设置.Visibility = Visibility.Hidden
                    Me.模块设置.Visibility = Visibility.Hidden
                    Me.布局设置.Visibility = Visibility.Hidden
                    Me.图形设置.Visibility = Visibility.Visible

                Case 属性类型.文字
                    If Me.文字设置.已加载 = False Then
                        AddHandler Me.文字设置.返回数据, AddressOf 文字设置_返回数据
                        AddHandler Me.文字设置.返回指令, AddressOf 文格_返回指令
                        Me.文字设置.已加载 = True
                        Me.属性区.Children.Add(Me.文字设置)
                    End If
                    Me.文字格设置.Visibility = Visibility.Hidden
                    Me.文特格设置.Visibility = Visibility.Hidden
                    Me.笔顺格设置.Visibility = Visibility.Hidden
                    Me.线框设置.Visibility = Visibility.Hidden
                    Me.图片设置.Visibility = Visibility.Hidden
                    Me.文字设置.Visibility = Visibility.Visible
                    Me.矢画图设置.Visibility = Visibility.Hidden
                    Me.模块设置.Visibility = Visibility.Hidden
                    Me.布局设置.Visibility = Visibility.Hidden
                    Me.图形设置.Visibility = Visibility.Hidden
                Case 属性类型.矢画
                    If Me.矢画图设置.已加载 = False Then
                        AddHandler Me.矢画图设置.返回数据, AddressOf 矢画图设置_返回数据
                        Me.矢画图设置.已加载 = True
                        Me.属性区.Children.Add(Me.矢画图设置)
                    End If
                    ' 为模 is set and 属性切换 is called on every switch to this panel, not only on
                    ' first load, so the panel's mode is reapplied each time.
                    Me.矢画图设置.为模 = True
                    Me.矢画图设置.属性切换()
                    Me.文字格设置.Visibility = Visibility.Hidden
                    Me.文特格设置.Visibility = Visibility.Hidden
                    Me.笔顺格设置.Visibility = Visibility.Hidden
                    Me.线框设置.Visibility = Visibility.Hidden
                    Me.图片设置.Visibility = Visibility.Hidden
                    Me.文字设置.Visibility = Visibility.Hidden
                    Me.矢画图设置.Visibility = Visibility.Visible
                    Me.模块设置.Visibility = Visibility.Hidden
                    Me.布局设置.Visibility = Visibility.Hidden
                    Me.图形设置.Visibility = Visibility.Hidden
                ' The layout panel is only made visible here; this case does no 已加载 setup and
                ' attaches no handler.
                Case 属性类型.布局
                    Me.文字格设置.Visibility = Visibility.Hidden
                    Me.文特格设置.Visibility = Visibility.Hidden
                    Me.笔顺格设置.Visibility = Visibility.Hidden
                    Me.线框设置.Visibility = Visibility.Hidden
                    Me.图片设置.Visibility = Visibility.Hidden
                    Me.文字设置.Visibility = Visibility.Hidden
                    Me.矢画图设置.Visibility = Visibility.Hidden
                    Me.模块设置.Visibility = Visibility.Hidden
                    Me.布局设置.Visibility = Visibility.Visible
                    Me.图形设置.Visibility = Visibility.Hidden
                ' 未知, and any value without its own case, lands here and hides every panel.
                Case Else
                    Me.文字格设置.Visibility = Visibility.Hidden
                    Me.文特格设置.Visibility = Visibility.Hidden
                    Me.笔顺格设置.Visibility = Visibility.Hidden
                    Me.线框设置.Visibility = Visibility.Hidden
                    Me.图片设置.Visibility = Visibility.Hidden
                    Me.文字设置.Visibility = Visibility.Hidden
                    Me.矢画图设置.Visibility = Visibility.Hidden
                    Me.模块设置.Visibility = Visibility.Hidden
                    Me.布局设置.Visibility = Visibility.Hidden
                    Me.图形设置.Visibility = Visibility.Hidden
            End Select
            ' Kid defaults to 0, so only callers that pass a positive id, such as the 文字列 branch
            ' of 进入属性设置, trigger this refresh.
            If Kid > 0 Then 操作技巧.刷新列表(Me.UL.M, Kid)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the sender as O and clears it again when the sender is visible, so O holds a window
    ''' only while that window is not visible. If the sender is not a Window, the assignment fails
    ''' and the exception is traced.
    ''' </summary>
    Private Sub 文字格设置器_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Try
            Me.O = sender
            If Me.O.Visibility = Windows.Visibility.Visible Then
                Me.O = Nothing
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' 对象 selects which aspect a table or colour change applies to. It is passed to UL.特殊表格 and
    ''' compared with 底颜色 to decide whether a colour picker opens first.
    ''' </summary>
    Public Property 对象 As New RalnoLio.模板.操作对象
    ''' <summary>
    ''' Handles string commands from several panels. Only "添加关联" acts: it opens a 关联设置器 for control
    ''' 编号, pre-filled with the 关联 stored in that control's JSON when it can be read; "更多底格" and any
    ''' other string do nothing.
    ''' </summary>
    Private Sub 文格_返回指令(指令 As String, 编号 As Long)
        Try
            Select Case 指令
                Case "更多底格"
                Case "添加关联"
                    Dim a设置器 As New 关联设置器
                    a设置器.编号 = 编号
                    ' If 编号 is not in 控件库, the dialog still opens, holding whatever 关联器 it starts
                    ' with.
                    Dim index = UL.M.控件库.FindIndex(Function(x) x.编号 = 编号)
                    If index >= 0 Then
                        Select Case UL.M.控件库(index).类型
                            Case RalnoLio.模板.控件类型.文字列
                                ' For 文字列, 笔顺列 and 图片, a deserialization failure is caught
                                ' locally, so the dialog still opens without preset associations.
                                ' 线框 and 文字 have no local Try, so a failure there reaches the
                                ' outer Catch and no dialog is shown.
                                Try
                                    Dim A格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.行)(UL.M.控件库(index).数据)
                                    a设置器.关联器 = A格.关联
                                Catch TE As Exception
                                End Try
                            Case RalnoLio.模板.控件类型.笔顺列
                                Try
                                    Dim A笔 = JsonConvert.DeserializeObject(Of RalnoLio.模板.笔顺)(UL.M.控件库(index).数据)
                                    a设置器.关联器 = A笔.关联
                                Catch TE As Exception
                                    CyvoTo.Tlog.输出(TE)
                                End Try
                            Case RalnoLio.模板.控件类型.线框
                                Dim A元 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图元)(UL.M.控件库(index).数据)
                                a设置器.关联器 = A元.关联
                            Case RalnoLio.模板.控件类型.文字
                                Dim A文 = JsonConvert.DeserializeObject(Of RalnoLio.模板.文本)(UL.M.控件库(index).数据)
                                a设置器.关联器 = A文.关联
                            Case RalnoLio.模板.控件类型.图片
                                Try
                                    Dim A图 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图片)(UL.M.控件库(index).数据)
                                    a设置器.关联器 = A图.关联
                                Catch Ex As Exception
                                End Try

                            Case Else

                        End Select
                    End If

                    ' The dialog reports back through GL_返回指令. It is shown modeless and made
                    ' topmost after Show, and 加载 is called last so it loads with 编号 and 关联器
                    ' already set.
                    AddHandler a设置器.返回指令, AddressOf GL_返回指令
                    a设置器.Show()
                    a设置器.Topmost = True
                    a设置器.加载()
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Applies association results from 关联设置器 to the control with 内容.编号. 关联undo replaces its 关联
    ''' with an empty 关联组, and 调用关联设置 replaces it with the group in 内容.信息. Each branch round-trips
    ''' the control's 数据 through JSON, so the stored string is rebuilt from the typed object.
    ''' </summary>
    Private Sub GL_返回指令(指令 As RalnoLio.模板.单元事件, 内容 As RalnoLio.模板.事件内容)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Try
            Select Case 指令
                Case RalnoLio.模板.单元事件.关联undo
                    Dim index = UL.M.控件库.FindIndex(Function(x) x.编号 = 内容.编号)
                    If index >= 0 Then
                        Select Case UL.M.控件库(index).类型
                            Case RalnoLio.模板.控件类型.文字列
                                Try
                                    Dim A格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.行)(UL.M.控件库(index).数据)
                                    A格.关联 = New RalnoLio.模板.关联组
                                    UL.M.控件库(index).数据 = JsonConvert.SerializeObject(A格)
                                Catch TE As Exception
                                End Try
                            Case RalnoLio.模板.控件类型.笔顺列
                                Try
                                    Dim A笔 = JsonConvert.DeserializeObject(Of RalnoLio.模板.笔顺)(UL.M.控件库(index).数据)
                                    A笔.关联 = New RalnoLio.模板.关联组
                                    UL.M.控件库(index).数据 = JsonConvert.SerializeObject(A笔)
                                Catch TE As Exception
                                    CyvoTo.Tlog.输出(TE)
                                End Try
                            Case RalnoLio.模板.控件类型.线框
                                Dim A元 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图元)(UL.M.控件库(index).数据)
                                A元.关联 = New RalnoLio.模板.关联组
                                UL.M.控件库(index).数据 = JsonConvert.SerializeObject(A元)
                            Case RalnoLio.模板.控件类型.文字
                                Try
                                    Dim A文 = JsonConvert.DeserializeObject(Of RalnoLio.模板.文本)(UL.M.控件库(index).数据)
                                    A文.关联 = New RalnoLio.模板.关联组
                                    UL.M.控件库(index).数据 = JsonConvert.SerializeObject(A文)
                                Catch TE As Exception
                                End Try
                            Case RalnoLio.模板.控件类型.图片
                                Try
                                    Dim A图 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图片)(UL.M.控件库(index).数据)
                                    A图.关联 = New RalnoLio.模板.关联组
                                    UL.M.控件库(index).数据 = JsonConvert.SerializeObject(A图)
                                Catch TE As Exception
                                End Try

                        End Select
                    End If
                    ' UL.加载控件 runs even when no control matched, so UL reloads after every undo.
                    UL.加载控件("保存设定")
                Case RalnoLio.模板.单元事件.调用关联设置
                    Dim index = UL.M.控件库.FindIndex(Function(x) x.编号 = 内容.编号)
                    If index >= 0 Then
                        Select Case UL.M.控件库(index).类型
                            Case RalnoLio.模板.控件类型.文字列
                                Try
                                    Dim A格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.行)(UL.M.控件库(index).数据)
                                    A格.关联 = JsonConvert.DeserializeObject(Of RalnoLio.模板.关联组)(内容.信息)
                                    ' Besides rewriting 控件库, each branch hands the updated object
                                    ' to its panel. Every 返回数据 handler writes the panel's whole
                                    ' object back into 控件库, so the panel must hold the new group
                                    ' too.
                                    Me.文字格设置.行 = A格
                                    UL.M.控件库(index).数据 = JsonConvert.SerializeObject(A格)
                                Catch TE As Exception
                                End Try
                            Case RalnoLio.模板.控件类型.笔顺列
                                Try
                                    Dim A笔 = JsonConvert.DeserializeObject(Of RalnoLio.模板.笔顺)(UL.M.控件库(index).数据)
                                    A笔.关联 = JsonConvert.DeserializeObject(Of RalnoLio.模板.关联组)(内容.信息)
                                    Me.笔顺格设置.行 = A笔
                                    UL.M.控件库(index).数据 = JsonConvert.SerializeObject(A笔)
                                Catch TE As Exception
                                End Try
                            Case RalnoLio.模板.控件类型.线框
                                Dim A元 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图元)(UL.M.控件库(index).数据)
                                A元.关联 = JsonConvert.DeserializeObject(Of RalnoLio.模板.关联组)(内容.信息)
                                Me.线框设置.元 = A元
                                UL.M.控件库(index).数据 = JsonConvert.SerializeObject(A元)
                            Case RalnoLio.模板.控件类型.文字
                                Dim A文 = JsonConvert.DeserializeObject(Of RalnoLio.模板.文本)(UL.M.控件库(index).数据)
                                A文.关联 = JsonConvert.DeserializeObject(Of RalnoLio.模板.关联组)(内容.信息)
                                Me.文字设置.文 = A文
                                UL.M.控件库(index).数据 = JsonConvert.SerializeObject(A文)
                            Case RalnoLio.模板.控件类型.图片
                                Try
                                    Dim A图 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图片)(UL.M.控件库(index).数据)
                                    A图.关联 = JsonConvert.DeserializeObject(Of RalnoLio.模板.关联组)(内容.信息)
                                    Me.图片设置.图 = A图
                                    UL.M.控件库(index).数据 = JsonConvert.SerializeObject(A图)
                                Catch TE As Exception
                                End Try
                        End Select
                    End If
                    UL.加载控件("保存设定")
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Central handler for events from UL, and also from 手笔 and from the 部首选择器 and 解析设置器 dialogs
    ''' this method opens. Those are all wired back to it, so their results arrive here as further
    ''' events.
    ''' </summary>
    Private Sub UL_返回指令(指令 As RalnoLio.模板.单元事件, 内容 As RalnoLio.模板.事件内容)
        Try
            Select Case 指令
                Case RalnoLio.模板.单元事件.模组格子颜色改变
                    Dim a格子 = JsonConvert.DeserializeObject(Of RalnoLio.模板.单元)(内容.信息)
                    ' With 对象 set to 底颜色, the change waits for a colour picker whose 返回颜色 goes to
                    ' Cp_返回颜色; every other 对象 is applied at once through UL.特殊表格.
                    Select Case Me.对象
                        Case RalnoLio.模板.操作对象.底颜色
                            Dim Cp As New QuaraLor.颜色选择器 With {.编号 = a格子.编号}
                            AddHandler Cp.返回颜色, AddressOf Cp_返回颜色
                            Cp.ShowDialog()
                        Case Else
                            UL.特殊表格(a格子, Me.对象)
                    End Select
                    ' 当选组 is cleared on both paths; with the picker, this happens only after it
                    ' closes, since ShowDialog blocks until then.
                    Me.当选组.Clear()
                Case RalnoLio.模板.单元事件.多选追加
                    ' 替换.追加 returns the list that is assigned back to 当选组; the 文特格 panel is then
                    ' shown so its commands apply to the enlarged selection.
                    Me.当选组 = CyvoTo.替换.追加(Me.当选组, 内容.编号)
                    属性全隐(属性类型.文特格)
                Case RalnoLio.模板.单元事件.呈选加入
                    Dim a编号 As New CyvoTo.数据.编号
                    ' 分列 turns the event's single 编号 into the group of ids added to or removed
                    ' from UL.选择组; the layout panel is then shown so its alignment commands act on
                    ' that selection.
                    Dim A格 = a编号.分列(内容.编号)
                    UL.选择组 = CyvoTo.替换.追加(UL.选择组, A格)
                    属性全隐(属性类型.布局)
                Case RalnoLio.模板.单元事件.呈选取消
                    Dim a编号 As New CyvoTo.数据.编号
                    Dim A格 = a编号.分列(内容.编号)
                    UL.选择组 = CyvoTo.替换.减去(UL.选择组, A格)
                    属性全隐(属性类型.布局)
                Case RalnoLio.模板.单元事件.多选减去
                    ' List.Remove drops only the first matching id, and does nothing if the id is
                    ' absent.
                    Me.当选组.Remove(内容.编号)

                Case RalnoLio.模板.单元事件.向上追加笔顺, RalnoLio.模板.单元事件.向下追加笔顺
                    Dim B录入器 As New 部首选择器
                    AddHandler B录入器.返回指令, AddressOf UL_返回指令
                    B录入器.版本 = Me.版本
                    B录入器.关闭 = True

                    B录入器.标记号 = 内容.编号
                    ' Up maps to 笔顺上移 and down to 笔顺下移; the picker carries the original 编号 in 标记号
                    ' and the payload in 信息.
                    B录入器.事件 = IIf(指令 = RalnoLio.模板.单元事件.向上追加笔顺, RalnoLio.模板.单元事件.笔顺上移, RalnoLio.模板.单元事件.笔顺下移)
                    B录入器.信息 = 内容.信息
                    B录入器.SetBi()
                    B录入器.ShowDialog()
                ' The same 手笔 instance is used every time; its 标记号 and 信息 are overwritten before
                ' it is shown modally.
                Case RalnoLio.模板.单元事件.选择录入
                    手笔.标记号 = 内容.编号
                    手笔.信息 = 内容.信息
                    手笔.ShowDialog()
                Case RalnoLio.模板.单元事件.模板文件载入
                    Try
                        ' A malformed payload or a failure inside 单元入模组 shows a warning instead of
                        ' reaching the trace-only outer Catch.
                        Dim a单元 = JsonConvert.DeserializeObject(Of RalnoLio.模板.单元)(内容.信息)
                        UL.单元入模组(a单元)
                        UL.加载控件()
                    Catch ex As Exception
                        MoluControls.Msg.Warning(ex.Message.ToString, 200)
                    End Try
                Case RalnoLio.模板.单元事件.编号导入
                    UL.加载控件()
                Case RalnoLio.模板.单元事件.编号录入
                    ' Writes the unit's character, 状态 and 字号 into 参.特殊格, updating an entry with
                    ' the same 编号 or adding a new one. Holding Left Shift applies it to a whole
                    ' row: the id is split, its 列 is replaced by each value from 0 to 外列 - 1, and
                    ' it is recomposed. Example: 外列 = 3 yields three ids differing only in 列 (0,
                    ' 1, 2). Without Shift, only the unit's own 编号 is used. 外列 of 0 gives an empty
                    ' list and nothing changes.
                    Dim a单元 = JsonConvert.DeserializeObject(Of RalnoLio.模板.单元)(内容.信息)
                    Dim L As New List(Of Long)
                    If Keyboard.IsKeyDown(Key.LeftShift) Then
                        For i = 0 To a单元.外列 - 1
                            Dim a编号 As New CyvoTo.数据.编号
                            ' The id is decomposed afresh on each pass, so every iteration starts
                            ' from the original fields and changes only 列.
                            a编号.分解(a单元.编号)
                            a编号.列 = i
                            L.Add(a编号.合成)
                        Next
                    Else
                        L.Add(a单元.编号)
                    End If
                    ' Existing overrides keep their other fields; only 文字, 状态 and 字号 are replaced.
                    L.ForEach(Sub(D)
                                  Dim D格 = Me.参.特殊格.Find(Function(T) T.编号 = D)
                                  If D格 IsNot Nothing Then
                                      D格.文字 = a单元.卡片.汉字
                                      D格.状态 = a单元.状态
                                      D格.字号 = a单元.字号
                                  Else
                                      D格 = New RalnoLio.模板.特格 With {.编号 = D, .字号 = a单元.字号, .状态 = a单元.状态, .文字 = a单元.卡片.汉字}
                                      Me.参.特殊格.Add(D格)
                                  End If
                              End Sub)
                    UL.加载控件()
                Case RalnoLio.模板.单元事件.基本属性变化
                    ' Copies base geometry from 内容.信息 into the control's typed data. 文字列 and 笔顺列
                    ' take 行 and 列 counts, while 线框, 文字 and 图片 take 尺寸; all take 坐标 and 边界. Only
                    ' 文字列 also updates the library entry's own 坐标 and reloads its panel.
                    Dim A基 = JsonConvert.DeserializeObject(Of RalnoLio.模板.基本)(内容.信息)
                    Dim a格 = UL.M.控件库.FindIndex(Function(x) x.编号 = 内容.编号)
                    If a格 >= 0 Then
                        Select Case UL.M.控件库(a格).类型
                            Case RalnoLio.模板.控件类型.文字列
                                Try
                                    属性全隐(属性类型.文字格)
                                    Dim A行 = JsonConvert.DeserializeObject(Of RalnoLio.模板.行)(UL.M.控件库(a格).数据)
                                    A行.行数 = A基.行
                                    A行.列数 = A基.列
                                    A行.坐标 = A基.坐标
                                    A行.边界 = A基.边界
                                    UL.M.控件库(a格).坐标 = A基.坐标
                                    UL.M.控件库(a格).数据 = JsonConvert.SerializeObject(A行)
                                    Me.文字格设置.行 = A行
                                Catch TE As Exception
                                End Try
                                ' 重载 runs even if the update above failed, in which case the panel
                                ' shows whatever 行 it already held.
                                Me.文字格设置.重载()
                            Case RalnoLio.模板.控件类型.笔顺列
                                Try
                                    Dim A笔 = JsonConvert.DeserializeObject(Of RalnoLio.模板.笔顺)(UL.M.控件库(a格).数据)
                                    A笔.行数 = A基.行
                                    A笔.列数 = A基.列
                                    A笔.坐标 = A基.坐标
                                    A笔.边界 = A基.边界
                                    UL.M.控件库(a格).数据 = JsonConvert.SerializeObject(A笔)
                                Catch TE As Exception
                                    CyvoTo.Tlog.输出(TE)
                                End Try
                            Case RalnoLio.模板.控件类型.线框
                                Dim A元 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图元)(UL.M.控件库(a格).数据)
                                A元.尺寸 = A基.尺寸
                                A元.坐标 = A基.坐标
                                A元.边界 = A基.边界
                                UL.M.控件库(a格).数据 = JsonConvert.SerializeObject(A元)
                            Case RalnoLio.模板.控件类型.文字
                                Dim A文 = JsonConvert.DeserializeObject(Of RalnoLio.模板.文本)(UL.M.控件库(a格).数据)
                                A文.尺寸 = A基.尺寸
                                A文.坐标 = A基.坐标
                                A文.边界 = A基.边界
                                UL.M.控件库(a格).数据 = JsonConvert.SerializeObject(A文)
                            Case RalnoLio.模板.控件类型.图片
                                Try
                                    Dim A图 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图片)(UL.M.控件库(a格).数据)
                                    A图.尺寸 = A基.尺寸
                                    A图.坐标 = A基.坐标
                                    A图.边界 = A基.边界
                                    UL.M.控件库(a格).数据 = JsonConvert.SerializeObject(A图)
                                Catch TE As Exception
                                End Try
                        End Select
                    End If
                Case RalnoLio.模板.单元事件.锦囊
                Case RalnoLio.模板.单元事件.置换
                Case RalnoLio.模板.单元事件.录入框
                Case RalnoLio.模板.单元事件.无卡录入
                Case RalnoLio.模板.单元事件.汉字选择
                ' Opens the analysis dialog modally for the character in the payload; its results
                ' come back into this method through the handler attached below.
                Case RalnoLio.模板.单元事件.查看字卡, RalnoLio.模板.单元事件.解析设置
                    Try
                        Dim a设置器 As New 解析设置器
                        AddHandler a设置器.返回指令, AddressOf UL_返回指令
                        a设置器.编号 = 内容.编号
                        ' a单元 starts as a new 单元, so if the payload fails to deserialize, the
                        ' copies below read from that default object instead of Nothing.
                        Dim a单元 As New RalnoLio.模板.单元
                        Try
                            a单元 = JsonConvert.DeserializeObject(Of RalnoLio.模板.单元)(内容.信息)
                            ' The payload's 底格 is overridden with a DLineS named "方格".
                            a单元.底格 = New RalnoLio.DLineS With {.Name = "方格"}
                        Catch ex As Exception
                            CyvoTo.Tlog.输出(ex)
                        End Try
                        a设置器.关闭 = True
                        a设置器.解.单元.状态 = a单元.状态
                        a设置器.解.单元.卡片.编号 = a单元.卡片.编号
                        a设置器.解.单元.卡片.汉字 = a单元.卡片.汉字
                        a设置器.解.单元.字体 = a单元.字体
                        ' The dialog's unit is given a zero border. 新字 is called after all fields
                        ' are set, so it loads the character into a fully prepared unit.
                        a设置器.解.单元.边框 = New Thickness(0)

                        a设置器.解.单元.编号 = a单元.编号
                        a设置器.新字(a单元.卡片.汉字)
                        a设置器.ShowDialog()

                    Catch ex As Exception
                        MoluControls.日志.警告存档(ex)
                    End Try

                ' Both events carry a whole 单元 whose 卡片 supplies the character, picture and
                ' analysis image.
                Case RalnoLio.模板.单元事件.创建字卡, RalnoLio.模板.单元事件.选择字卡
                    Try

                        Dim D单元 As New RalnoLio.模板.单元
                        Try
                            D单元 = JsonConvert.DeserializeObject(Of RalnoLio.模板.单元)(内容.信息)
                        Catch ex As Exception
                            CyvoTo.Tlog.输出(ex)
                        End Try
                        ' A positive 编号 targets one cell. An existing override is updated with the
                        ' card's character, picture and analysis image; with no override, the
                        ' whole unit is inserted into the module instead and UL reloads. A 编号 of 0
                        ' or less applies the card to every id in 当选组, but only to ids that
                        ' already have an override; the others are skipped rather than created.
                        If 内容.编号 > 0 Then
                            Dim D格 = Me.参.特殊格.Find(Function(T) T.编号 = 内容.编号)
                            If D格 IsNot Nothing Then
                                D格.文字 = D单元.卡片.汉字
                                D格.图片 = D单元.卡片.图片
                                D格.解析 = D单元.卡片.解析.图像
                            Else
                                ' Traces the card's picture and analysis image before the unit is
                                ' inserted.
                                System.Diagnostics.Trace.WriteLine("D.卡片.图片==" & D单元.卡片.图片 & "     D.卡片.解析.图像==" & D单元.卡片.解析.图像)
                                UL.单元入模组(D单元)
                                UL.加载控件()
                            End If
                        Else
                            Me.当选组.ForEach(Sub(BH)
                                                  Dim D格 = Me.参.特殊格.Find(Function(T) T.编号 = BH)
                                                  If D格 IsNot Nothing Then
                                                      D格.文字 = D单元.卡片.汉字
                                                      D格.图片 = D单元.卡片.图片
                                                      D格.解析 = D单元.卡片.解析.图像
                                                  End If

                                              End Sub)
                        End If
                    Catch ex As Exception
                        MoluControls.日志.警告存档(ex)
                    End Try
                Case RalnoLio.模板.单元事件.部首录入
                    ' Configures a 部首选择器 for radical entry. Target and content type are both 部首,
                    ' the library string is trimmed, and 标记号 carries the cell id so the result can
                    ' be matched to its cell.
                    Dim Bu录入器 As New 部首选择器
                    AddHandler Bu录入器.返回指令, AddressOf UL_返回指令
                    Bu录入器.关闭 = True
                    Bu录入器.对象 = RalnoLio.模板.目标对象.部首
                    Bu录入器.类 = RalnoLio.模板.内容类型.部首
                    Bu录入器.库 = RalnoLio.模板.文字库.部首.Trim
                    Bu录入器.Title = "部首选择器"
                    Bu录入器.标记号 = 内容.编号
                    Bu录入器.信息 = 内容.信息
                    Bu录入器.SetBu()
                    Bu录入器.ShowDialog()
                Case RalnoLio.模板.单元事件.矢量更改
                    ' The raw payload is stored as the control's 数据 first, so 控件库 is updated
                    ' whatever the control's type. Only a 矢图 control reloads the vector panel,
                    ' with "返回矢量" passed to 重载.
                    Dim a格 = UL.M.控件库.FindIndex(Function(x) x.编号 = 内容.编号)
                    If a格 >= 0 Then
                        UL.M.控件库(a格).数据 = 内容.信息
                        属性全隐(属性类型.矢画)
                        Dim A元 As RalnoLio.模板.图元 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图元)(内容.信息)
                        Select Case UL.M.控件库(a格).类型
                            Case RalnoLio.模板.控件类型.矢图
                                Me.矢画图设置.元 = A元
                                Me.矢画图设置.重载("返回矢量")
                        End Select
                    End If
                Case RalnoLio.模板.单元事件.转有
                Case RalnoLio.模板.单元事件.转无
                Case Else
                    ' Events with no case of their own are only traced, with a timestamped class
                    ' name and the event's name.
                    System.Diagnostics.Trace.WriteLine(CyvoTo.Tlog.时间类名 & 指令.ToString)
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Colour picker result: builds a minimal 单元 holding only the cell id and a SolidColorBrush of
    ''' the chosen colour, and applies it with the current 对象. It passes False as a third argument,
    ''' which the direct call in UL_返回指令 does not.
    ''' </summary>
    Private Sub Cp_返回颜色(i As Long, s As CyvoTo.颜色.色彩)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Try
            Dim a格子 As New RalnoLio.模板.单元
            a格子.编号 = i
            a格子.背景颜色 = New SolidColorBrush(s.色彩)
            UL.特殊表格(a格子, Me.对象, False)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub FButton_Click(sender As Object, e As RoutedEventArgs)

    End Sub
    ''' <summary>
    ''' Picks a height for the property area from the visible children of G, by Name. The loop does
    ''' not stop on a match, so the last visible child in Children order decides. The result is at
    ''' least 55. With no visible child, a stays 0 and becomes 55; with 线框设置 visible it is 123; a
    ''' visible child whose Name is not listed gives 250.
    ''' </summary>
    Private Function 空间高度(G As Grid) As Integer
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Dim a As Integer = 0
        Try
            For Each c In G.Children
                If c.Visibility = Windows.Visibility.Visible Then
                    Select Case c.Name
                        Case "线框设置"
                            a = 123
                        Case "图片设置"
                            a = 160
                        Case "文字设置"
                            a = 238
                        Case "文特格设置"
                            a = 252
                        Case "文字格设置"
                            a = 368
                        Case "笔顺格设置"
                            a = 335
                        Case Else
                            a = 250
                    End Select
                End If
            Next
            a = Math.Max(55, a)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
        Return a
    End Function
    ''' <summary>
    ''' Each command edits 参.特殊格 for every id in 当选组 with the same upsert: find the 特格 with that 编号
    ''' and change the field, or add a new 特格 holding only 编号 and that field. After any case,
    ''' including unmatched ones, the whole list is pushed to UL through 特格赋值. An empty 当选组 makes
    ''' every upsert a no-op.
    ''' </summary>
    Private Sub 文特格设置_返回指令(指令 As RalnoLio.模板.单元事件, 内容 As RalnoLio.模板.事件内容)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Try

            Select Case 指令
                ' These six style commands write fixed 字样 codes (6, 7, 8, 0, 5 and 3) instead of
                ' reading a value from the payload.
                Case RalnoLio.模板.单元事件.画笔_触笔
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).字样 = 6
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.字样 = 6
                                              Me.参.特殊格.Add(A格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.方格中勾
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).字样 = 7
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.字样 = 7
                                              Me.参.特殊格.Add(A格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.方格小勾
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).字样 = 8
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.字样 = 8
                                              Me.参.特殊格.Add(A格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.工字格子
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).字样 = 0
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.字样 = 0
                                              Me.参.特殊格.Add(A格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.日字格子
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).字样 = 5
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.字样 = 5
                                              Me.参.特殊格.Add(A格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.云字格子
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).字样 = 3
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.字样 = 3
                                              Me.参.特殊格.Add(A格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.字体系统
                    ' This payload is a system-font library entry rather than a 特格; only its 字体 is
                    ' copied into each selected cell.
                    Dim a字 As QuaraLor.系统字体.字库 = JsonConvert.DeserializeObject(Of QuaraLor.系统字体.字库)(内容.信息)
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).字体 = a字.字体
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.字体 = a字.字体
                                              Me.参.特殊格.Add(A格)
                                          End If
                                      End Sub)
                ' This group of commands sets 状态 to a 内容类型 value. A cell holds one 状态, so applying
                ' another of these styles replaces the previous one.
                Case RalnoLio.模板.单元事件.竖排序号
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).状态 = RalnoLio.模板.内容类型.竖排序号
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.状态 = RalnoLio.模板.内容类型.竖排序号
                                              Me.参.特殊格.Add(A格)
                                          End If

                                      End Sub)
                Case RalnoLio.模板.单元事件.田格
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).状态 = RalnoLio.模板.内容类型.田格
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.状态 = RalnoLio.模板.内容类型.田格
                                              Me.参.特殊格.Add(A格)
                                          End If

                                      End Sub)
                Case RalnoLio.模板.单元事件.偏红井字
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).状态 = RalnoLio.模板.内容类型.井格
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.状态 = RalnoLio.模板.内容类型.井格
                                              Me.参.特殊格.Add(A格)
                                          End If

                                      End Sub)
                Case RalnoLio.模板.单元事件.空心字样
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).状态 = RalnoLio.模板.内容类型.空心
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.状态 = RalnoLio.模板.内容类型.空心
                                              Me.参.特殊格.Add(A格)
                                          End If

                                      End Sub)
                Case RalnoLio.模板.单元事件.条形字样
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).状态 = RalnoLio.模板.内容类型.条形
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.状态 = RalnoLio.模板.内容类型.条形
                                              Me.参.特殊格.Add(A格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.远字样式
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).状态 = RalnoLio.模板.内容类型.远字
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.状态 = RalnoLio.模板.内容类型.远字
                                              Me.参.特殊格.Add(A格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.井字样式
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).状态 = RalnoLio.模板.内容类型.井字
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.状态 = RalnoLio.模板.内容类型.井字
                                              Me.参.特殊格.Add(A格)
                                          End If

                                      End Sub)
                Case RalnoLio.模板.单元事件.米字样式
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).状态 = RalnoLio.模板.内容类型.米字
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.状态 = RalnoLio.模板.内容类型.米字
                                              Me.参.特殊格.Add(A格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.使用直列
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(T) T.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).状态 = RalnoLio.模板.内容类型.直列
                                          Else
                                              Dim A格 As New RalnoLio.模板.特格
                                              A格.编号 = X坐
                                              A格.状态 = RalnoLio.模板.内容类型.直列
                                              Me.参.特殊格.Add(A格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.调整格子
                    ' The 特格 read from the payload only carries the value being changed. Its own
                    ' 编号 is not used; the ids come from 当选组.
                    Dim A格 As RalnoLio.模板.特格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.特格)(内容.信息)
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(G) G.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).格子 = A格.格子
                                          Else
                                              Dim G格 As New RalnoLio.模板.特格
                                              G格.编号 = X坐
                                              G格.格子 = A格.格子
                                              Me.参.特殊格.Add(G格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.调整字色
                    Dim A格 As RalnoLio.模板.特格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.特格)(内容.信息)
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(G) G.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).字色 = A格.字色
                                          Else
                                              Dim G格 As New RalnoLio.模板.特格
                                              G格.编号 = X坐
                                              G格.字色 = A格.字色
                                              Me.参.特殊格.Add(G格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.字号变化
                    Dim A格 As RalnoLio.模板.特格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.特格)(内容.信息)
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(G) G.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).字号 = A格.字号
                                          Else
                                              Dim G格 As New RalnoLio.模板.特格
                                              G格.编号 = X坐
                                              G格.字号 = A格.字号
                                              Me.参.特殊格.Add(G格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.调整格色
                    Dim A格 As RalnoLio.模板.特格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.特格)(内容.信息)
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(G) G.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).格色 = A格.格色
                                          Else
                                              Dim G格 As New RalnoLio.模板.特格
                                              G格.编号 = X坐
                                              G格.格色 = A格.格色
                                              Me.参.特殊格.Add(G格)
                                          End If
                                      End Sub)
                ' Some commands copy paired fields together, such as 背透 with 背色 here or 叠加 with 底色
                ' and 底透 below, so those values always change as a unit.
                Case RalnoLio.模板.单元事件.调整背景
                    Dim A格 As RalnoLio.模板.特格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.特格)(内容.信息)
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(G) G.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).背透 = A格.背透
                                              Me.参.特殊格(index).背色 = A格.背色
                                          Else
                                              Dim G格 As New RalnoLio.模板.特格
                                              G格.编号 = X坐
                                              G格.背透 = A格.背透
                                              G格.背色 = A格.背色
                                              Me.参.特殊格.Add(G格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.调整描透
                    Dim A格 As RalnoLio.模板.特格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.特格)(内容.信息)
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(G) G.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).字透 = A格.字透
                                          Else
                                              Dim G格 As New RalnoLio.模板.特格
                                              G格.编号 = X坐
                                              G格.字透 = A格.字透
                                              Me.参.特殊格.Add(G格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.修正格透
                    Dim A格 As RalnoLio.模板.特格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.特格)(内容.信息)
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(G) G.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).格透 = A格.格透
                                          Else
                                              Dim G格 As New RalnoLio.模板.特格
                                              G格.编号 = X坐
                                              G格.格透 = A格.格透
                                              Me.参.特殊格.Add(G格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.调整属性
                    Dim A格 As RalnoLio.模板.特格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.特格)(内容.信息)
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(G) G.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).属性 = A格.属性
                                          Else
                                              Dim G格 As New RalnoLio.模板.特格
                                              G格.编号 = X坐
                                              G格.属性 = A格.属性
                                              Me.参.特殊格.Add(G格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.调整位移
                    Dim A格 As RalnoLio.模板.特格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.特格)(内容.信息)
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(G) G.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).位移 = A格.位移
                                          Else
                                              Dim G格 As New RalnoLio.模板.特格
                                              G格.编号 = X坐
                                              G格.位移 = A格.位移
                                              Me.参.特殊格.Add(G格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.更改笔划
                    Dim A格 As RalnoLio.模板.特格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.特格)(内容.信息)
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(G) G.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).笔划 = A格.笔划
                                          Else
                                              Dim G格 As New RalnoLio.模板.特格
                                              G格.编号 = X坐
                                              G格.笔划 = A格.笔划
                                              Me.参.特殊格.Add(G格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.更总叠加
                    Dim A格 As RalnoLio.模板.特格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.特格)(内容.信息)
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(G) G.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).叠加 = A格.叠加
                                              Me.参.特殊格(index).底色 = A格.底色
                                              Me.参.特殊格(index).底透 = A格.底透
                                          Else
                                              Dim G格 As New RalnoLio.模板.特格
                                              G格.编号 = X坐
                                              G格.叠加 = A格.叠加
                                              G格.底色 = A格.底色
                                              G格.底透 = A格.底透
                                              Me.参.特殊格.Add(G格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.调整边框
                    Dim A格 As RalnoLio.模板.特格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.特格)(内容.信息)
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(G) G.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).边框 = A格.边框
                                          Else
                                              Dim G格 As New RalnoLio.模板.特格
                                              G格.编号 = X坐
                                              G格.边框 = A格.边框
                                              Me.参.特殊格.Add(G格)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.默认规则
                    Dim A格 As RalnoLio.模板.特格 = JsonConvert.DeserializeObject(Of RalnoLio.模板.特格)(内容.信息)
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(G) G.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格(index).规则 = A格.规则
                                          Else
                                              Dim G格 As New RalnoLio.模板.特格
                                              G格.编号 = X坐
                                              G格.规则 = A格.规则
                                              Me.参.特殊格.Add(G格)
                                          End If
                                      End Sub)
                ' Removes only the overrides of selected ids; 清除格子 below drops every override
                ' regardless of selection.
                Case RalnoLio.模板.单元事件.删除格子
                    Me.当选组.ForEach(Sub(x)
                                          Dim X坐 = x
                                          Dim index = Me.参.特殊格.FindIndex(Function(G) G.编号 = X坐)
                                          If index >= 0 Then
                                              Me.参.特殊格.RemoveAt(index)
                                          End If
                                      End Sub)
                Case RalnoLio.模板.单元事件.清除格子
                    Me.参.特殊格.Clear()
                Case RalnoLio.模板.单元事件.减减列格
                    ' Removes every override in the same 行 as the first selected id. The loop runs
                    ' from the last index down, so removing an entry never shifts one not yet
                    ' visited. Example: with 当选组(0) in 行 2 and overrides in rows 1, 2, 2 and 3,
                    ' both row-2 entries go and rows 1 and 3 remain. With an empty selection
                    ' nothing is removed.
                    If Me.当选组.Count > 0 Then
                        For index = Me.参.特殊格.Count - 1 To 0 Step -1
                            Dim a格 = Me.参.特殊格(index)
                            Dim A编号 As New CyvoTo.数据.编号(a格.编号)
                            Dim B编号 As New CyvoTo.数据.编号(Me.当选组(0))
                            If B编号.行 = A编号.行 Then Me.参.特殊格.Remove(a格)
                        Next
                    End If
            End Select
            ' 特格赋值 receives the live list after every command, so UL redraws from the current
            ' overrides.
            UL.特格赋值(Me.参.特殊格)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub
    Private Sub 特格设置(指令 As RalnoLio.模板.单元事件)

    End Sub
    ''' <summary>
    ''' Wraps the row in an 操作记录 together with its JSON and runs a 请求 synchronously. Only if that
    ''' request reports 可以 = True does WG_数据执行 apply the change, using the 目标 the request hands back
    ''' as the 操作对象.
    ''' </summary>
    Private Sub 文格_返回数据(行 As RalnoLio.模板.行, 对 As RalnoLio.模板.操作对象, 提示 As String)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Try

            Dim Jd As New RalnoLio.全局.操作记录
            Jd.操作 = "文格_返回数据"
            Jd.编号 = 行.编号
            Jd.数据 = JsonConvert.SerializeObject(行)
            Dim Qr As New RalnoLio.全局.请求
            ' The handler is attached before 执行, so a callback raised during 执行 is not missed.
            AddHandler Qr.数据执行, AddressOf WG_数据执行
            Qr.执行(Jd)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The row applied is the one deserialized from the request's 数据, not the object the panel
    ''' first sent.
    ''' </summary>
    Private Sub WG_数据执行(可以 As Boolean, 数据 As String, 目标 As RalnoLio.模板.操作对象)
        Try
            If 可以 = True Then
                Dim A行 As RalnoLio.模板.行 = JsonConvert.DeserializeObject(Of RalnoLio.模板.行)(数据)
                文字格修改(A行, 目标)
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the row's JSON into 控件库 when its 编号 is found, and gives UL the current 参 before 修表格
    ''' so the redraw sees the latest per-cell overrides, then refreshes the list. Unlike the 笔顺格
    ''' and 线框 handlers, it still redraws when the 编号 is missing.
    ''' </summary>
    Private Sub 文字格修改(行 As RalnoLio.模板.行, 对 As RalnoLio.模板.操作对象)
        Try
            Dim index = UL.M.控件库.FindIndex(Function(x) x.编号 = 行.编号)
            If index >= 0 Then UL.M.控件库(index).数据 = JsonConvert.SerializeObject(行)
            UL.参 = 参
            UL.修表格(行, 对)
            操作技巧.刷新列表(UL.M, 行.编号)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub 笔顺格设置_返回数据(行 As RalnoLio.模板.笔顺, 对 As RalnoLio.模板.操作对象)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Try
            Dim index = UL.M.控件库.FindIndex(Function(x) x.编号 = 行.编号)
            ' A missing 编号 exits before UL is asked to redraw, so an unknown 笔顺 is neither stored
            ' nor drawn.
            If index >= 0 Then UL.M.控件库(index).数据 = JsonConvert.SerializeObject(行) Else Exit Sub
            UL.修笔顺(行, 对)
            操作技巧.刷新列表(UL.M, 行.编号)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub 线框设置_返回数据(元 As RalnoLio.模板.图元, 对 As RalnoLio.模板.操作对象)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Try
            Dim index = UL.M.控件库.FindIndex(Function(x) x.编号 = 元.编号)
            If index >= 0 Then UL.M.控件库(index).数据 = JsonConvert.SerializeObject(元) Else Exit Sub
            UL.修矩形(元, 对)
            操作技巧.刷新列表(UL.M, 元.编号)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Ignored unless the 图形 panel is visible. 器标 changes are stored in 控件库 but not redrawn; 图源
    ''' changes go to 存图形; every other target is redrawn by 修图形 and the list refreshed.
    ''' </summary>
    Private Sub 图形设置_返回数据(元 As RalnoLio.模板.图元, 对 As RalnoLio.模板.操作对象)
        If Me.图形设置.Visibility = Visibility.Visible Then
            Dim index = UL.M.控件库.FindIndex(Function(x) x.编号 = 元.编号)
            If index >= 0 Then
                UL.M.控件库(index).数据 = JsonConvert.SerializeObject(元)
                Trace.WriteLine("图形设置_返回数据====" & 对.ToString)

                Select Case 对
                    Case RalnoLio.模板.操作对象.器标
                    Case RalnoLio.模板.操作对象.图源
                        UL.存图形(元, 对)

                    Case Else
                        UL.修图形(元, 对)
                        操作技巧.刷新列表(UL.M, 元.编号)
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same store, redraw and refresh sequence as the 笔顺 and 线框 handlers; an unknown 编号 exits
    ''' first.
    ''' </summary>
    Private Sub 图片设置_返回数据(图 As RalnoLio.模板.图片, 对 As RalnoLio.模板.操作对象, 提示 As String)
        Try
            Dim index = UL.M.控件库.FindIndex(Function(x) x.编号 = 图.编号)
            If index >= 0 Then UL.M.控件库(index).数据 = JsonConvert.SerializeObject(图) Else Exit Sub
            UL.修图片(图, 对)
            操作技巧.刷新列表(UL.M, 图.编号)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The text is redrawn and the list refreshed even when no library entry matches its 编号.
    ''' </summary>
    Private Sub 文字设置_返回数据(文 As RalnoLio.模板.文本, 对 As RalnoLio.模板.操作对象)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Try
            Dim index = UL.M.控件库.FindIndex(Function(x) x.编号 = 文.编号)
            If index >= 0 Then UL.M.控件库(index).数据 = JsonConvert.SerializeObject(文)
            UL.修文本(文, 对)
            操作技巧.刷新列表(UL.M, 文.编号)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub GridSplitter_MouseMove(sender As Object, e As MouseEventArgs)
    End Sub
    Private Sub Border_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Try
            Dim z = UL.指令
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub 保存_Click(sender As Object, e As RoutedEventArgs)
        保存操作()
    End Sub
    ''' <summary>
    ''' Asks for a target PNG name in the module folder, defaulting to the current time from
    ''' Unix.NowToStr. On confirm, the path becomes 模块名, so Ctrl+S later overwrites it without
    ''' asking. 参 is refreshed from Div's size before 板转块 combines UL.M and 参 into the module, which
    ''' is then written without a companion text file and with 模板 = False.
    ''' </summary>
    Private Sub 保存操作()
        Dim a = New Microsoft.Win32.SaveFileDialog With {.Filter = "易字帖模块文件(*.png)|*.png", .FileName = CyvoTo.Unix.NowToStr & ".png", .InitialDirectory = RalnoLio.模板.地址库.模块地址, .AddExtension = True, .RestoreDirectory = True}
        If a.ShowDialog = True Then
            Dim D As String = a.FileName.ToString
            模块名 = D
            参.列数 = Div.Width
            参.行数 = Div.Height
            Dim m = RalnoLio.模块.板转块(UL.M, 参)
            写入模块(m, D, False, True, False)
        End If
    End Sub
    ''' <summary>
    ''' Loads a module file, then rebuilds the 操作技巧 list from UL.M. Errors inside 加载模块 are handled
    ''' there, so this Catch only covers the list rebuild.
    ''' </summary>
    Private Sub 载入_Click(sender As Object, e As RoutedEventArgs)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Try

            加载模块()
            操作技巧.M = UL.M
            操作技巧.重载列表()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub 新建_Click(sender As Object, e As RoutedEventArgs)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        ' The confirmation guards the reset; declining leaves UL.M and the list unchanged.
        If MoluControls.Msg.询问("新建模块,将会清空当前窗口的所有数据,是否继续") Then
            UL.新建模块()
            操作技巧.M = UL.M
            操作技巧.重载列表()
        End If
    End Sub
    ''' <summary>
    ''' Opens a file picker rooted in 文件夹 under the application base directory. Only a .png suffix
    ''' is accepted; a .jpg chosen through the first filter entry gets a warning. For a PNG, the
    ''' embedded text is read, every "(" is removed, the text is converted with UT转汉字 and handed to
    ''' UL.编辑模块, and 模块名 is set so Ctrl+S saves back to the same file. Any exception shows a message
    ''' box and is logged.
    ''' </summary>
    Public Sub 加载模块(Optional 文件夹 As String = "Lib\模组库")
        Dim Y As New RalnoLio.模件
        Try
            Dim D As String = New CyvoTo.Ford().GetAs(System.AppDomain.CurrentDomain.BaseDirectory & 文件夹, "模板 (*.jpg)|*.jpg|模板文件 (*.png)|*.png")
            If D <> "" Then
                Select Case CyvoTo.文件.后缀(D)
                    Case CyvoTo.文件.后缀类型.Png
                        Dim s As String = CyvoTo.EXIF.Img.读PNG(D)
                        s = s.Replace("(", "")
                        Y.地址 = D
                        Y.资源 = CyvoTo.替换.绝对路径(D)
                        ' Only the converted text in Y.数据 is passed on; the file path and the 绝对路径
                        ' result are kept on Y.
                        Y.数据 = CyvoTo.替换.UT转汉字(s)
                        UL.编辑模块(Y.数据)
                        模块名 = D
                    Case Else
                        MoluControls.Msg.Warning("该文件不是合格模块文件")
                End Select
            End If
        Catch ex As Exception
            MsgBox("该模块文件无效或已经失效，请重新选择")
            CyvoTo.Tlog.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes a module. The status text is updated first, then UL.SaveMade writes its output to 文件
    ''' with the suffix type of the path and the 模板 flag, and the module is serialized. With 同名文本
    ''' true, the JSON is also saved as 文件 &amp; ".txt". Finally, the JSON converted with 汉字转UT is
    ''' written into the same path by 写PNG. Errors show a message through Tlog.Msg.
    ''' </summary>
    Private Sub 写入模块(p As RalnoLio.模块, 文件 As String, Optional 同名文本 As Boolean = False, Optional 新图 As Boolean = True, Optional 模板 As Boolean = True)
        Try

            Dim DW As New WatitHandler(AddressOf WaitShow)
            ' Dispatcher.Invoke runs WaitShow synchronously on this window's dispatcher; WaitShow
            ' uses only the message argument.
            Dispatcher.Invoke(DW, False, "模块保存中……")
            Dim B As CyvoTo.文件.后缀类型 = CyvoTo.文件.后缀(文件)
            UL.SaveMade(文件, B, 模板)
            Dim a As String = JsonConvert.SerializeObject(p)
            If 同名文本 = True Then '保存文本
                Dim Save As New CyvoTo.WR
                Save.FileName = 文件 & ".txt"
                Save.FileValue = a
                Save.Create()
            End If
            Dim UT As String = CyvoTo.替换.汉字转UT(a)
            ' The embedded text is written after SaveMade has produced the file at the same path.
            CyvoTo.EXIF.Img.写PNG(文件, UT)
        Catch ex As Exception
            CyvoTo.Tlog.Msg(ex, "易字帖模板读写错误")
        End Try
    End Sub
    ''' <summary>
    ''' Delegate signature that lets WaitShow be invoked through the dispatcher.
    ''' </summary>
    Public Delegate Sub WatitHandler(s As Boolean, m As String)
    Private Sub WaitShow(s As Boolean, m As String)
        Me.Wait.Text = m

    End Sub
    ''' <summary>
    ''' Public entry that forwards to UL.SaveMade, with Html as the default suffix type and 模板 true;
    ''' failures are only traced.
    ''' </summary>
    Public Sub saveMade(p As String, Optional t As CyvoTo.文件.后缀类型 = CyvoTo.文件.后缀类型.Html, Optional 模板 As Boolean = True)
        Try

            UL.SaveMade(p, t, 模板)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Makes the module row the new 参 for both the window and UL, then runs a 请求 on a new thread
    ''' and returns at once. When the request reports back through 带数执行 with v = True, BD_可否执行
    ''' schedules the UL reload on the UI thread, so the reload happens after this method has
    ''' returned.
    ''' </summary>
    Private Sub 模块设置_返回数据(行 As RalnoLio.模板.行, 对 As RalnoLio.模板.操作对象, 提示 As String)
        Me.参 = 行
        UL.参 = 行
        Dim Jd As New RalnoLio.全局.操作记录
        Jd.操作 = "模块设置_返回数据"
        Jd.编号 = 行.编号
        Dim Qr As New RalnoLio.全局.请求
        Qr.CZ = Jd
        ' The record is placed in Qr.CZ because the thread start passes no argument to 执行.
        AddHandler Qr.带数执行, AddressOf BD_可否执行
        Dim A As New System.Threading.Thread(AddressOf Qr.执行)
        A.Start()
    End Sub
    Private Sub BD_可否执行(v As Boolean, Z As Integer)
        If v = True Then
            ' UI elements are bound to the thread that created them, so the reload is marshalled
            ' to the application dispatcher. SystemIdle priority makes it wait behind all other
            ' pending dispatcher work, and Invoke blocks the request thread until it has run.
            Application.Current.Dispatcher.Invoke(DispatcherPriority.SystemIdle, New Action(Sub()
                                                                                                模块设置返回数据()
                                                                                            End Sub))
        End If
    End Sub
    Private Sub 模块设置返回数据()
        Try
            UL.加载控件("模块设置返回数据")
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Like 图形设置_返回数据, ignored while the vector panel is hidden; otherwise it stores the object,
    ''' redraws it with 修矢图 and refreshes the list.
    ''' </summary>
    Private Sub 矢画图设置_返回数据(元 As RalnoLio.模板.图元, 对 As RalnoLio.模板.操作对象)
        If Me.矢画图设置.Visibility = Visibility.Visible Then
            Dim index = UL.M.控件库.FindIndex(Function(x) x.编号 = 元.编号)
            If index >= 0 Then
                UL.M.控件库(index).数据 = JsonConvert.SerializeObject(元)
                UL.修矢图(元, 对)
                操作技巧.刷新列表(UL.M, 元.编号)
            End If
        End If
    End Sub
    ''' <summary>
    ''' A left-button release on the ScrollViewer switches to the module panel and loads the
    ''' window's own 参 row into it.
    ''' </summary>
    Private Sub ScrollViewer_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Try
            属性全隐(属性类型.模块)
            Me.模块设置.行 = Me.参
            Me.模块设置.重载()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub GridSplitter_MouseEnter(sender As Object, e As MouseEventArgs)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        ' The splitter is coloured while the pointer is over it and restored on leave.
        Me.Gsplit.Background = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.金色)
    End Sub
    Private Sub GridSplitter_MouseLeave(sender As Object, e As MouseEventArgs)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Me.Gsplit.Background = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.铅白)
    End Sub
    ''' <summary>
    ''' Handles commands from the 操作技巧 list. The payload is read as a 控件行.单行 before the switch, so a
    ''' payload that does not fit that type stops every command. Most cases update 控件库 first,
    ''' refresh the list, then tell UL. 删除控件 looks the control up by 内容.编号 but tells UL by 单行.编号.
    ''' </summary>
    Private Sub 操作技巧_返回指令(指令 As RalnoLio.模板.单元事件, 内容 As RalnoLio.模板.事件内容)
        Try

            Dim A行 As 控件行.单行
            Trace.WriteLine("属性全隐(属性类型.文特格)")
            A行 = JsonConvert.DeserializeObject(Of 控件行.单行)(内容.信息)
            Select Case 指令
                Case RalnoLio.模板.单元事件.删除控件
                    属性全隐(属性类型.未知)
                    Dim index = UL.M.控件库.FindIndex(Function(x) x.编号 = 内容.编号)
                    ' The entry is removed from 控件库 before UL.删除控件 runs. The refresh passes True
                    ' here but False for the lock and visibility changes.
                    If index >= 0 Then UL.M.控件库.RemoveAt(index)
                    操作技巧.M = UL.M
                    操作技巧.刷新列表(A行.编号, True)
                    UL.删除控件(A行.编号, A行.类型)
                Case RalnoLio.模板.单元事件.控件锁定状态变化
                    Dim index = UL.M.控件库.FindIndex(Function(x) x.编号 = A行.编号)
                    If index >= 0 Then UL.M.控件库(index).锁定 = A行.锁定
                    操作技巧.M = UL.M
                    操作技巧.刷新列表(A行.编号, False)
                    UL.锁定控件(A行.编号)
                Case RalnoLio.模板.单元事件.控件状态变化
                    Dim index = UL.M.控件库.FindIndex(Function(x) x.编号 = A行.编号)
                    If index >= 0 Then UL.M.控件库(index).隐藏 = A行.隐藏
                    操作技巧.M = UL.M
                    操作技巧.刷新列表(A行.编号, False)
                    UL.隐藏控件(A行.编号)
                Case RalnoLio.模板.单元事件.控件改名
                    UL.改名(A行.编号, A行.自定义)
                Case RalnoLio.模板.单元事件.控件置顶
                    UL.置顶(A行.编号)
                Case RalnoLio.模板.单元事件.控件置底
                    UL.置底(A行.编号)
                Case RalnoLio.模板.单元事件.控件上移
                    UL.上移(A行.编号)
                Case RalnoLio.模板.单元事件.控件下移
                    UL.下移(A行.编号)
                Case RalnoLio.模板.单元事件.进入控件设置
                    ' Exceptions in these branches, including one from a missing 编号 (index -1),
                    ' are swallowed by the empty Catch. A panel switch made by 属性全隐 before the
                    ' failure stays in place.
                    Dim index = UL.M.控件库.FindIndex(Function(x) x.编号 = 内容.编号)
                    Try
                        Select Case A行.类型
                            Case RalnoLio.模板.控件类型.模板
                                属性全隐(属性类型.模块)
                                ' A 模板 control stores a whole serialized 模块; the panel receives
                                ' that module's 参 row, not the module itself.
                                Dim A块 As RalnoLio.模块 = JsonConvert.DeserializeObject(Of RalnoLio.模块)(UL.M.控件库(index).数据)
                                Me.模块设置.行 = A块.参
                                Me.模块设置.重载()
                            Case RalnoLio.模板.控件类型.文字列
                                属性全隐(属性类型.文字格)
                                Me.文字格设置.行 = JsonConvert.DeserializeObject(Of RalnoLio.模板.行)(UL.M.控件库(index).数据)
                                Me.文字格设置.重载()
                            Case RalnoLio.模板.控件类型.文特格
                                属性全隐(属性类型.文特格)
                            Case RalnoLio.模板.控件类型.笔顺列
                                属性全隐(属性类型.笔顺格)
                                Me.笔顺格设置.行 = JsonConvert.DeserializeObject(Of RalnoLio.模板.笔顺)(UL.M.控件库(index).数据)
                                Me.笔顺格设置.重载()
                            Case RalnoLio.模板.控件类型.线框
                                Dim a元 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图元)(UL.M.控件库(index).数据)
                                Select Case a元.类型
                                    Case RalnoLio.模板.图元.图元类型.图元
                                        属性全隐(属性类型.图形)
                                        Me.图形设置.元 = a元
                                        Me.图形设置.重载()
                                    Case Else
                                        属性全隐(属性类型.线框)
                                        Me.线框设置.元 = a元
                                        Me.线框设置.重载()
                                End Select
                            Case RalnoLio.模板.控件类型.矢图
                                属性全隐(属性类型.矢画)
                                Me.矢画图设置.元 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图元)(UL.M.控件库(index).数据)
                                Me.矢画图设置.Visibility = Visibility.Visible
                                Me.矢画图设置.重载()
                            Case RalnoLio.模板.控件类型.图片
                                属性全隐(属性类型.图片)
                                Me.图片设置.图 = JsonConvert.DeserializeObject(Of RalnoLio.模板.图片)(UL.M.控件库(index).数据)
                                Me.图片设置.重载()
                            Case RalnoLio.模板.控件类型.文字
                                属性全隐(属性类型.文字)
                                Me.文字设置.文 = JsonConvert.DeserializeObject(Of RalnoLio.模板.文本)(UL.M.控件库(index).数据)
                                Me.文字设置.重载()
                        End Select
                    Catch ex As Exception
                    End Try

            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes a character card into a 文字列 control's row. The target column comes from B.列, adjusted
    ''' by the row's 重复 mode. 连续列格 always uses 0. 逐格跳过 uses Int(B.列 / 列数 / (跨行 + 1)); for example,
    ''' B.列 = 13, 列数 = 3 and 跨行 = 1 give 13 / 3 / 2 ≈ 2.17, so column 2. Other modes keep B.列.
    ''' </summary>
    Private Sub 单元入字格(D As RalnoLio.模板.单元, K As RalnoLio.模板.控件, B As CyvoTo.数据.编号)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Try

            Dim a格 As RalnoLio.模板.行 = JsonConvert.DeserializeObject(Of RalnoLio.模板.行)(K.数据)
            Dim A列 As Long = B.列
            Select Case a格.重复
                Case RalnoLio.模板.重复类型.连续列格
                    A列 = 0
                Case RalnoLio.模板.重复类型.逐格跳过
                    A列 = Int(B.列 / a格.列数 / (a格.跨行 + 1))
                Case Else

            End Select
            ' In 普通 mode, the character is placed into the row's 内容 at that column and 音画赋值
            ' applies the card at the same column. In 分页 mode, the control's own 扩展 replaces the
            ' row's, and the card goes to the 补充 entry for the current page, or to the last entry
            ' when no page matches.
            Select Case a格.扩展.模式
                Case RalnoLio.模板.页码扩展.内容模式.普通
                    a格.内容 = CyvoTo.替换.位置(a格.内容, D.卡片.汉字, A列)
                    a格.音画赋值(D.卡片, A列)
                Case RalnoLio.模板.页码扩展.内容模式.分页
                    a格.扩展 = K.扩展
                    Dim [IN] = a格.扩展.补充.FindIndex(Function(x) x.页码 = a格.扩展.总页.当前)
                    If [IN] >= 0 Then
                        a格.扩展.补充([IN]).字卡赋值(D.卡片, A列)
                    Else
                        ' With an empty 补充 list, Last throws, and the change is only traced.
                        a格.扩展.补充.Last.字卡赋值(D.卡片, A列)
                    End If
            End Select
            ' The row is serialized back into K.数据, so the control object the caller passed in
            ' carries the change.
            K.数据 = JsonConvert.SerializeObject(a格)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Maps each alignment command string from the layout panel to one UL method; unknown strings
    ''' do nothing.
    ''' </summary>
    Private Sub 布局设置_返回指令(指令 As String, 编号 As Long)
        CyvoTo.Tlog.写日志(CyvoTo.Tlog.类名())
        Try
            Select Case 指令
                Case "左对齐"
                    UL.左对齐()
                Case "右对齐"
                    UL.右对齐()
                Case "中间对齐"
                    UL.中间对齐()
                Case "上对齐"
                    UL.上对齐()
                Case "下对齐"
                    UL.下对齐()
                Case "居中对齐"
                    UL.居中对齐()
                Case "水平等距"
                    UL.水平等距()
                Case "垂直等距"
                    UL.垂直等距()
                Case "间距还原"
                    UL.间距还原()
                Case "横向还原"
                    UL.横向还原()
                Case "纵向还原"
                    UL.纵向还原()
                Case "取消选择"
                    UL.取消选择()
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' PreviewKeyDown sees Ctrl+S before focused children can handle it. Modifiers must equal
    ''' Control exactly, so Ctrl+Shift+S does not save. Without a 模块名 it falls back to the Save
    ''' dialog; otherwise 参 is refreshed from Div and the module is overwritten at 模块名 with the same
    ''' arguments 保存操作 uses.
    ''' </summary>
    Private Sub 模块设计器_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.PreviewKeyDown
        If e.KeyboardDevice.Modifiers = ModifierKeys.Control And e.Key = Key.S Then
            If 模块名 = "" Then
                保存操作()
            Else
                参.列数 = Div.Width
                参.行数 = Div.Height
                Dim m = RalnoLio.模块.板转块(UL.M, 参)
                写入模块(m, 模块名, False, True, False)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Set by 保存操作 and 加载模块; while it is empty, Ctrl+S opens the Save dialog instead of writing.
    ''' </summary>
    Private 模块名 As String = ""
    Private Sub 模块设计器_PreviewKeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.PreviewKeyUp

    End Sub
End Class
