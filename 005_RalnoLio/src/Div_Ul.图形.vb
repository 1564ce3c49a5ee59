' Places, resizes and updates the drawn elements and tables of a page canvas. Each element is kept
' twice: as a JSON record in M.控件库 and as a live control in one of the lists (表格组, 模块组, 矢图组, 图元组,
' 笔顺组) and on MainCV. The 建 methods create both the record and the control. The 画 methods stretch
' the newest control while the pointer moves. The 修 methods write the new data into the record
' first and then refresh the control for the chosen 操作对象. Events from child controls pass through
' 接收指令 and go up to the main window as 返回指令.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices.WindowsRuntime
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Effects
Imports Newtonsoft.Json
Imports System.Diagnostics.Trace
Partial Public Class Div_Ul
    Inherits UserControl

    Public Event 返回指令 As 返回指令EventHandler '返回主窗体
    Property 模块 As Boolean '作为模块的表格，模板或模组
    Property 指令 As 模板.模块指令
    ''' <summary>
    ''' Stamped into the 扩展 of each element created here, as 该页 and 页码 (and as 总页.当前 for module
    ''' copies).
    ''' </summary>
    Property 当前页 As Integer
    ''' <summary>
    ''' Copied into 扩展.总页.总页 of each module copy that 修模块 creates.
    ''' </summary>
    Property 总页数 As Integer

    ''' <summary>
    ''' Row parameters shared by the tables. 修表格 hands this object to each table it refreshes, and
    ''' 特格赋值 replaces its 特殊格.
    ''' </summary>
    Property 参 As 模板.行
    Property M As 模板
    ''' <summary>The canvas's background: Nothing lets the clicks on empty page through to the cells below.</summary>
    Property 背景 As SolidColorBrush
        Get
            Return MainCV.Background
        End Get
        Set(value As SolidColorBrush)
            MainCV.Background = value
        End Set
    End Property

    ''' <summary>
    ''' Syncs a module's stored data and its on-canvas copies to the row 行. Copies with 序号 1 to 总数−1
    ''' must exist, and any with a higher 序号 are dropped. For example, with 总数 = 4, copies 1, 2 and
    ''' 3 are ensured and a copy with 序号 5 is removed. The 目标 and 提示 parameters are not read.
    ''' </summary>
    Public Sub 修模块(行 As 模板.行, 目标 As 模板.操作对象, Optional 提示 As String = "")
        ' The record is found by a text search of its serialized JSON for "行" plus the padded 序号
        ' and a closing quote, not by 编号. If no record matches, nothing is changed.
        Dim 找行 As Integer = M.控件库.FindIndex(Function(x) x.数据.Contains("行" & CyvoTo.替换.序列加字串(行.序号, "0") & """"))
        If 找行 >= 0 Then
            '修改原模板数据，修改M.控件库（已修改），M再根据M.控件库返回模块控件到新的模板中显示。控件数据为M的数据，原数据应该一致。
            Dim M As 模块 = JsonConvert.DeserializeObject(Of 模块)(Me.M.控件库(找行).数据)
            ' Only 参 is replaced. The rest of the stored module is kept as it was deserialized.
            M.参 = 行
            Me.M.控件库(找行).数据 = JsonConvert.SerializeObject(M)

            Me.M.控件库(找行).扩展 = 行.扩展
            '修改ED_MOK
            Dim 找模块组 As List(Of ED_MOK) = Me.模块组.FindAll(Function(x) x.M.编号 = M.编号)

            For i As Integer = 1 To 行.行列.总数 - 1
                Dim mk As Integer = 找模块组.FindIndex(Function(x) x.序号 = i)
                ' A missing copy is built from the same deserialized M. Its page fields are then
                ' set from this canvas's paging state.
                If mk < 0 Then
                    Dim KO As New 模板.控件
                    KO.类型 = 模板.控件类型.模组
                    KO.编号 = M.编号
                    KO.数据 = JsonConvert.SerializeObject(M)
                    Dim mok As New ED_MOK
                    mok.M = M
                    mok.M.参.扩展.总页.总页 = 总页数
                    mok.M.参.扩展.总页.当前 = 当前页
                    mok.M.参.扩展.页码 = 行.扩展.页码
                    mok.M.参.扩展.该页 = 当前页
                    mok.序号 = i
                    mok.类型 = DragZoom.锁定分层
                    AddHandler mok.返回指令, AddressOf 接收指令
                    AddHandler mok.控件更新, AddressOf 控件更新
                    Me.模块组.Add(mok)
                    找模块组.Add(mok)
                    Me.MainCV.Children.Add(mok)
                End If
            Next
            ' Removing from Me.模块组 here is allowed because the loop runs over the separate 找模块组
            ' list.
            For Each mok As ED_MOK In 找模块组
                If mok.序号 >= 行.行列.总数 Then
                    Me.MainCV.Children.Remove(mok)
                    Me.模块组.Remove(mok)
                End If
            Next

            找模块组 = Me.模块组.FindAll(Function(x) x.M.编号 = 行.编号)
            For Each mok As ED_MOK In 找模块组
                mok.M.参 = 行
                If mok.序号 >= 行.行列.总数 Then
                    mok.Visibility = Visibility.Collapsed
                    Try
                        Me.MainCV.Children.Remove(mok)
                        找模块组.Remove(mok)
                        Me.模块组.Remove(mok)
                    Catch ex As Exception

                    End Try
                Else
                    Exit For

                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Writes row 行 back to its record and then refreshes the matching table control according to
    ''' 目标. 提示 only reaches the 表格 case as part of the load tag.
    ''' </summary>
    Public Sub 修表格(行 As 模板.行, 目标 As 模板.操作对象, Optional 提示 As String = "")
        Dim 找行 As Integer = M.控件库.FindIndex(Function(x) x.数据.Contains("行" & CyvoTo.替换.序列加字串(行.序号, "0") & """"))
        If 找行 >= 0 Then
            If Not Me.模块 Then
                ' Outside module mode a copy from 新行 is stored without its special cells. In
                ' module mode the row is stored unchanged.
                Dim Ln As 模板.行 = 模板.新行(行, 0)
                Ln.特殊格.Clear() '不应写入控件库
                Me.M.控件库(找行).数据 = JsonConvert.SerializeObject(Ln)
            Else
                Me.M.控件库(找行).数据 = JsonConvert.SerializeObject(行)
            End If
        End If
        ' The live table is found by 行.编号, independently of whether a record was found above.
        Dim LP As Integer = Me.表格组.FindIndex(Function(x) x.行.编号 = 行.编号)
        If LP >= 0 Then
            Dim L As ED_LIP = Me.表格组(LP)
            L.行 = 行

            L.参 = Me.参
            Select Case 目标
                Case 模板.操作对象.全部, 模板.操作对象.位置
                    L.加载("", 0)
                    Dim J As Size = New Size(L.LIP.Width, L.LIP.Height)
                    L.RenderTransformOrigin = New Point(0.5, 0.5)
                    L.RenderTransform = New RotateTransform(行.角度)
                    ' A full or position reload resets every special cell's background to 可调笔刷
                    ' before the controls are collected again.
                    L.行.特殊格.ForEach(Sub(x) x.背色 = CyvoTo.颜色.可调笔刷)
                    提取控件("")
                Case 模板.操作对象.表格
                    L.加载(提示 & ":修表格:表格", 0)
                    提取控件("")
                Case 模板.操作对象.内容
                    ' Content changes rebuild the row's audio/image content first and then redraw
                    ' only the text.
                    L.行.内容转音画("", 0, 2)
                    L.文字()
                Case 模板.操作对象.文字
                    L.文字()
                Case 模板.操作对象.背景
                    L.行.特殊格.ForEach(Sub(x) x.背色 = CyvoTo.颜色.可调笔刷)
                    L.加载("", 0)
                    Return
                Case 模板.操作对象.角度
                    L.RenderTransformOrigin = New Point(0.5, 0.5)
                    L.RenderTransform = New RotateTransform(行.角度)
                Case 模板.操作对象.例字
                    L.文字()
                Case 模板.操作对象.描红
                    L.文字()
                Case 模板.操作对象.空心
                    L.文字()
                Case 模板.操作对象.解析
                    L.文字()
                Case 模板.操作对象.空白
                    L.文字()
                Case 模板.操作对象.笔势
                    L.文字()
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Returns the highest 页数 among all records in 控件库.
    ''' </summary>
    Public Function 最大页() As Integer
        Return Me.M.控件库.Max(Function(x) x.页数)
    End Function

    ''' <summary>
    ''' Creates a vector-image element at 坐标 on page 页码 and registers both its record and its ED_VEC
    ''' control. 绘制 is passed to the control as 新建.
    ''' </summary>
    Private Sub 建矢图(页码 As Long, 坐标 As Point, Optional 绘制 As Boolean = False) '新建图形时_坐标起点
        Try
            ' In module mode the current 组号 is reused, so all elements made while designing a
            ' module share one group.
            If Not Me.模块 Then 组号 = 新组号(页码) '组号属于主窗体层级，应该在模块设计时不变，才能把圆圈识别组合加进去的功能制作出来。

            Dim 行号 As Long = 新行号(页码, 组号)
            Dim T As New 模板.图元
            With T
                .页码 = 页码
                .组号 = 组号
                .行号 = 行号
                .为模 = Me.模块
                .坐标 = 坐标
                .类型 = 模板.图元.图元类型.矢化
                ' The element 编号 is composed from page, group and row, with a last part of 0. 新组号
                ' and 新行号 read these fields back through 分野.
                .编号 = New CyvoTo.数据.编号(页码, 组号, 行号, 0).合成
                .扩展.该页 = Me.当前页
                .扩展.页码 = Me.当前页
            End With

            Dim E As New ED_VEC
            AddHandler E.返回指令, AddressOf 接收指令
            AddHandler E.控件更新, AddressOf 控件更新
            E.新建 = 绘制
            E.元 = T
            E.类型 = DragZoom.锁定分层
            矢图组.Add(E)
            Dim C As New 模板.控件()
            C.类型 = 模板.控件类型.矢图
            C.编号 = T.编号
            C.数据 = JsonConvert.SerializeObject(T)
            Me.M.控件库.Add(C)
            ' Z序 equals the new record count, so the new element takes the highest order so far.
            Me.M.控件库.Last.Z序 = Me.M.控件库.Count
            Me.MainCV.Children.Add(E)
            E.加载("建矢图")
            ' Position comes from the anchor point. 画矢图 later moves Left/Top when the drag goes up
            ' or left.
            Canvas.SetTop(E, E.元.坐标.Y)
            Canvas.SetLeft(E, E.元.坐标.X)
            ' Failures are logged, and 操作 is raised only if every step before it succeeded.
            RaiseEvent 操作(模板.操作类型.新建, C)
        Catch ex As Exception
            CyvoTo.Tlog.输出(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stretches the newest ED_VEC so that it spans from its anchor 坐标 to pointer P, passing the
    ''' size through 最小尺寸 with a 100×100 argument. For example, anchor (200,150) and P (120,300)
    ''' give 80×150 before that call, with Left moved to 120 and Top kept at 150. If 矢图组 is empty,
    ''' Last throws and the empty Catch ignores it.
    ''' </summary>
    Private Sub 画矢图(P As Point) '点击后跟随生成矢图 
        Try
            Dim E As ED_VEC = Me.矢图组.Last
            If E IsNot Nothing Then
                E.元.尺寸 = New Size(Math.Abs(P.X - E.元.坐标.X), Math.Abs(P.Y - E.元.坐标.Y))
                E.元.尺寸 = CyvoTo.维度.最小尺寸(E.元.尺寸, New Size(100, 100))
                E.Width = Math.Abs(E.元.尺寸.Width)
                E.Height = Math.Abs(E.元.尺寸.Height)
                E.画图(True, "")
                If P.X < E.元.坐标.X Then Canvas.SetLeft(E, P.X)
                If P.Y < E.元.坐标.Y Then Canvas.SetTop(E, P.Y)
                '4个坐标
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stores 元 in the record with the same 编号 and then refreshes the ED_VEC for 目标. 采集 calls 赋值
    ''' with False and 图片 calls it with True. 提取控件 runs even when no element matched.
    ''' </summary>
    Public Sub 修矢图(元 As 模板.图元, 目标 As 模板.操作对象)
        Dim 找序号 As Integer = Me.M.控件库.FindIndex(Function(x) x.编号 = 元.编号)
        If 找序号 >= 0 Then
            Me.M.控件库(找序号).数据 = JsonConvert.SerializeObject(元)
        End If

        Dim 找E As Integer = Me.矢图组.FindIndex(Function(x) x.元.编号 = 元.编号)
        If 找E >= 0 Then
            Dim E As ED_VEC = Me.矢图组(找E)
            E.元 = 元

            WriteLine("修矢图============================")

            Select Case 目标
                Case 模板.操作对象.全部
                    E.加载("修矢图>>>全部>>>")
                    ' Rotation is always about the control's centre, (0.5, 0.5), by 元.角度 degrees.
                    E.RenderTransformOrigin = New Point(0.5, 0.5)
                    E.RenderTransform = New RotateTransform(元.角度)
                Case 模板.操作对象.表格
                    E.加载("修矢图>>>表格>>>")
                Case 模板.操作对象.采集

                    E.赋值(False, "")
                Case 模板.操作对象.角度
                    E.RenderTransformOrigin = New Point(0.5, 0.5)
                    E.RenderTransform = New RotateTransform(元.角度)
                Case 模板.操作对象.图片
                    E.赋值(True, "")
                Case 模板.操作对象.图元
                    E.新图()
                Case 模板.操作对象.矢量化
                    E.执行矢量化("修矢图")
            End Select
        End If
        提取控件(CyvoTo.Tlog.时间类名())

    End Sub

    ''' <summary>
    ''' Creates a rectangle element (type 矩形) in 图元组, numbering and registering it the same way as
    ''' 建矢图. 起点 is not read.
    ''' </summary>
    Public Sub 建矩形(页码 As Long, 坐标 As Point, Optional 起点 As Long = 0) '新建图形时_坐标起点
        Try
            If Not Me.模块 Then 组号 = 新组号(页码) '组号属于主窗体层级，应该在模块设计时不变，才能把圆圈识别组合加进去的功能制作出来。
            Dim 行号 As Long = 新行号(页码, 组号)
            Dim T As New 模板.图元
            With T
                .页码 = 页码
                .组号 = 组号
                .行号 = 行号
                .为模 = Me.模块
                .坐标 = 坐标
                .类型 = 模板.图元.图元类型.矩形
                .编号 = New CyvoTo.数据.编号(页码, 组号, 行号, 0).合成
                .扩展.该页 = Me.当前页
                .扩展.页码 = Me.当前页
            End With

            Dim E As New ED_BOX
            AddHandler E.返回指令, AddressOf 接收指令
            AddHandler E.控件更新, AddressOf 控件更新
            E.元 = T
            E.类型 = DragZoom.锁定分层
            图元组.Add(E)
            Dim C As New 模板.控件()
            C.类型 = 模板.控件类型.图元
            C.编号 = T.编号
            C.数据 = JsonConvert.SerializeObject(T)
            Me.M.控件库.Add(C)
            Me.M.控件库.Last.Z序 = Me.M.控件库.Count
            Me.MainCV.Children.Add(E)
            E.加载()
            Canvas.SetTop(E, E.元.坐标.Y)
            Canvas.SetLeft(E, E.元.坐标.X)
            RaiseEvent 操作(模板.操作类型.新建, C)
        Catch ex As Exception
            CyvoTo.Tlog.输出(ex)
        End Try

    End Sub

    Private Sub 画矩形(P As Point) '点击后跟随生成方框 
        Try
            ' 建图形 puts 矢量-type ED_BOX controls into the same 图元组, so the search skips them to
            ' reach the newest rectangle.
            Dim E As ED_BOX = Me.图元组.FindLast(Function(x) x.元.类型 <> 模板.图元.图元类型.矢量)
            If E IsNot Nothing Then
                E.元.尺寸 = New Size(Math.Abs(P.X - E.元.坐标.X), Math.Abs(P.Y - E.元.坐标.Y))
                ' Rectangles pass through 最小尺寸 with a 10×10 argument. Vector images use 100×100.
                E.元.尺寸 = CyvoTo.维度.最小尺寸(E.元.尺寸, New Size(10, 10))
                E.Width = Math.Abs(E.元.尺寸.Width)
                E.Height = Math.Abs(E.元.尺寸.Height)
                E.画图(E.元.尺寸, True)
                If P.X < E.元.坐标.X Then Canvas.SetLeft(E, P.X)
                If P.Y < E.元.坐标.Y Then Canvas.SetTop(E, P.Y)
                '4个坐标
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stores 元 and refreshes the rectangle. Here 表格 reloads without rotating, while 图元 reassigns
    ''' values and re-applies the rotation.
    ''' </summary>
    Public Sub 修矩形(元 As 模板.图元, 目标 As 模板.操作对象)
        Dim 找序号 As Integer = Me.M.控件库.FindIndex(Function(x) x.编号 = 元.编号)
        If 找序号 >= 0 Then Me.M.控件库(找序号).数据 = JsonConvert.SerializeObject(元)

        Dim 找图元 As Integer = Me.图元组.FindIndex(Function(x) x.元.编号 = 元.编号)
        If 找图元 >= 0 Then
            Dim E As ED_BOX = Me.图元组(找图元)
            E.元 = 元

            Select Case 目标
                Case 模板.操作对象.表格
                    E.加载()
                Case 模板.操作对象.图元
                    E.赋值()

                    E.RenderTransformOrigin = New Point(0.5, 0.5)
                    E.RenderTransform = New RotateTransform(元.角度)
                Case 模板.操作对象.角度
                    E.RenderTransformOrigin = New Point(0.5, 0.5)
                    E.RenderTransform = New RotateTransform(元.角度)
            End Select
        End If
        提取控件("")
    End Sub

    ''' <summary>
    ''' Creates a 矢量-type element. It uses ED_BOX and 图元组 like 建矩形, and only the 图元类型 differs.
    ''' </summary>
    Public Sub 建图形(页码 As Long, 坐标 As Point, Optional 起点 As Long = 0) '新建图形时_坐标起点
        Try
            If Not Me.模块 Then 组号 = 新组号(页码) '组号属于主窗体层级，应该在模块设计时不变，才能把圆圈识别组合加进去的功能制作出来。
            Dim 行号 As Long = 新行号(页码, 组号)
            Dim T As New 模板.图元
            With T
                .页码 = 页码
                .组号 = 组号
                .行号 = 行号
                .为模 = Me.模块
                .坐标 = 坐标
                .类型 = 模板.图元.图元类型.矢量
                .编号 = New CyvoTo.数据.编号(页码, 组号, 行号, 0).合成
                .扩展.该页 = Me.当前页
                .扩展.页码 = Me.当前页
            End With

            Dim E As New ED_BOX
            AddHandler E.返回指令, AddressOf 接收指令
            AddHandler E.控件更新, AddressOf 控件更新
            E.元 = T
            E.类型 = DragZoom.锁定分层
            图元组.Add(E)
            Dim C As New 模板.控件()
            C.类型 = 模板.控件类型.图元
            C.编号 = T.编号
            C.数据 = JsonConvert.SerializeObject(T)
            Me.M.控件库.Add(C)
            Me.M.控件库.Last.Z序 = Me.M.控件库.Count
            Me.MainCV.Children.Add(E)
            E.加载()
            Canvas.SetTop(E, E.元.坐标.Y)
            Canvas.SetLeft(E, E.元.坐标.X)
            RaiseEvent 操作(模板.操作类型.新建, C)
        Catch ex As Exception
            CyvoTo.Tlog.输出(ex)
        End Try

    End Sub

    Private Sub 画图形(P As Point) '点击后跟随生成方框 
        Try
            ' Picks the newest 矢量-type element, the counterpart of the filter in 画矩形.
            Dim E As ED_BOX = Me.图元组.FindLast(Function(x) x.元.类型 = 模板.图元.图元类型.矢量)
            If E IsNot Nothing Then
                E.元.尺寸 = New Size(Math.Abs(P.X - E.元.坐标.X), Math.Abs(P.Y - E.元.坐标.Y))
                E.元.尺寸 = CyvoTo.维度.最小尺寸(E.元.尺寸, New Size(10, 10))
                E.Width = Math.Abs(E.元.尺寸.Width)
                E.Height = Math.Abs(E.元.尺寸.Height)
                E.画图(E.元.尺寸, True)
                If P.X < E.元.坐标.X Then Canvas.SetLeft(E, P.X)
                If P.Y < E.元.坐标.Y Then Canvas.SetTop(E, P.Y)
                '4个坐标
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Like 修矩形, except that 全部 and 表格 both reload and re-apply the rotation.
    ''' </summary>
    Public Sub 修图形(元 As 模板.图元, 目标 As 模板.操作对象)
        Dim 找序号 As Integer = Me.M.控件库.FindIndex(Function(x) x.编号 = 元.编号)
        If 找序号 >= 0 Then Me.M.控件库(找序号).数据 = JsonConvert.SerializeObject(元)

        Dim 找图元 As Integer = Me.图元组.FindIndex(Function(x) x.元.编号 = 元.编号)
        If 找图元 >= 0 Then
            Dim E As ED_BOX = Me.图元组(找图元)
            E.元 = 元

            Select Case 目标
                Case 模板.操作对象.全部, 模板.操作对象.表格
                    E.加载()
                    E.RenderTransformOrigin = New Point(0.5, 0.5)
                    E.RenderTransform = New RotateTransform(元.角度)
                Case 模板.操作对象.图元
                    E.赋值()

                    E.RenderTransformOrigin = New Point(0.5, 0.5)
                    E.RenderTransform = New RotateTransform(元.角度)
                Case 模板.操作对象.角度
                    E.RenderTransformOrigin = New Point(0.5, 0.5)
                    E.RenderTransform = New RotateTransform(元.角度)
            End Select
        End If
        提取控件("")
    End Sub

    ''' <summary>
    ''' Updates the record and the control's 元, but calls 保存 only for 目标 保存. Unlike the 修 methods,
    ''' it does not call 提取控件 afterwards.
    ''' </summary>
    Public Sub 存图形(元 As 模板.图元, 目标 As 模板.操作对象)
        Dim 找序号 As Integer = Me.M.控件库.FindIndex(Function(x) x.编号 = 元.编号)
        If 找序号 >= 0 Then Me.M.控件库(找序号).数据 = JsonConvert.SerializeObject(元)

        Dim 找图元 As Integer = Me.图元组.FindIndex(Function(x) x.元.编号 = 元.编号)
        If 找图元 >= 0 Then
            Dim E As ED_BOX = Me.图元组(找图元)
            E.元 = 元

            Select Case 目标
                Case 模板.操作对象.保存

                    E.保存()

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Sets one cell's glyph style or background inside its table. The cell 编号 holds the row 编号
    ''' plus a cell index in its last three digits. For example, 1203045 gives row 1203000 and cell
    ''' 45.
    ''' </summary>
    Public Sub 特殊表格(单元 As 模板.单元, 目标 As 模板.操作对象, Optional 取消 As Boolean = False)
        Dim T As 模板.单元
        T = 单元
        Dim Lm As Long = T.编号 - T.编号 Mod 1000
        Dim LP As Integer = Me.表格组.FindIndex(Function(x) x.行.编号 = Lm)
        If LP >= 0 Then
            Select Case 目标
                Case 模板.操作对象.例字
                    T.字样 = 模板.实心字样.示例字
                    ' 例字 adds the cell index to the row's 锁定 string. The other glyph styles remove
                    ' it.
                    Me.表格组(LP).行.锁定 = CyvoTo.替换.序列加字串(T.编号 Mod 1000, Me.表格组(LP).行.锁定)
                Case 模板.操作对象.解析
                    T.字样 = 模板.实心字样.解析字
                    Me.表格组(LP).行.锁定 = CyvoTo.替换.序列减字串(T.编号 Mod 1000, Me.表格组(LP).行.锁定)
                Case 模板.操作对象.空白
                    T.字样 = 模板.实心字样.空白字
                    Me.表格组(LP).行.锁定 = CyvoTo.替换.序列减字串(T.编号 Mod 1000, Me.表格组(LP).行.锁定)
                Case 模板.操作对象.描红
                    T.字样 = 模板.实心字样.描红字
                    Me.表格组(LP).行.锁定 = CyvoTo.替换.序列减字串(T.编号 Mod 1000, Me.表格组(LP).行.锁定)
                Case 模板.操作对象.空心
                    T.字样 = 模板.实心字样.空心字
                    Me.表格组(LP).行.锁定 = CyvoTo.替换.序列减字串(T.编号 Mod 1000, Me.表格组(LP).行.锁定)
                Case 模板.操作对象.背色
                    T.背景颜色 = CyvoTo.颜色.被动笔刷
                ' 彩背 leaves T unchanged, so only the existing style and colour are written below.
                Case 模板.操作对象.彩背
            End Select

            ' An existing special cell is overwritten even when 取消 is set. 取消 only stops a new
            ' entry from being added.
            Dim 找号 As Integer = Me.表格组(LP).行.特殊格.FindIndex(Function(x) x.编号 = T.编号)
            If 找号 >= 0 Then
                Me.表格组(LP).行.特殊格(找号).字样 = T.字样
                Me.表格组(LP).行.特殊格(找号).背色 = T.背景颜色
            Else
                If Not 取消 Then
                    Me.表格组(LP).行.特殊格.Add(New 模板.特格 With {.字样 = T.字样, .编号 = T.编号, .背色 = T.背景颜色})
                End If
            End If
            Me.表格组(LP).加载("", 0)

        End If
    End Sub

    Public Sub 取消多选()
        ' Clears multi-selection in every table and stroke-order control.
        Me.表格组.ForEach(Sub(x) x.LIP.取消多选())
        Me.笔顺组.ForEach(Sub(x) x.BS.取消多选())
    End Sub

    ''' <summary>
    ''' Hands the one list T to 参 and to every table, stroke-order and module row. Being a List, it
    ''' is shared, so an edit made through one holder is seen by all of them.
    ''' </summary>
    Public Sub 特格赋值(T As List(Of 模板.特格), Optional 编号 As Long = -1, Optional 提示 As String = "")
        Me.参.特殊格 = T
        表格组.ForEach(Sub(x) x.行.特殊格 = T)
        Me.笔顺组.ForEach(Sub(x) x.行.特殊格 = T)
        Me.模块组.ForEach(Sub(x) x.M.参.特殊格 = T)
    End Sub

    ''' <summary>
    ''' Returns one more than the highest 组号 on page 页, read from the records' 编号 through 分野. The
    ''' seed 0 makes an empty page give 1, and groups 1 and 3 give 4. If parsing throws, the maximum
    ''' of the numbers collected so far is used.
    ''' </summary>
    Private Function 新组号(页 As Long) As Long
        Dim 组 As New List(Of Long)
        组.Add(0)
        Try
            '获取相同页所有直线组中的最大组号(id),在添加1即是新的组号
            Me.M.控件库.ForEach(Sub(x)
                                    If CyvoTo.数据.分野(x.编号).页码 = 页 Then
                                        组.Add(CyvoTo.数据.分野(x.编号).组号)
                                    End If
                                End Sub)
        Catch ex As Exception

        End Try
        Return 组.Max + 1
    End Function

    ''' <summary>
    ''' The same scheme within one page and group gives the next 行号, starting at 1. There is no Try
    ''' here, so a parse failure propagates to the caller.
    ''' </summary>
    Private Function 新行号(页 As Long, 组 As Long) As Long
        Dim 行 As New List(Of Long)
        行.Add(0)
        '获取相同页组所有元素编号中的最大行号(id),在添加1即是新的行号
        Me.M.控件库.ForEach(Sub(x)
                                If CyvoTo.数据.分野(x.编号).页码 = 页 AndAlso CyvoTo.数据.分野(x.编号).组号 = 组 Then
                                    行.Add(CyvoTo.数据.分野(x.编号).行号)
                                End If
                            End Sub)
        Return 行.Max + 1
    End Function

    ''' <summary>
    ''' Takes the page as the two digits above the sixth place and 表 as the last three digits. For
    ''' example, 12034005 gives page 12 and 表 5. It returns (largest matching 编号 + 1) × 1000 + 表,
    ''' where the seed 0 is used if nothing matches.
    ''' </summary>
    Private Function 新编号(编号 As Long) As Long
        Dim 页 As Long = (编号 Mod 100000000) \ 1000000
        Dim 组 As Long = 编号 \ 1000
        Dim 表 As Long = 编号 - (组 * 1000)
        Dim 行 As New List(Of Long)
        行.Add(0)
        Me.M.控件库.ForEach(Sub(x)
                                If (x.编号 \ 1000000) Mod 100 = 页 AndAlso x.编号 Mod 1000 = 表 Then
                                    行.Add(x.编号)

                                End If
                            End Sub)
        For n = 0 To 行.Count - 1
            ' Logs each candidate 编号 through 类名.
            CyvoTo.Tlog.类名(行(n))
        Next
        Return (行.Max + 1) * 1000 + 表
    End Function

    ''' <summary>
    ''' Handles the few commands that need local state first, then always forwards the command to
    ''' the main window.
    ''' </summary>
    Private Sub 接收指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        Select Case 指令
            Case 模板.单元事件.修改图源
                ' The design command is cleared as soon as the image source has been changed.
                Me.指令 = 模板.模块指令.空指令 '在返回指令后自动取消
            Case 模板.单元事件.锁定控件
                ' A lock set in an element's frame is kept in its 控件库 entry, which 加载控件 applies at each page turn.
                Dim C = Me.M.控件库.Find(Function(x) x.编号 = 内容.编号)
                ' Only 锁定 is taken from the JSON sent by the element. An unknown 编号 is ignored.
                If C IsNot Nothing Then C.锁定 = JsonConvert.DeserializeObject(Of 模板.控件)(内容.信息).锁定
        End Select
        RaiseEvent 返回指令(指令, 内容)
    End Sub

    Public Sub 四周停靠(Optional 提示 As String = "")
        ' Deserializes table, 写段 and 笔顺 records by type and passes over the 图元, 矢图 and 模组 records.
        Me.M.控件库.ForEach(Sub(X)
                                Select Case X.类型
                                    Case 模板.控件类型.图元
                                    Case 模板.控件类型.矢图

                                    Case 模板.控件类型.表格
                                        Dim LR As 模板.行 = JsonConvert.DeserializeObject(Of 模板.行)(X.数据)
                                    Case 模板.控件类型.模组
                                    Case 模板.控件类型.写段
                                        Dim WD As 模板.单元 = JsonConvert.DeserializeObject(Of 模板.单元)(X.数据)
                                    Case 模板.控件类型.笔顺
                                        Dim BS As 模板.单元 = JsonConvert.DeserializeObject(Of 模板.单元)(X.数据)

                                End Select
                            End Sub)
    End Sub

End Class
