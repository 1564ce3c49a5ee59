' Places a row element on a Canvas, builds its display through the child BS from the row data 行
' and parameters 参, and lets the user move, rotate, lock and redraw it through the handle DG.
' Loading and the 特殊 refresh are both gated: a 请求 raises 可否执行, and only a True answer runs the
' real work. Every path that rebuilds BS keeps one order: 关联.笔 builds BS.B, its 笔划 is filled by
' 取笔顺 for BS.B.单字, then BS layout methods run. Changes go outward as 行 serialized to JSON inside a
' 模板.控件 through 控件更新, while layout results and hints go through 返回指令.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports CyvoTo
Imports RalnoLio.全局

Public Class ED_BSP
    ''' <summary>
    ''' Lets 加载执行 be passed to Dispatcher.Invoke as a parameterless delegate.
    ''' </summary>
    Public Delegate Sub RunHandler()

    ''' <summary>
    ''' 显示绘制事件带参
    ''' </summary>
    ''' <param name="指令"></param>  
    ''' <remarks></remarks>
    Public Event 返回指令(ByVal 指令 As 模板.单元事件, 内容 As 模板.事件内容)

    ''' <summary>
    ''' 显示控件属性事件  ValueChanged
    ''' </summary>
    ''' <remarks></remarks>
    Public Event 控件更新(ByVal 指令 As 模板.操作类型, ByVal C As 模板.控件)

