' Edits one page canvas where each placed element (table, stroke-order box, shape, vector,
' picture, text or module) exists twice: as a 模板.控件 entry in M.控件库 whose 数据 holds the model as
' JSON, and as an editor control in one of the typed lists and on MainCV. The two halves are
' matched by the composite 编号. The 建 methods create both halves, place the control at the model's
' 坐标 and raise 操作 with 新建, and the 画 methods then resize the newest control while the pointer
' moves. The 修 methods write a changed model back to its entry and redraw only the part named by
' the 操作对象, while 刷新控件 rebuilds a control from its entry's JSON.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports Newtonsoft.Json
Imports CyvoTo

Partial Public Class Div_Ul
    Inherits System.Windows.Controls.UserControl

    Private 新建 As Boolean
    ''' <summary>
    ''' Group number used by the next 建 call. 建图片 and 建文本 set it to 0 and nothing else resets it
    ''' between calls, so in 模块 mode a new stroke-order box or table reuses whatever value the
    ''' previous creation left here.
    ''' </summary>
    Private 组号 As Long

    ''' <summary>
    ''' Raised with 模板.操作类型.新建 and the new library entry as the last step of each 建 method shown
    ''' here.
    ''' </summary>
    Public Event 操作 As 操作EventHandler
    ''' <summary>
    ''' Editor controls for 图元 entries, paired with their library entries through 元.编号; the lists
    ''' below pair the same way through 元, 图, 行 or 文.
    ''' </summary>
    Private 图元组 As List(Of ED_BOX)
    Private 矢图组 As List(Of ED_VEC)
    Private 图片组 As List(Of ED_IMG)
    Private 笔顺组 As List(Of ED_BSP)
    Private 文本组 As List(Of ED_Text)
    Private 表格组 As List(Of ED_LIP)
    Private 模块组 As List(Of ED_MOK)

    ''' <summary>
    ''' Looks up the library entry with this 编号 and, by its type, overwrites the matching editor's
    ''' model with the entry's JSON, reloads it and moves it to the stored 坐标. An 编号 with no entry,
    ''' or one with no matching editor, changes nothing.
    ''' </summary>
    Public Sub 刷新控件(ByVal 编号 As Long)
        Dim 号 As New 数据.编号
        Dim 分列 = 号.分列(编号, 1)
        Dim 子编 = 号.分组(编号, 1)
        Dim 序号 As Integer = M.控件库.FindIndex(Function(x) x.编号 = 编号)
        If 序号 >= 0 Then
            Dim 控件 As 模板.控件 = M.控件库(序号)
            Select Case 控件.类型
                Case 模板.控件类型.表格
                    Dim 列 As Integer = 表格组.FindIndex(Function(x) x.行.编号 = 控件.编号)
                    Dim 表 As New ED_LIP
                    If 列 >= 0 Then
                        表 = 表格组(列)
                        表.行 = JsonConvert.DeserializeObject(Of 模板.行)(控件.数据)
                        表.加载("")
                        ' For tables and stroke-order boxes the position is set after 加载, while
                        ' the shape, vector and picture cases set it before loading.
                        Canvas.SetTop(表, 表.行.坐标.Y)
                        Canvas.SetLeft(表, 表.行.坐标.X)
                    End If
                Case 模板.控件类型.笔顺
                    Dim 列 As Integer = Me.笔顺组.FindIndex(Function(x) x.行.编号 = 控件.编号)
                    Dim 例 As New ED_BSP
                    If 列 >= 0 Then
                        例 = Me.笔顺组(列)
                        例.行 = JsonConvert.DeserializeObject(Of 模板.笔顺)(控件.数据)
                        例.加载("")
                        Canvas.SetTop(例, 例.行.坐标.Y)
                        Canvas.SetLeft(例, 例.行.坐标.X)
                    End If
                Case 模板.控件类型.图元
                    Dim 列 As Integer = 图元组.FindIndex(Function(x) x.元.编号 = 控件.编号)
                    Dim 图 As New ED_BOX
                    If 列 >= 0 Then
                        图 = 图元组(列)
                        图.元 = JsonConvert.DeserializeObject(Of 模板.图元)(控件.数据)
                        Canvas.SetTop(图, 图.元.坐标.Y)
                        Canvas.SetLeft(图, 图.元.坐标.X)
                        图.加载()
                    End If
                Case 模板.控件类型.矢图
                    Dim 列 As Integer = 矢图组.FindIndex(Function(x) x.元.编号 = 控件.编号)
                    Dim 图 As New ED_VEC
                    If 列 >= 0 Then
                        图 = 矢图组(列)
                        图.元 = JsonConvert.DeserializeObject(Of 模板.图元)(控件.数据)
                        Canvas.SetTop(图, 图.元.坐标.Y)
                        Canvas.SetLeft(图, 图.元.坐标.X)
                        图.加载("刷新控件")
                    End If
                Case 模板.控件类型.图片
                    Dim 列 As Integer = 图片组.FindIndex(Function(x) x.图.编号 = 控件.编号)
                    Dim 图 As New ED_IMG
                    If 列 >= 0 Then
                        图 = 图片组(列)
                        图.图 = JsonConvert.DeserializeObject(Of 模板.图片)(控件.数据)
                        Canvas.SetTop(图, 图.图.坐标.Y)
                        Canvas.SetLeft(图, 图.图.坐标.X)
                        图.加载(2, "", 0)
                    End If
                Case 模板.控件类型.文本
                    Dim 列 As Integer = 文本组.FindIndex(Function(x) x.文.编号 = 控件.编号)
                    If 列 >= 0 Then
                        Dim 字 = 文本组(列)
                        字.文 = JsonConvert.DeserializeObject(Of 模板.文本)(控件.数据)
                        Canvas.SetTop(字, 字.文.坐标.Y)
                        Canvas.SetLeft(字, 字.文.坐标.X)
                        字.加载("", 0)
                    End If
                ' Modules are matched by 组号 and 行号 inside the deserialized module rather than by
                ' 编号, so every ED_MOK sharing that row gets the same object. Its page number and
                ' page totals are overwritten with this page's values before each control
                ' refreshes itself with the original 编号.
                Case 模板.控件类型.模组
                    Dim 模块 As RalnoLio.模块 = JsonConvert.DeserializeObject(Of RalnoLio.模块)(控件.数据)
                    Dim 模编 As List(Of ED_MOK) = 模块组.FindAll(Function(x) x.行.组号 = 模块.行.组号 AndAlso x.行.行号 = 模块.行.行号)
                    For Each 目 In 模编
                        目.M = 模块
                        目.M.参.页码 = Me.当前页
                        目.M.参.扩展.总页.总页 = Me.总页数
                        目.M.参.扩展.总页.当前 = Me.当前页
                        目.刷新控件(编号)
                    Next
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Dispatches a placement to the matching 建 method; 模组 and any other type fall through and
    ''' create nothing. Shapes pass 0 and vectors pass False as their extra argument.
    ''' </summary>
    Public Sub 添加控件(ByVal 控件 As 模板.控件类型, ByVal 坐标 As Point, ByVal 页码 As Long)
        Select Case 控件
            Case 模板.控件类型.图元
                建矩形(页码, 坐标, 0)
            Case 模板.控件类型.表格
                建表格(页码, 坐标)
            Case 模板.控件类型.笔顺
                建笔顺(页码, 坐标)
            Case 模板.控件类型.文本
                建文本(页码, 坐标)
            Case 模板.控件类型.图片
                建图片(页码, 坐标)
            Case 模板.控件类型.矢图
                建矢图(页码, 坐标, False)
        End Select
    End Sub

    '---------------------------建控件图片------------------------------
    Private Sub 建图片(ByVal 页码 As Long, ByVal 坐标 As Point)
        组号 = 0
        ' 组号 was just forced to 0, so pictures sit in group 0 of their page and only the row
        ' number from 新行号 tells them apart.
        Dim 行号 As Long = 新行号(页码, 组号)
        Dim 行 As New 模板.图片() With {
            .页码 = 页码, .组号 = 组号,
            .行号 = 行号, .为模 = Me.模块,
            .坐标 = 坐标,
           .尺寸 = New Size(10, 10)
        }
        ' The composite id packs page, group, row and a trailing 0; the value from 合成 becomes the
        ' 编号 shared by the model, the library entry and the control.
        Dim 编号 As New 数据.编号(页码, 组号, 行号, 0)
        行.编号 = 编号.合成
        行.图源 = AppDomain.CurrentDomain.BaseDirectory & "img\LoadPicOld.jpg"
        行.区域 = New Rect() With {.X = 0, .Y = 0, .Width = 200, .Height = 150}
        行.扩展.该页 = Me.当前页
        行.扩展.页码 = Me.当前页
        ' The control joins 图片组 and its entry joins the library before it is shown and loaded.
        ' 控件更新 is then called directly with 置顶, and 操作 is raised last.
        Dim 控件 As New ED_IMG
        AddHandler 控件.返回指令, AddressOf 接收指令
        AddHandler 控件.控件更新, AddressOf 控件更新
        控件.页尺寸 = Me.页尺寸
        控件.图 = 行

        控件.类型 = DragZoom.锁定分层
        Me.图片组.Add(控件)
        Dim 库 As New 模板.控件 With {.类型 = 模板.控件类型.图片, .编号 = 行.编号, .数据 = JsonConvert.SerializeObject(行)}
        Me.M.控件库.Add(库)
        Me.MainCV.Children.Add(控件)
        控件.加载(2, "", 0)
        Canvas.SetTop(控件, 控件.图.坐标.Y)
        Canvas.SetLeft(控件, 控件.图.坐标.X)
        控件更新(模板.操作类型.置顶, 库)
        RaiseEvent 操作(模板.操作类型.新建, 库)
    End Sub

    ''' <summary>
    ''' Resizes the newest picture while dragging from its anchor 坐标 to P. The size is the absolute
    ''' distance on each axis, and when P lies left of or above the anchor, that edge moves to P so
    ''' the box spans both points. Example: anchor (100,100) and P (40,160) give a 60×60 size, Left
    ''' 40 and Top left at 100.
    ''' </summary>
    Private Sub 画图片(ByVal P As Point)
        Dim 控件 = Me.图片组.Last
        If 控件 IsNot Nothing Then
            Dim SZ As New Size(Math.Abs(P.X - 控件.图.坐标.X), Math.Abs(P.Y - 控件.图.坐标.Y))
            控件.绘制(SZ, True)
            If P.X < 控件.图.坐标.X Then Canvas.SetLeft(控件, P.X)
            If P.Y < 控件.图.坐标.Y Then Canvas.SetTop(控件, P.Y)
        End If
    End Sub
    ''' <summary>
    ''' Writes the model's JSON into the matching library entry; the editor control itself is not
    ''' reloaded here.
    ''' </summary>
    Public Sub 改图片(T As 模板.图片)
        Dim W As Integer = M.控件库.FindIndex(Function(x) x.编号 = T.编号)
        If W >= 0 Then
            M.控件库(W).数据 = JsonConvert.SerializeObject(T)
        End If
        图片组.Find(Function(x) x.图.编号 = T.编号)
    End Sub
    ''' <summary>
    ''' Writes the library entry first (JSON, plus 隐藏 derived from 可见), then updates the editor
    ''' according to this canvas's 类. The 前端 layer shows only non-background pictures and the 背景
    ''' layer only background ones; a picture of the other kind is taken off MainCV and out of 图片组
    ''' if it is there. Any other 类 shows every picture.
    ''' </summary>
    Public Sub 修图片(图 As 模板.图片, 目标 As 模板.操作对象)
        Dim W As Integer = M.控件库.FindIndex(Function(x) x.编号 = 图.编号)
        ' A new picture gets its entry, so each 加载控件 places it again, hidden while 可见 says so.
        If W < 0 Then W = M.控件库.Count : M.控件库.Add(New 模板.控件 With {.类型 = 模板.控件类型.图片, .编号 = 图.编号})
        If W >= 0 Then
            M.控件库(W).数据 = JsonConvert.SerializeObject(图)
            M.控件库(W).隐藏 = 图.可见 <> Visibility.Visible
        End If
        Dim i As Integer = 图片组.FindIndex(Function(x) x.图.编号 = 图.编号)
        Select Case 类
            Case 类型.前端
                If Not 图.背景 Then
                    Dim P As New ED_IMG
                    P.页尺寸 = Me.页尺寸
                    ' With no editor yet, a fresh ED_IMG is wired to the same two handlers as in
                    ' 建图片 and added to both the canvas and the list; otherwise the existing editor
                    ' is reused and the new instance is dropped.
                    If i < 0 Then
                        AddHandler P.返回指令, AddressOf 接收指令
                        AddHandler P.控件更新, AddressOf 控件更新
                        Me.MainCV.Children.Add(P)
                        Me.图片组.Add(P)
                    Else
                        P = 图片组(i)
                    End If
                    P.图 = 图
                    P.加载(2, "", 0)
                    Dim ww As New Size(图.尺寸.Width, 图.尺寸.Height)
                    ' Rotates about the control's centre by 图.角度 degrees, replacing any earlier
                    ' transform.
                    P.RenderTransformOrigin = New Point(0.5, 0.5)
                    P.RenderTransform = New System.Windows.Media.RotateTransform(图.角度)
                    P.类型 = DragZoom.锁定分层
                    提取控件("")
                ElseIf i >= 0 Then
                    Dim 页 = 图片组(i)
                    图片组.Remove(页)
                    MainCV.Children.Remove(页)
                End If
            Case 类型.背景
                If 图.背景 Then
                    Dim P As New ED_IMG
                    P.页尺寸 = Me.页尺寸
                    If i < 0 Then
                        AddHandler P.返回指令, AddressOf 接收指令
                        AddHandler P.控件更新, AddressOf 控件更新
                        Me.MainCV.Children.Add(P)
                        Me.图片组.Add(P)
                    Else
                        P = 图片组(i)
                    End If
                    P.图 = 图
                    P.加载(2, "", 0)
                    Dim ww As New Size(图.尺寸.Width, 图.尺寸.Height)
                    P.RenderTransformOrigin = New Point(0.5, 0.5)
                    P.RenderTransform = New System.Windows.Media.RotateTransform(图.角度)
                    P.类型 = DragZoom.锁定分层
                    提取控件("")
                ElseIf i >= 0 Then
                    Dim 页 = 图片组(i)
                    图片组.Remove(页)
                    MainCV.Children.Remove(页)
                End If
            Case Else
                Dim P As New ED_IMG
                P.页尺寸 = Me.页尺寸
                If i < 0 Then
                    AddHandler P.返回指令, AddressOf 接收指令
                    AddHandler P.控件更新, AddressOf 控件更新
                    Me.MainCV.Children.Add(P)
                    Me.图片组.Add(P)
                Else
                    P = 图片组(i)
                End If
                P.图 = 图
                P.加载(2, "", 0)
                P.RenderTransformOrigin = New Point(0.5, 0.5)
                P.RenderTransform = New System.Windows.Media.RotateTransform(图.角度)
                提取控件("")
        End Select

    End Sub

    ''' <summary>
    ''' Sends a "刷新图片" operation record through 全局.请求; pictures are refreshed only when the request
    ''' reports success through 数据执行.
    ''' </summary>
    Private Sub 刷新图片()
        Dim 操作 = New 全局.操作记录
        操作.操作 = "刷新图片"
        操作.编号 = 100000
        操作.数据 = ""
        Dim 请求 As New 全局.请求
        AddHandler 请求.数据执行, AddressOf ST_数据执行
        请求.执行(操作)
    End Sub

    Private Sub ST_数据执行(ByVal 可以 As Boolean, 数据 As String, 目标 As 模板.操作对象)
        If 可以 Then
            刷新图片操作()
        End If
    End Sub

    ''' <summary>
    ''' Reloads every full-page picture from its library JSON. Entries whose editor is missing or
    ''' not 全幅 are skipped (Return leaves only this lambda call). An exception on one entry is
    ''' swallowed, so the remaining entries still refresh.
    ''' </summary>
    Private Sub 刷新图片操作()
        Me.M.控件库.ForEach(Sub(x)
                                Select Case x.类型
                                    Case 模板.控件类型.图片
                                        Try
                                            Dim 序号 = 图片组.FindIndex(Function(Y) Y.图.编号 = x.编号 AndAlso Y.图.全幅)
                                            If 序号 < 0 Then Return
                                            Dim 图 = JsonConvert.DeserializeObject(Of 模板.图片)(x.数据)
                                            Dim 页 As New ED_IMG
                                            ' When the layer filter rejects the picture, 页 stays
                                            ' the new ED_IMG created above, which is in neither
                                            ' 图片组 nor MainCV, so the following steps leave the
                                            ' shown controls unchanged.
                                            If 类 = 类型.背景 Then
                                                If 图.背景 Then 页 = 图片组(序号)
                                            ElseIf 类 = 类型.前端 Then
                                                If Not 图.背景 Then 页 = 图片组(序号)
                                            Else
                                                页 = 图片组(序号)
                                            End If
                                            页.页尺寸 = Me.页尺寸
                                            页.从页 = Me.当前页
                                            页.图 = 图
                                            页.类型 = DragZoom.锁定分层
                                            页.加载(1, "", 0)
                                        Catch ex As Exception
                                        End Try

                                End Select
                            End Sub)
    End Sub

    '---------------------------文本控件组------------------------------
    Public Sub 建文本(ByVal 页码 As Long, ByVal 坐标 As Point, Optional ByVal 自适 As Boolean = False, Optional 类型 As 模板.文本类型 = 模板.文本类型.临时)
        组号 = 0
        ' Texts always go to group 0, like pictures; 自适 becomes the model's 适应, and the type
        ' defaults to 临时.
        Dim 行号 As Long = 新行号(页码, 组号)
        Dim 行 As New 模板.文本 With {.页码 = 页码, .组号 = 组号, .行号 = 行号, .坐标 = 坐标, .适应 = 自适, .类型 = 类型, .为模 = Me.模块}
        Dim 编号 As New 数据.编号(页码, 组号, 行号, 0)
        行.编号 = 编号.合成
        行.扩展.该页 = Me.当前页
        行.扩展.页码 = Me.当前页
        Dim 控件 As New ED_Text
        AddHandler 控件.返回指令, AddressOf 接收指令
        AddHandler 控件.控件更新, AddressOf 控件更新
        控件.文 = 行
        控件.类型 = DragZoom.锁定分层
        Me.文本组.Add(控件)

        Dim 库 As New 模板.控件 With {.类型 = 模板.控件类型.文本, .编号 = 行.编号, .数据 = JsonConvert.SerializeObject(行)}
        Me.M.控件库.Add(库)
        ' Z序 takes the library count after the add, so with four existing entries the new one gets
        ' 5.
        Me.M.控件库.Last.Z序 = Me.M.控件库.Count
        Me.MainCV.Children.Add(控件)
        Trace.WriteLine("建文本》》》参====行：" & 参.行数 & "    列：" & 参.列数)
        控件.加载("", 0)
        Canvas.SetTop(控件, 控件.文.坐标.Y)
        Canvas.SetLeft(控件, 控件.文.坐标.X)
        ' New texts and stroke-order boxes are raised to the top layer of the canvas, unlike new
        ' tables.
        CyvoTo.层控制.最高层(控件)
        RaiseEvent 操作(模板.操作类型.新建, 库)
    End Sub

    ''' <summary>
    ''' Uses the same drag sizing as 画图片 for the newest text. An empty 文本组 makes Last throw, and the
    ''' Catch swallows it, so the drag does nothing.
    ''' </summary>
    Private Sub 画文本(ByVal P As Point)
        Try
            Dim 控件 = Me.文本组.Last
            If 控件 IsNot Nothing Then

                Dim SZ As New Size(Math.Abs(P.X - 控件.文.坐标.X), Math.Abs(P.Y - 控件.文.坐标.Y))
                控件.绘制(SZ, True)
                If P.X < 控件.文.坐标.X Then Canvas.SetLeft(控件, P.X)
                If P.Y < 控件.文.坐标.Y Then Canvas.SetTop(控件, P.Y)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Updates the library JSON first. The live control then takes the new model with the current
    ''' 总页数 and is redrawn only as far as 目标 requires; targets not listed still replace the model
    ''' but redraw nothing.
    ''' </summary>
    Public Sub 修文本(文 As 模板.文本, 目标 As 模板.操作对象)
        Dim W As Integer = M.控件库.FindIndex(Function(x) x.编号 = 文.编号)
        If W >= 0 Then
            M.控件库(W).数据 = JsonConvert.SerializeObject(文)
        End If
        Dim i As Integer = 文本组.FindIndex(Function(X) X.文.编号 = 文.编号)
        If i >= 0 Then
            Dim 字 = 文本组(i)
            字.参.扩展.总页.总页 = Me.总页数
            字.文 = 文
            字.文.扩展.总页.总页 = Me.总页数
            Select Case 目标
                ' These targets concern other element kinds, so the text stops after swapping its
                ' model.
                Case 模板.操作对象.图元, 模板.操作对象.图片, 模板.操作对象.采集
                    Return
                Case 模板.操作对象.全部
                    字.加载("", 0)
                Case 模板.操作对象.表格
                    提取控件("")
                Case 模板.操作对象.内容
                    字.赋值()
                Case 模板.操作对象.角度
                    字.RenderTransformOrigin = New Point(0.5, 0.5)
                    字.RenderTransform = New System.Windows.Media.RotateTransform(文.角度)
                Case 模板.操作对象.文字
                    字.赋值()
                Case 模板.操作对象.布局
                    字.更新()
                ' Rebuilds annotations from the 内容 of every text entry in the library, which
                ' already holds this text's new JSON, saves them, then fully reloads the text.
                Case 模板.操作对象.标注
                    Dim B As New 标注
                    M.控件库.FindAll(Function(x) x.类型 = 模板.控件类型.文本).ForEach(Sub(x) B.整理(JsonConvert.DeserializeObject(Of 模板.文本)(x.数据).内容))
                    B.保存()
                    字.加载("", 0)
            End Select

        End If

    End Sub

    ''' <summary>
    ''' When 模块 is False, each stroke-order box opens a new group on the page; in 模块 mode it joins
    ''' the group held in 组号.
    ''' </summary>
    Public Sub 建笔顺(ByVal 页码 As Long, ByVal 坐标 As Point, Optional 起点 As Long = 0)
        If Not Me.模块 Then 组号 = 新组号(页码)
        Dim 行号 As Long = 新行号(页码, 组号)
        Dim 行 As New 模板.笔顺 With {.页码 = 页码, .组号 = 组号, .行号 = 行号, .为模 = Me.模块, .坐标 = 坐标, .例字 = True}
        Dim 编号 As New 数据.编号(页码, 组号, 行号, 0)
        行.编号 = 编号.合成
        行.扩展.该页 = Me.当前页
        行.扩展.页码 = Me.当前页
        Dim 控件 As New ED_BSP
        控件.版本 = 版本
        AddHandler 控件.返回指令, AddressOf 接收指令
        AddHandler 控件.控件更新, AddressOf 控件更新
        控件.行 = 行

        控件.类型 = DragZoom.锁定分层
        控件.可选 = True
        Me.笔顺组.Add(控件)
        Dim 库 As New 模板.控件 With {.类型 = 模板.控件类型.笔顺, .编号 = 行.编号, .数据 = JsonConvert.SerializeObject(行)}
        Me.M.控件库.Add(库)
        Me.M.控件库.Last.Z序 = Me.M.控件库.Count

        Me.MainCV.Children.Add(控件)
        控件.加载("", 0)
        Canvas.SetTop(控件, 控件.行.坐标.Y)
        Canvas.SetLeft(控件, 控件.行.坐标.X)
        CyvoTo.层控制.最高层(控件)
        RaiseEvent 操作(模板.操作类型.新建, 库)
    End Sub

    Private Sub 画笔顺(ByVal P As Point)
        Try
            Dim 控件 = Me.笔顺组.Last
            If 控件 IsNot Nothing Then

                Dim SZ As New Size(Math.Abs(P.X - 控件.行.坐标.X), Math.Abs(P.Y - 控件.行.坐标.Y))
                控件.绘制(SZ, True)
                If P.X < 控件.行.坐标.X Then Canvas.SetLeft(控件, P.X)
                If P.Y < 控件.行.坐标.Y Then Canvas.SetTop(控件, P.Y)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Outside 模块 mode, the library stores the row produced by 模板.新行(行, 0) after clearing that
    ''' row's 特殊格, while the live control receives 行. 表格 and 全部 reload fully and rerun 提取控件, 内容 and
    ''' 笔顺 only reassign, and other targets stop after setting the model.
    ''' </summary>
    Public Sub 修笔顺(行 As 模板.笔顺, 目标 As 模板.操作对象, Optional 提示 As String = "")
        Dim W As Integer = M.控件库.FindIndex(Function(x) x.编号 = 行.编号)
        If W >= 0 Then
            If Not Me.模块 Then
                Dim 操作行 = 模板.新行(行, 0)
                操作行.特殊格.Clear()
                M.控件库(W).数据 = JsonConvert.SerializeObject(操作行)
            Else
                M.控件库(W).数据 = JsonConvert.SerializeObject(行)
            End If
        End If
        Dim i As Integer = Me.笔顺组.FindIndex(Function(X) X.行.编号 = 行.编号)

        If i >= 0 Then
            Dim n = Me.笔顺组(i)
            n.行 = 行
            Select Case 目标
                Case 模板.操作对象.表格
                    n.加载(提示 & ">>>修笔顺", 0)
                    提取控件("")
                Case 模板.操作对象.内容
                    n.赋值()
                Case 模板.操作对象.角度
                    n.RenderTransformOrigin = New Point(0.5, 0.5)
                    n.RenderTransform = New System.Windows.Media.RotateTransform(行.角度)
                Case 模板.操作对象.笔顺
                    n.赋值()
                Case 模板.操作对象.全部
                    n.加载(提示 & ">>>修笔顺", 0)
                    提取控件("")
                Case Else
                    Return
            End Select
        End If

    End Sub

    '---------------------------建控件表格------------------------------
    Public Sub 建表格(ByVal 页码 As Long, ByVal 坐标 As Point, Optional 起点 As Long = 0)
        ' Tables follow the same group rule as stroke-order boxes. Their defaults are an empty 锁定,
        ' 可调 "-1", zero 框距, a 花白 row background over a white overall background, and the sample
        ' text 示例文字.
        If Not Me.模块 Then 组号 = 新组号(页码)
        Dim 行号 As Long = 新行号(页码, 组号)
        Dim 行 As New 模板.行 With {.页码 = 页码, .组号 = 组号, .行号 = 行号, .为模 = Me.模块, .坐标 = 坐标, .锁定 = "", .可调 = "-1", .框距 = New Thickness(0), .背景颜色 = 颜色.笔刷(颜色.中国.花白), .整体背色 = 颜色.白色笔刷}
        Dim 编号 As New 数据.编号(页码, 组号, 行号, 0)
        行.编号 = 编号.合成
        行.内容 = "示例文字"
        行.扩展.该页 = Me.当前页
        行.扩展.页码 = Me.当前页
        Dim 控件 As New ED_LIP
        控件.版本 = 版本
        AddHandler 控件.返回指令, AddressOf 接收指令
        AddHandler 控件.控件更新, AddressOf 控件更新
        控件.行 = 行
        控件.类型 = DragZoom.锁定分层
        表格组.Add(控件)
        ' Only tables also record 坐标 on the library entry itself. They are built with 新建 rather
        ' than 加载 and are not raised to the top layer.
        Dim 库 As New 模板.控件 With {.类型 = 模板.控件类型.表格, .编号 = 行.编号, .坐标 = 坐标, .数据 = JsonConvert.SerializeObject(行)}
        Me.M.控件库.Add(库)
        Me.M.控件库.Last.Z序 = Me.M.控件库.Count
        Me.MainCV.Children.Add(控件)
        Trace.WriteLine("建表格》》》参====行：" & 参.行数 & "    列：" & 参.列数)
        控件.新建()
        Canvas.SetTop(控件, 控件.行.坐标.Y)
        Canvas.SetLeft(控件, 控件.行.坐标.X)
        RaiseEvent 操作(模板.操作类型.新建, 库)
    End Sub

    ''' <summary>
    ''' Uses the same drag sizing as the other 画 methods for the newest table, passing "画表格" as the
    ''' caller tag to 绘制.
    ''' </summary>
    Private Sub 画表格(ByVal P As Point)
        Try
            Dim 控件 = Me.表格组.Last
            If 控件 IsNot Nothing Then

                Dim SZ As New Size(Math.Abs(P.X - 控件.行.坐标.X), Math.Abs(P.Y - 控件.行.坐标.Y))
                控件.绘制(SZ, True, "画表格")
                If P.X < 控件.行.坐标.X Then Canvas.SetLeft(控件, P.X)
                If P.Y < 控件.行.坐标.Y Then Canvas.SetTop(控件, P.Y)
            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
