' Places the LIP grid on a canvas with the DG overlay around it, and keeps the layout model 行 in
' step with position, rotation, lock state and row and column counts. Loading, table rebuilding
' and row/column reporting each pass through a 全局.请求: the request is executed, sometimes on a new
' thread. When its 可否执行 callback reports True, the work is run on the UI thread with
' Dispatcher.Invoke. User edits serialize 行 into the shared K and raise 控件更新. Events for the
' container go out through 返回指令.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports CyvoTo.数据
Imports CyvoTo.常用
Imports CyvoTo.导航
Imports FenmetraControls
Imports Newtonsoft.Json

Public Class ED_LIP
    ''' <summary>
    ''' Has no storage of its own; it reads and writes LIP.序号.
    ''' </summary>
    Public Property 序号 As Integer
        Get
            Return LIP.序号
        End Get
        Set(value As Integer)
            LIP.序号 = value
        End Set
    End Property
    Public Property 参 As 模板.行 = New 模板.行
    ''' <summary>
    ''' The setter stores the flag in DG.Dv and then calls DG.锁定 so the overlay applies it at once.
    ''' </summary>
    Public Property 锁定 As Boolean
        Get
            Return DG.Dv.锁定
        End Get
        Set(value As Boolean)
            DG.Dv.锁定 = value
            DG.锁定()
        End Set
    End Property
    Public Property 从页 As Integer
        Get
            Return LIP.从页
        End Get
        Set(value As Integer)
            LIP.从页 = value
        End Set
    End Property
    ''' <summary>
    ''' Copied into LIP.版本 by 新建 and 加载执行 before LIP.L is built.
    ''' </summary>
    Public Property 版本 As CyvoTo.软件版本 = 2
    Public Property 内件 As Boolean = False
    ''' <summary>
    ''' The layout model that every rebuild passes to 关联.行; 首行 is set back to True before each 新建
    ''' and 加载执行.
    ''' </summary>
    Public Property 行 As 模板.行 = New 模板.行 With {.首行 = True, .重复 = 模板.重复类型.一次}
    ''' <summary>
    ''' One shared 控件 reused for every 控件更新. Each raiser overwrites 编号, 类型 and 数据 first, so a
    ''' handler that keeps the instance sees it change on the next event. The initializer can read
    ''' 行.编号 because 行 is declared above it.
    ''' </summary>
    Private K As 模板.控件 = New 模板.控件 With {.类型 = 模板.控件类型.表格, .编号 = 行.编号, .数据 = Newtonsoft.Json.JsonConvert.SerializeObject(行)}
    Private 基本 As 模板.基本 = New 模板.基本
    ''' <summary>
    ''' Grid size computed by 绘制 from the available pixels, never below 1.
    ''' </summary>
    Private 行数 As Integer = 1, 列数 As Integer = 1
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

    Public Event 返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)


    Public Event 控件更新(指令 As 模板.操作类型, C As 模板.控件)
    ''' <summary>
    ''' True while the pointer is over DG; 隐藏拖动 keeps the overlay shown in that case.
    ''' </summary>
    Private InDg As Boolean = False
    ''' <summary>
    ''' Raised to 1 and reset to 0 in the same call, so each locked Shift+wheel step shows the
    ''' prompt.
    ''' </summary>
    Private MsgTimes As Integer = 0

    Private Sub 延时_结束()
        ' Dispatcher.Invoke is synchronous, so the caller waits until 延迟执行 has run on the UI
        ' thread.
        Dim sp = New 延迟结束(AddressOf 延迟执行)
        Dispatcher.Invoke(sp)
    End Sub

    Delegate Sub 延迟结束()

    Private Sub 延迟执行()
        Try
            ' Without Left Ctrl the multi-selection is cleared. With it held, the model is
            ' published as a property update of type 特格 rather than 表格.
            If Not Keyboard.IsKeyDown(Key.LeftCtrl) Then
                LIP.取消多选()
            Else
                K.编号 = 行.编号
                K.类型 = 模板.控件类型.特格
                K.数据 = JsonConvert.SerializeObject(行)
                RaiseEvent 控件更新(模板.操作类型.属性, K)
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    Public Sub 新建()
        ' Builds LIP.L directly, without the font conversion, SetC call or rotation done by 加载执行.
        Canvas.SetLeft(Me, 行.坐标.X)
        Canvas.SetTop(Me, 行.坐标.Y)
        LIP.版本 = 版本
        行.首行 = True
        LIP.L = 关联.行(行, 参, 序号)
        LIP.L.从属 = 模板.从属类型.自由
        LIP.AddLen(True, "ED_Lip=新建")
    End Sub

    '需要特殊处理的在此处扩展指令，
    '不论发给谁先发给关联再经关联处理再发给类，最后作用于UI

    Public Sub 加载(Optional 提示 As String = "", Optional 序 As Integer = 0)
        序号 = 序
        ' The operation name carries 序号, so requests for different elements get distinct names.
        ' 请求.执行 runs on the calling thread, and BD_可否执行 marshals the actual load.
        Dim 操作 = New 全局.操作记录 With {.操作 = "ED_LIP全局加载" & 序号, .编号 = 行.编号}
        Dim 请求 = New 全局.请求 With {.CZ = 操作}
        AddHandler 请求.可否执行, AddressOf BD_可否执行
        请求.执行(操作)
    End Sub

    Private Sub BD_可否执行(v As Boolean)
        ' A False answer drops the load silently.
        If v Then
            Dim sp = New RunHandler(AddressOf 加载执行)
            Dispatcher.Invoke(sp)
        End If
    End Sub

    Delegate Sub RunHandler()

    Public Sub 加载执行()
        ' Any exception is only traced, leaving the control partly initialized instead of failing
        ' the caller.
        Try
            Canvas.SetLeft(Me, 行.坐标.X)
            Canvas.SetTop(Me, 行.坐标.Y)
            LIP.版本 = 版本
            行.首行 = True
            行.字体 = CyvoTo.mFont.转绝对(行.字体)
            LIP.L = 关联.行(行, 参, 序号)
            LIP.L.从属 = 模板.从属类型.自由
            LIP.AddLen(True, "Ed_lip==加载执行:::::::::::::")
            LIP.SetC("加载执行")
            Me.RenderTransformOrigin = New Point(0.5, 0.5)
            ' Rotation is in degrees about the control's centre; the wheel handler sets the same
            ' transform.
            Me.RenderTransform = New RotateTransform(行.角度)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub


    Public Sub 特殊(Optional 提示 As String = "")
        ' Unlike 加载, CZ is not set on the request.
        Dim 操作 = New 全局.操作记录 With {.操作 = "特殊执行", .编号 = 行.编号}
        Dim 请求 = New 全局.请求
        AddHandler 请求.可否执行, AddressOf TS_可否执行
        请求.执行(操作)
    End Sub

    Private Sub TS_可否执行(v As Boolean)
        ' 特殊执行 is called directly, not through the Dispatcher, so it runs on whatever thread
        ' raises 可否执行.
        If v Then
            特殊执行()
        End If

    End Sub

    Private Sub 特殊执行()
        ' Rebuilds LIP.L but leaves 从属 at whatever 关联.行 returned, unlike 新建, 加载执行 and 文字.
        LIP.L = 关联.行(行, 参, 序号)
        LIP.SetC("Ed_Lip>特殊")
        LIP.SetDige()
        LIP.SetBD("")
    End Sub

    Public Sub 文字()
        ' Rebuilds immediately with no 请求 gate.
        LIP.L = 关联.行(行, 参, 序号)
        LIP.L.从属 = 模板.从属类型.自由
        LIP.SetC("Ed_Lip>文字")
    End Sub


    Private Sub DG_ReDv(V As ED_Drag.Dvalue, 提示 As String) Handles DG.ReDv
        ' The boundary is refreshed before 绘制 so a changed size is reflected in it. D is False
        ' here, so the overlay is not repositioned.
        If 行.为模 Then
            行.边界.值 = 属性.边界值(Me, 行.坐标, 行.长宽(参.尺寸), 10, "")
        End If
        绘制(V.尺寸, False, "DG_ReDv")
    End Sub

    Public Sub 绘制(S As Size, Optional D As Boolean = False, Optional 提示 As String = "")
        ' The overlay is 20 pixels larger than S and sits at -10, leaving a 10-pixel margin on
        ' every side. Half of 间距 plus half of 行距 is added on the vertical axis for right-to-left
        ' arrangements and on the horizontal axis otherwise. For example, 间距 6 and 行距 4 give an
        ' offset of -10 + 3 + 2 = -5.
        If D Then
            DG.Visibility = Visibility.Visible
            Select Case 行.排列
                Case 模板.流式排列.右左上下, 模板.流式排列.右左下上
                    Canvas.SetLeft(DG, -10)
                    Canvas.SetTop(DG, -10 + 行.间距 / 2 + 行.行距 / 2)
                Case Else
                    Canvas.SetLeft(DG, -10 + 行.间距 / 2 + 行.行距 / 2)
                    Canvas.SetTop(DG, -10)
            End Select
            DG.Dv.尺寸 = New Size(S.Width + 20, S.Height + 20)
            DG.ShowMe()
        End If

        ' Columns are grouped by 内列, with one 间距 between groups. Example: width 200, 框距 0, 列数 5,
        ' 内列 2 gives Int(2.5) + 1 = 3 groups and 2 gaps. With 间距 10 and a cell width of 40,
        ' Int((200 - 20) / 40) = 4 columns.
        Dim 尺 = 关联.提取单元尺寸(行, 参)
        列数 = Int((S.Width - 行.框距.Left - 行.框距.Right - (Int(行.列数 / 行.内列) + IIf(行.列数 Mod 行.内列 = 0, 0, 1) - 1) * 行.间距) / 尺.Width)

        行数 = Int((S.Height - 行.框距.Top - 行.框距.Bottom + 行.行距 - (Int(行.行数 / 行.内行) + IIf(行.行数 Mod 行.内行 = 0, 0, 1)) * 行.行距) / 尺.Height)
        ' Row count uses the same grouping with 行距. Example: height 100, 框距 0, 行距 4, 3 rows, 内行 1
        ' gives Int((100 + 4 - 12) / 30) = 3. Rows and columns are floored at 1.
        If 行数 <= 0 Then 行数 = 1
        If 列数 <= 0 Then 列数 = 1
        ' The table is rebuilt only when a count actually changes, so a resize within the same
        ' cell count sends no request.
        If 行.列数 <> 列数 Or 行.行数 <> 行数 Then
            行.列数 = 列数
            行.行数 = 行数
            新表格()
        End If
    End Sub

    Private Sub 新表格()
        Dim 操作 = New 全局.操作记录 With {.操作 = "EDLIP绘制表格", .编号 = 行.编号}
        Dim 请求 = New 全局.请求 With {.CZ = 操作}
        AddHandler 请求.可否执行, AddressOf 绘制_可否执行
        ' The request runs on a new thread; 绘制_可否执行 brings the rebuild back to the UI thread.
        Dim tr = New Thread(New ThreadStart(AddressOf 请求.执行))
        tr.Start()
    End Sub

    Private Sub 绘制_可否执行(v As Boolean)
        Dim sp = New RunHandler(AddressOf 执行绘制)
        If v Then Dispatcher.Invoke(sp)
    End Sub

    Private Sub 执行绘制()
        LIP.L = 关联.行(行, 参, 序号)
        ' After a rebuild LIP.L is re-initialized and AddLen is called with False, unlike the True
        ' used on load.
        LIP.L.音画初赋值()
        LIP.AddLen(False, "绘制")
        LIP.SetC("")
    End Sub

    Private Sub ED_LIP_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles Me.MouseLeave
    End Sub

    Private Sub LIP_返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        ' Focus gain only refreshes K without raising anything; focus loss publishes the model as
        ' 移出. Unlisted events are forwarded unchanged.
        Select Case 指令
            Case 模板.单元事件.获取焦点
                K.编号 = 行.编号
                K.类型 = 模板.控件类型.表格
                K.数据 = JsonConvert.SerializeObject(行)

            Case 模板.单元事件.失去焦点
                K.编号 = 行.编号
                K.类型 = 模板.控件类型.表格
                K.数据 = JsonConvert.SerializeObject(行)
                RaiseEvent 控件更新(模板.操作类型.移出, K)
            Case 模板.单元事件.取消多选
                LIP.取消多选()
            Case 模板.单元事件.拖动显示
                显示拖动(" LIP_返回指令:拖动显示")
            Case 模板.单元事件.拖动隐藏
                隐藏拖动()
            Case 模板.单元事件.一次整组
                ' Toggles the overlay's selection. Deselecting reports 放弃该组 instead of the
                ' original event, and ShowMe then redraws the overlay in its new state.
                If DG.选择.选值 = 模板.选择态.值.已选 Then
                    DG.选择.选值 = 模板.选择态.值.未选
                    RaiseEvent 返回指令(模板.单元事件.放弃该组, 内容)
                Else
                    DG.选择.选值 = 模板.选择态.值.已选
                    RaiseEvent 返回指令(指令, 内容)
                End If
                DG.ShowMe()
            Case Else
                RaiseEvent 返回指令(指令, 内容)
        End Select
    End Sub


    Private Sub ED_LIP_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles Me.MouseMove
        ' Holding Left Ctrl hides the overlay. Otherwise it is shown once when hidden and
        ' unlocked, resized to LIP first.
        If Not Keyboard.IsKeyDown(Key.LeftCtrl) Then
            If DG.Visibility <> Visibility.Visible And Not 锁定 Then
                DG.Visibility = Visibility.Visible
                重绘拖动区()
            End If
        Else
            DG.HideMe()
        End If

    End Sub

    Private Sub 显示拖动(Optional 提示 As String = "")
        ' Inner elements and locked elements never show the overlay.
        If 内件 Then
            DG.HideMe()
            Exit Sub
        End If
        If 锁定 Then
            DG.HideMe()
            Exit Sub
        End If
        重绘拖动区()
        DG.ShowMe()
    End Sub

    Private Sub DG_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles DG.MouseEnter
        InDg = True
        显示拖动("DG_MouseEnter")
    End Sub

    Private Sub DG_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles DG.MouseLeave
        InDg = False
        隐藏拖动()

    End Sub

    Private Sub 隐藏拖动()
        ' A hide request is ignored while the pointer is over DG itself.
        If Not InDg Then
            DG.HideMe()
        Else
            DG.ShowMe()
        End If
    End Sub

    Private Sub 重绘拖动区()
        Select Case 行.排列
            Case 模板.流式排列.右左上下, 模板.流式排列.右左下上
                ' The overlay wraps LIP's absolute size plus 20, at (-10, -10). Example: LIP 100 x
                ' 50 gives a 120 x 70 overlay.
                DG.Dv.尺寸 = New Size(Math.Abs(LIP.Width) + 20, Math.Abs(LIP.Height) + 20)
                Canvas.SetLeft(DG, -10)
                Canvas.SetTop(DG, -10)
            Case Else
                DG.Dv.尺寸 = New Size(Math.Abs(LIP.Width) + 20, Math.Abs(LIP.Height) + 20)
                Canvas.SetLeft(DG, -10)
                Canvas.SetTop(DG, -10)
        End Select
    End Sub

    Private Sub DG_指令(C As 模板.操作类型) Handles DG.指令
        Select Case C
            Case 模板.操作类型.锁定
                ' The warning is shown only when the new state is locked. The 锁定控件 event is sent
                ' in both directions with the state packed as JSON in 信息.
                If DG.Dv.锁定 = True Then
                    RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容 With {.编号 = 0, .信息 = "当前元素已锁定,无法进行鼠标操作"})
                End If
                Dim u = New 模板.控件 With {.锁定 = DG.Dv.锁定, .编号 = 行.编号, .数据 = ""}
                Dim s = New 模板.事件内容(u.编号) With {.信息 = JsonConvert.SerializeObject(u)}
                RaiseEvent 返回指令(模板.单元事件.锁定控件, s)
            Case 模板.操作类型.坐标
                行.坐标 = New Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))
                If 行.为模 Then
                    行.边界.值 = 属性.边界值(Me, 行.坐标, 行.长宽(参.尺寸), 10, "修坐标")
                End If
                K.编号 = 行.编号
                K.类型 = 模板.控件类型.表格
                K.数据 = JsonConvert.SerializeObject(行)
                RaiseEvent 控件更新(C, K)
            ' Drag steps raise nothing here; movement is handled in DG_返回位移.
            Case 模板.操作类型.拖动
            Case Else
                K.编号 = 行.编号
                K.类型 = 模板.控件类型.表格
                K.数据 = JsonConvert.SerializeObject(行)
                RaiseEvent 控件更新(C, K)
        End Select
    End Sub

    Private Sub ED_LIP_PreviewMouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs) Handles Me.PreviewMouseWheel
        ' Shift+wheel rotates by one degree per event, direction from the sign of Delta. Handled
        ' is set so ancestors do not also scroll.
        If Keyboard.IsKeyDown(Key.LeftShift) Then

            If DG.Dv.锁定 Then
                MsgTimes += 1
                If MsgTimes = 1 Then
                    RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容 With {.编号 = 0, .信息 = "当前元素已锁定,无法进行鼠标操作"})
                    e.Handled = True
                    MsgTimes = 0
                End If
            Else
                MsgTimes = 0
                If e.Delta > 0 Then
                    行.角度 += 1
                Else
                    行.角度 -= 1
                End If
                K.编号 = 行.编号
                K.类型 = 模板.控件类型.表格
                K.数据 = JsonConvert.SerializeObject(行)
                Me.RenderTransformOrigin = New Point(0.5, 0.5)
                Me.RenderTransform = New RotateTransform(行.角度)
                RaiseEvent 控件更新(模板.操作类型.角度, K)
                e.Handled = True
            End If
        End If


    End Sub

    Private Sub ED_LIP_PreviewMouseUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles LIP.PreviewMouseUp
        行.坐标 = New Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))
        ' Either Ctrl key skips the commit, so Ctrl-clicks for multi-selection do not publish a
        ' position change.
        If Not Keyboard.IsKeyDown(Key.LeftCtrl) And Not Keyboard.IsKeyDown(Key.RightCtrl) Then
            修坐标()
        End If

    End Sub

    Public Sub 修坐标()
        ' Publishes the model as a property update, then reports rows and columns asynchronously.
        If 行.为模 Then
            行.边界.值 = 属性.边界值(Me, 行.坐标, 行.长宽(参.尺寸), 10, "")
        End If
        K.编号 = 行.编号
        K.类型 = 模板.控件类型.表格
        K.数据 = JsonConvert.SerializeObject(行)
        RaiseEvent 控件更新(模板.操作类型.属性, K)
        返回行列("修坐标")
    End Sub


    Private Sub DG_返回位移(P As System.Windows.Point) Handles DG.返回位移
        ' With Left Alt or either Shift held, a copy request with 编号 0 is raised before moving.
        ' The serialized 行 therefore still carries the pre-move position.
        If Keyboard.IsKeyDown(Key.LeftAlt) Or Keyboard.IsKeyDown(Key.RightShift) Or Keyboard.IsKeyDown(Key.LeftShift) Then
            K.编号 = 0
            K.类型 = 模板.控件类型.表格
            K.数据 = JsonConvert.SerializeObject(行)
            RaiseEvent 控件更新(模板.操作类型.复制, K)
        End If
        Trace.WriteLine("DG_返回位移============")
        ' The delta is converted using 行.角度 before it is applied to the canvas position.
        P = CyvoTo.数据.坐标.转坐标(P, 行.角度)
        ' Left Shift moves only horizontally, Right Shift only vertically, and anything else moves
        ' both ways.
        If Keyboard.IsKeyDown(Key.LeftShift) Then
            Canvas.SetLeft(Me, Canvas.GetLeft(Me) + P.X)
        ElseIf Keyboard.IsKeyDown(Key.RightShift) Then
            Canvas.SetTop(Me, Canvas.GetTop(Me) + P.Y)
        Else
            Canvas.SetLeft(Me, Canvas.GetLeft(Me) + P.X)
            Canvas.SetTop(Me, Canvas.GetTop(Me) + P.Y)
        End If
        行.坐标 = New Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))
        行.边界.值 = 属性.边界值(Me, 行.坐标, 行.长宽(参.尺寸), 10, "")
        ' True when the left edge is at X 35 or less.
        DG.左侧露出 = IIf(行.坐标.X > 35, False, True)
        返回行列("DG_返回位移")
    End Sub

    Private Sub 返回行列(提示 As String)
        Dim 操作 = New 全局.操作记录 With {.操作 = "EDLIP返回行列", .编号 = 行.编号}
        Dim 请求 = New 全局.请求 With {.CZ = 操作}
        AddHandler 请求.可否执行, AddressOf PN_可否执行
        ' Like 新表格, the request runs on a worker thread and the report is marshalled back by
        ' PN_可否执行.
        Dim tr = New Thread(New ThreadStart(AddressOf 请求.执行))
        tr.Start()

    End Sub

    Private Sub PN_可否执行(v As Boolean)
        If v Then
            Dim sp = New RunHandler(AddressOf 执行返回行列)
            Dispatcher.Invoke(sp)
        End If
    End Sub

    Private Sub 执行返回行列()
        ' The shared 基本 is refilled on each report and sent as JSON keyed by 行.编号.
        Dim s = New 模板.事件内容(行.编号)

        基本.标记 = "表格"
        基本.坐标 = 行.坐标
        基本.行 = 行.行数
        基本.列 = 行.列数
        基本.边界 = 行.边界

        s.信息 = JsonConvert.SerializeObject(基本)
        RaiseEvent 返回指令(模板.单元事件.返回行列, s)
    End Sub

    Private Sub ED_LIP_PreviewMouseRightButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles Me.PreviewMouseRightButtonDown
        ' A right button press publishes the current model as a property update before any other
        ' handling.
        K.编号 = 行.编号
        K.类型 = 模板.控件类型.表格
        K.数据 = JsonConvert.SerializeObject(行)
        RaiseEvent 控件更新(模板.操作类型.属性, K)
    End Sub


    Public Sub 选择整行(编号 As Long)
        LIP.选择整行(编号)

    End Sub

    Public Sub 选择整列(列 As Long)
        ' The column request is forwarded to LIP with True as its second argument.
        LIP.选择整列(列, True)
    End Sub
End Class