#Region "属性设置"

    ''' <summary>
    ''' 当前控件笔顺中匹配的序列号
    ''' </summary>
    ''' <remarks></remarks>
    Public Property 序号 As Integer = 0
    ''' <summary>
    ''' 可以选择选择单字为例的模式
    ''' </summary>
    ''' <remarks></remarks>
    Public Property 可选 As Boolean = True
    Public Property 版本 As CyvoTo.软件版本 = CyvoTo.软件版本.标准版
    Public Property 内件 As Boolean = False
    Public Property 参 As New 模板.行

    Public Property 特 As New List(Of 模板.特格)
    Public Property 行 As New 模板.笔顺 With {
        .单字 = "例",
        .例字 = True,
        .行式 = 模板.笔顺行式.复行,
        .文字颜色 = 颜色.描红笔刷
        }


    ''' <summary>
    ''' 锁定后无法操作
    ''' </summary>
    ''' <returns></returns>
    Public Property 锁定 As Boolean
        Get
            ' The lock state is stored in DG.Dv rather than here; the setter also calls DG.锁定 so
            ' the handle applies the new state.
            Return DG.Dv.锁定
        End Get
        Set(value As Boolean)
            DG.Dv.锁定 = value
            DG.锁定()
        End Set
    End Property

    ''' <summary>
    ''' 选中状态外部访问接口
    ''' </summary>
    ''' <returns></returns>
    Public Property 选择 As 模板.选择态
        Get
            Return DG.选择
        End Get
        Set(value As 模板.选择态)
            DG.选择 = value
        End Set
    End Property
    Public Property 类型 As DragZoom
        Get
            Return DG.Dv.类型
        End Get
        Set(value As DragZoom)
            DG.Dv.类型 = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Shared by 绘制 and 修坐标; 修坐标 overwrites only 坐标 and 边界, so it resends the 行 and 列 last set by
    ''' 绘制.
    ''' </summary>
    Private 基本 As New 模板.基本   '提供绘制用

    ''' <summary>
    ''' Set True by 绘制 and cleared only by a left-button release on DG; while True, DG_MouseEnter
    ''' does not show the handle.
    ''' </summary>
    Private 绘制中 As Boolean = False


    ''' <summary>
    ''' Field initializers run in declaration order, so 行 already exists here; 编号 and 数据 are
    ''' refreshed from 行 before each later use.
    ''' </summary>
    Private K As New 模板.控件 With {
        .类型 = 模板.控件类型.笔顺,
        .编号 = 行.编号,
        .数据 = Newtonsoft.Json.JsonConvert.SerializeObject(行)
        }
    ''' <summary>
    ''' 加载行数据，初始化，类似于构造函数
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub 加载(Optional 提示 As String = "", Optional 序 As Integer = 0)

        序号 = 序
        ' The 序号 is appended to the record text, so 序 = 3 gives "ED_BSP全局加载3".
        Dim 操作 As New 操作记录 With {
            .操作 = "ED_BSP全局加载" & 序号,
            .编号 = 行.编号
        }
        Dim S As New 请求 With {.CZ = 操作}
        ' The handler is attached before 执行 so the answer that 执行 raises reaches BD_可否执行.
        AddHandler S.可否执行, AddressOf BD_可否执行
        S.执行(操作)

    End Sub

    Private Sub BD_可否执行(v As Boolean)
        If v Then
            ' Invoke runs 加载执行 on the control's UI thread and blocks the caller until it finishes,
            ' whatever thread raised 可否执行.
            Dispatcher.Invoke(New RunHandler(AddressOf 加载执行))
        End If
    End Sub
    Public Sub 加载执行()
        ' Any exception is swallowed, so a failing step keeps the steps before it and skips the
        ' rest.
        Try

            Canvas.SetLeft(Me, 行.坐标.X)
            Canvas.SetTop(Me, 行.坐标.Y)

            ' BS needs 版本 and 可选 before the row data is built from them.
            BS.版本 = Me.版本
            BS.可选 = Me.可选
            行.首行 = True

            ' Order matters: SetLen needs BS.B with its 笔划 filled, and SetDige and SetBD work on
            ' the rows and columns SetLen produces.
            BS.B = 关联.笔(行, 参, 序号)  '基础的数据,未分解
            BS.B.笔划 = 取笔顺(BS.B.单字)

            BS.SetLen()   '行列数据

            BS.SetDige()   '矫正笔顺,

            BS.SetBD()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' In 单独 mode the text comes from the supplement whose 页码 equals the current page, or "" when
    ''' none matches; otherwise it is 行.单字.
    ''' </summary>
    Private Function 取单字() As String
        Dim 字 As String = ""
        Dim 卡 As New List(Of CyvoTo.Card)
        If 行.扩展.模式 = 模板.页码扩展.内容模式.单独 Then
            Dim T As Integer = 行.扩展.补充.FindIndex(Function(x As 模板.页码扩展.补充页) x.页码 = 行.扩展.总页.当前)
            If T >= 0 Then
                字 = 行.扩展.补充(T).文字
                卡 = 行.扩展.补充(T).字卡
            Else
                字 = ""
            End If
        Else
            字 = 行.单字
        End If
        Return 字
    End Function

    ''' <summary>
    ''' 汉语拼音取时候用于复制
    ''' </summary>
    ''' <param name="字"></param>
    ''' <returns></returns>
    Private Function 取笔顺(字 As String) As CyvoTo.笔顺库
        Dim L As New Dbconn
        ' The row's character is looked up through Dbconn.GetLite and only the 笔顺 part of the
        ' result is kept.
        Dim His As CyvoTo.HanYin = L.GetLite("ED_BSP>>>>>>>>>>>>>>>>>>>>取笔顺", 字, -1, 0, 2)
        Return His.笔顺
    End Function

#Region "特殊"

    ''' <summary>
    ''' 特殊时候用于跟新选中对象的笔顺,例如关联的替换内容
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub 特殊()
        Dim 操作 As New 操作记录 With {
        .操作 = "特殊执行",
        .编号 = 行.编号
        }
        Dim S As New 请求
        AddHandler S.可否执行, AddressOf TS_可否执行
        S.执行(操作)
    End Sub

    ''' <summary>
    ''' Unlike the load path this is not dispatched, so 特殊执行 runs on whichever thread raises 可否执行.
    ''' </summary>
    Private Sub TS_可否执行(v As Boolean)
        If v Then Me.特殊执行()
    End Sub

    ''' <summary>
    ''' Rebuilds data and outline without SetLen or SetDige, so the existing row and column layout
    ''' is kept.
    ''' </summary>
    Private Sub 特殊执行()
        BS.B = 关联.笔(行, 参, 序号)  '基础的数据
        BS.B.笔划 = 取笔顺(BS.B.单字)

        Trace.WriteLine("特殊执行::::" & Newtonsoft.Json.JsonConvert.SerializeObject(BS.B))

        BS.SetBD()
        BS.SetEli(False)
    End Sub
#End Region


#Region "绘制"


    ''' <summary>
    ''' 模式下绘制
    ''' </summary>
    ''' <param name="S"></param>
    ''' <param name="D"></param>
    ''' <remarks></remarks>
    Public Sub 绘制(S As Size, Optional D As Boolean = False)

        绘制中 = True '暂停鼠标离开实现的对方隐藏


        ' The handle gets a 10-pixel margin on every side: it is 20 larger than S and offset by
        ' -10.
        If D Then '显示控制对象
            Me.DG.Visibility = Visibility.Visible
            Me.DG.Dv.尺寸 = New Size(Math.Abs(S.Width) + 20, Math.Abs(S.Height) + 20)
            Canvas.SetLeft(Me.DG, -10)
            Canvas.SetTop(Me.DG, -10)
            DG.ShowMe()
        End If

        Dim X As Size = 关联.提取单元尺寸(行, 参)
        ' One 间距 is added because n cells need only n-1 gaps; width 300, margins 10 and 10, 间距 5,
        ' cell 45 gives Int(285 / 50) = 5 columns.
        Dim 列 = CInt(Int((S.Width - 行.框距.Left - 行.框距.Right + 行.间距) / (X.Width + 行.间距)))
        Dim 行数 = CInt(Int((S.Height - 行.框距.Top - 行.框距.Bottom + 行.间距) / (X.Height + 行.间距)))
        ' At least one column and one row are kept even when S is smaller than one cell.
        If 列 <= 0 Then 列 = 1
        If 行数 <= 0 Then 行数 = 1


        ' In 单行 mode the stored 行数 is 0 while the computed count is at least 1, so this rebuild
        ' runs on every call.
        If Me.行.列数 <> 列 OrElse Me.行.行数 <> 行数 Then '数据变动 单行时候行为0
            Me.行.列数 = 列
            Me.行.行数 = IIf(Me.行.行式 = 模板.笔顺行式.单行, 0, 行数)
            BS.B = 关联.笔(Me.行, 参, 序号)

            BS.B.笔划 = 取笔顺(BS.B.单字)
            BS.SetLen()
            '返回位置
            Dim 坐标 As New 模板.事件内容(Me.行.编号)
            ' The host receives the computed 行数, not the 0 stored for 单行.
            Me.基本.标记 = "笔顺"
            Me.基本.行 = 行数
            Me.基本.列 = 列
            Me.基本.坐标 = Me.行.坐标
            Me.基本.边界 = Me.行.边界
            坐标.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(Me.基本)
            RaiseEvent 返回指令(模板.单元事件.返回行列, 坐标)
        End If

    End Sub

    Public Sub SetCon()
        BS.SetCon()
    End Sub

    ''' <summary>
    ''' Rebuilds data and rows and columns without redrawing the outline; SetBD is separate.
    ''' </summary>
    Public Sub 赋值()

        BS.B = 关联.笔(行, 参, 序号)

        BS.B.笔划 = 取笔顺(BS.B.单字)

        BS.SetLen()
    End Sub


    Public Sub SetBD()
        BS.SetBD()
    End Sub

#End Region

    Private Sub ED_Drag_ReDv(V As ED_Drag.Dvalue, 提示 As String)
        ' Only 为模 rows recompute 边界 before redrawing, and the handle stays hidden because D is
        ' False.
        If 行.为模 Then
            行.边界.值 = 属性.边界值(Me, 行.坐标, 行.长宽(参.尺寸), 10, "")
        End If

        绘制(V.尺寸, False)
    End Sub


    Private Sub ED_LIP_MouseLeave(sender As Object, e As MouseEventArgs) Handles Me.MouseLeave
        ' Leaving the control keeps the handle only while the selection state is 待选.
        DG.Visibility = IIf(选择.选态 = 模板.选择态.态.待选, Visibility.Visible, Visibility.Collapsed)
    End Sub

    ''' <summary>
    ''' 拖动显示 opens the handle here, 拖动隐藏 is consumed without action, and every other command is
    ''' forwarded to the host unchanged.
    ''' </summary>
    Private Sub BS_返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        Select Case 指令
            Case 模板.单元事件.拖动显示
                Me.显示拖动()
            Case 模板.单元事件.拖动隐藏

            Case Else

                RaiseEvent 返回指令(指令, 内容)


        End Select
    End Sub

    Private Sub 显示拖动(Optional 提示 As String = "")

        ' Inner elements never show the handle, and locked ones hide it.
        If Me.内件 Then
            Me.DG.Visibility = Visibility.Collapsed
            Exit Sub
        End If

        If Me.锁定 Then DG.HideMe() : Exit Sub  '考虑 当前尺寸  实现辅助

        '如果不合适修改位置并绘制新的拖动区

        Me.重绘拖动区()

        DG.ShowMe()

    End Sub

    Private Sub 重绘拖动区()
        ' Sized to the current BS with the same 10-pixel margin that 绘制 uses.
        Me.DG.Dv.尺寸 = New Size(BS.Width + 20, BS.Height + 20)  '考虑 当前尺寸  实现辅助
        Canvas.SetLeft(Me.DG, -10)
        Canvas.SetTop(Me.DG, -10)
    End Sub
    Private Sub ED_LIP_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove

        ' Holding left Ctrl hides the handle; otherwise a hidden handle is shown again and resized
        ' unless the element is locked.
        If Keyboard.IsKeyDown(Key.LeftCtrl) = False Then

#Region "如果不合适修改位置并绘制新的拖动区"

            ' The handle is redrawn only when it is hidden or collapsed and the element is
            ' unlocked.
            If DG.Visibility <> Visibility.Visible And 锁定 = False Then

                DG.Visibility = Visibility.Visible

                重绘拖动区()

            End If
#End Region
        Else
            DG.HideMe()
        End If

    End Sub

    Private Sub DG_指令(C As 模板.操作类型) Handles DG.指令

        Select Case C

            Case 模板.操作类型.锁定

                ' A hint appears only when the toggle leaves the element locked; this local K
                ' shadows the field and sends only the lock flag, with empty 数据.
                If Me.DG.Dv.锁定 = True Then RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容 With {
                                                                   .编号 = 0, .信息 = "当前元素已锁定,无法进行鼠标操作"})
                Dim K As New 模板.控件 With {
                        .锁定 = DG.Dv.锁定,
                        .编号 = Me.行.编号,
                        .数据 = ""
                   }
                Dim Z As New 模板.事件内容(K.编号) With {.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(K)}
                RaiseEvent 返回指令(模板.单元事件.锁定控件, Z)

            ' The position is taken from the Canvas so the host stores where the drag ended.
            Case 模板.操作类型.坐标
                行.坐标 = New Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))  '设置选中位置
                If 行.为模 Then
                    行.边界.值 = 属性.边界值(Me, 行.坐标, 行.长宽(参.尺寸), 10, "修坐标")
                End If

                K.编号 = 行.编号
                K.类型 = 模板.控件类型.笔顺
                K.数据 = Newtonsoft.Json.JsonConvert.SerializeObject(行)
                RaiseEvent 控件更新(C, K)


            Case Else
                K.编号 = 行.编号
                K.类型 = 模板.控件类型.笔顺
                K.数据 = Newtonsoft.Json.JsonConvert.SerializeObject(行)

                RaiseEvent 控件更新(C, K)


        End Select

    End Sub

    Private Sub ED_BSP_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseUp
        行.坐标 = New Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))  '设置选中位置
        ' Without Ctrl, multi-selection in BS is cancelled and the new position is sent; with Ctrl
        ' the row is sent as 特格 so the host can add it to a multi-selection.
        If 选择.选态 <> 模板.选择态.态.待选 Then

            If Keyboard.IsKeyDown(Key.LeftCtrl) = False Then

#Region "处理单选，取消"
                BS.取消多选()

                修坐标()
#End Region

            Else

#Region "获取多选，传回多个选中指针"
                Dim K As New 模板.控件 With {
                          .类型 = 模板.控件类型.特格,
                          .编号 = Me.行.编号,
                          .数据 = Newtonsoft.Json.JsonConvert.SerializeObject(行)}
                RaiseEvent 控件更新(模板.操作类型.属性, K)

#End Region

            End If

        End If

    End Sub

    ''' <summary>
    ''' Sends the full row as a 属性 update, then a 返回行列 event carrying the new 坐标 and 边界.
    ''' </summary>
    Public Sub 修坐标()
        '赋值更新后的坐标数据

        If 行.为模 Then
            行.边界.值 = 属性.边界值(Me, 行.坐标, 行.长宽(参.尺寸), 10, "")
        End If

        K.编号 = 行.编号
        K.类型 = 模板.控件类型.笔顺
        K.数据 = Newtonsoft.Json.JsonConvert.SerializeObject(行)

        RaiseEvent 控件更新(模板.操作类型.属性, K)

        Dim 坐标 As New 模板.事件内容(Me.行.编号)
        Me.基本.坐标 = 行.坐标
        Me.基本.边界 = 行.边界
        坐标.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(Me.基本)
        RaiseEvent 返回指令(模板.单元事件.返回行列, 坐标)

    End Sub

    Private Sub ED_BSP_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs) Handles Me.PreviewMouseWheel

        ' A locked element consumes the wheel and shows a hint instead.
        If DG.Dv.锁定 Then RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容 With {
                                                                   .编号 = 0, .信息 = "当前元素已锁定,无法进行鼠标操作"}) : e.Handled = True : Exit Sub

        ' With left Shift, each wheel notch turns the element one degree around its centre,
        ' whatever the size of Delta; without Shift the event is left for scrolling.
        If Keyboard.IsKeyDown(Key.LeftShift) Then

            If e.Delta > 0 Then
                行.角度 = 行.角度 + 1
            Else
                行.角度 = 行.角度 - 1
            End If


            Me.RenderTransformOrigin = New Point(0.5, 0.5)
            Me.RenderTransform = New RotateTransform(行.角度)

            e.Handled = True
        End If

    End Sub

    Private Sub DG_返回位移(P As Point) Handles DG.返回位移
        ' With Alt, Ctrl or Shift held, each move event first raises a 复制 update with the current
        ' row.
        If Keyboard.IsKeyDown(Key.LeftAlt) Or Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.LeftShift) Then
            Dim K As New 模板.控件 With {
          .类型 = 模板.控件类型.笔顺,
          .编号 = Me.行.编号,
          .数据 = Newtonsoft.Json.JsonConvert.SerializeObject(行)
         }
            RaiseEvent 控件更新(模板.操作类型.复制, K)

        End If


        ' The offset is turned by the element's 角度 so the drag follows the rotated axes; left
        ' Shift then moves only horizontally, right Shift only vertically.
        P = CyvoTo.数据.坐标.转坐标(P, 行.角度)
        If Keyboard.IsKeyDown(Key.LeftShift) Then
            Canvas.SetLeft(Me, (Canvas.GetLeft(Me) + P.X))
        ElseIf Keyboard.IsKeyDown(Key.RightShift) Then
            Canvas.SetTop(Me, (Canvas.GetTop(Me) + P.Y))
        Else
            Canvas.SetLeft(Me, (Canvas.GetLeft(Me) + P.X))
            Canvas.SetTop(Me, (Canvas.GetTop(Me) + P.Y))
        End If

        行.坐标 = New Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))  '设置选中位置
        ' 左侧露出 is True when X is 35 or less.
        DG.左侧露出 = IIf(行.坐标.X > 35, False, True)


    End Sub

    ''' <summary>
    ''' A right-click sends the row as a 属性 update before any menu opens.
    ''' </summary>
    Private Sub ED_BSP_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseRightButtonDown
        Dim K As New 模板.控件 With {
                .类型 = 模板.控件类型.笔顺,
                .编号 = Me.行.编号,
                .数据 = Newtonsoft.Json.JsonConvert.SerializeObject(行)}
        RaiseEvent 控件更新(模板.操作类型.属性, K)
    End Sub

    ''' <summary>
    ''' Tracks whether the pointer is over DG; 隐藏拖动 keeps the handle shown while it is.
    ''' </summary>
    Private InDg As Boolean = False
    Private Sub DG_MouseEnter(sender As Object, e As MouseEventArgs) Handles DG.MouseEnter
        InDg = True
        If 绘制中 Then Exit Sub
        显示拖动("DG_MouseEnter")
    End Sub

    Private Sub DG_MouseLeave(sender As Object, e As MouseEventArgs) Handles DG.MouseLeave
        InDg = False
    End Sub
    Private Sub 隐藏拖动()
        If Not InDg Then
            DG.HideMe()
        Else
            DG.ShowMe()
        End If
    End Sub

    Private Sub DG_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles DG.MouseLeftButtonUp
        绘制中 = False

    End Sub


End Class
