' Shows one drawing element on a WPF canvas as a solid or dashed rectangle, a vector path, or a
' straight line, and keeps the element data in 元 in step with what the user does on screen. 画图 and
' 赋值 read the style from 关联.元(元, 参), show one child visual and hide the rest, then 矩阵化 redraws the
' repeated copies in JZ. The DG overlay sits 10 units outside the element on every side and
' reports resizes, moves, lock toggles and other commands; each handler writes the result back
' into 元. Changes go out through 返回指令, which carries a JSON 模板.基本 or a prompt, and through 控件更新,
' which carries the whole element as JSON. 加载 should run after 元 and 参 are assigned, and 保存
' exports SBox as a PNG with the element JSON embedded in it.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Shapes
Imports CyvoTo
Public Class ED_BOX
    ''' <summary>
    ''' Raised for layout reports (返回行列), lock changes, and "element locked" prompts, and also
    ''' re-raises any command from 返回指令 that is not a drag show or hide.
    ''' </summary>
    Public Event 返回指令(ByVal 指令 As 模板.单元事件, ByVal 内容 As 模板.事件内容)
    ''' <summary>
    ''' The 控件 argument holds the element serialized to JSON in 数据, and 指令 says what happened: 属性,
    ''' 坐标, 复制, or whatever operation DG reported.
    ''' </summary>
    Public Event 控件更新(ByVal 指令 As 模板.操作类型, ByVal C As 模板.控件)
    Private _版本 As CyvoTo.软件版本 = CyvoTo.软件版本.专业版
    Private _拖动 As Boolean = True
    ''' <summary>
    ''' Row data combined with 元 through 关联.元; the first path of that result supplies every fill,
    ''' stroke, dash and corner value used for drawing.
    ''' </summary>
    Private _参 As New 模板.行
    Private _元 As New 模板.图元
    ''' <summary>
    ''' Reused by the wheel and coordinate handlers. At construction it serializes the initial empty
    ''' element, so its 编号 and 数据 are refreshed before each raise.
    ''' </summary>
    Private K As New 模板.控件 With {.类型 = 模板.控件类型.图元, .编号 = 元.编号, .数据 = Newtonsoft.Json.JsonConvert.SerializeObject(元)}

    ''' <summary>
    ''' Shared scratch object. 画图 and 修坐标 overwrite its fields and serialize it, so any field not
    ''' set on a given call keeps its previous value.
    ''' </summary>
    Private 基本 As New 模板.基本
    Private _内件 As Boolean = False
    Private _设计 As Boolean = True
    Public Property 版本() As CyvoTo.软件版本
        Get
            Return _版本
        End Get
        Set(ByVal val As CyvoTo.软件版本)
            _版本 = val
        End Set
    End Property
    Public Property 拖动() As Boolean
        Get
            Return _拖动
        End Get
        Set(ByVal val As Boolean)
            _拖动 = val
        End Set
    End Property


    Public Property 参 As 模板.行
        Get
            Return _参
        End Get
        Set(ByVal value As 模板.行)
            _参 = value
        End Set
    End Property

    Public Property 元 As 模板.图元
        Get
            Return _元
        End Get
        Set(ByVal value As 模板.图元)
            _元 = value
        End Set
    End Property

    ''' <summary>
    ''' The lock flag lives in DG's value object, and the setter also calls DG.锁定 so the overlay
    ''' picks up the change at once.
    ''' </summary>
    Public Property 锁定() As Boolean
        Get
            Return DG.Dv.锁定
        End Get
        Set(ByVal value As Boolean)
            DG.Dv.锁定 = value
            DG.锁定()
        End Set
    End Property
    ''' <summary>
    ''' Stored on DG; a 选态 of 0 makes the left-button-up handler ignore the drop.
    ''' </summary>
    Public Property 选择() As 模板.选择态
        Get
            Return DG.选择
        End Get
        Set(ByVal value As 模板.选择态)
            DG.选择 = value
        End Set
    End Property

    Public Property 类型() As DragZoom
        Get
            Return DG.Dv.类型
        End Get
        Set(ByVal value As DragZoom)
            DG.Dv.类型 = value
        End Set
    End Property
    ''' <summary>
    ''' Makes sure at least one SVG entry exists and returns the first one. The vector branches read
    ''' the geometry text from here, not from the associated path P.
    ''' </summary>
    Private Function 路径() As 模板.图元.SVG
        If 元.路径.Count <= 0 Then 元.路径.Add(New 模板.图元.SVG)
        Return 元.路径.First
    End Function
    ''' <summary>
    ''' Places the control at 元.坐标 on its parent canvas after drawing at the stored size; call it
    ''' once 元 and 参 are set.
    ''' </summary>
    Public Sub 加载()
        If 元.路径.Count <= 0 Then 元.路径.Add(New 模板.图元.SVG)
        画图(元.尺寸)
        Canvas.SetLeft(Me, 元.坐标.X)
        Canvas.SetTop(Me, 元.坐标.Y)
    End Sub
    ''' <summary>
    ''' Works the element size back from the overlay size by taking 10 off each dimension, so an
    ''' overlay of 120x80 gives 110x70. It then recomputes the bounds with a margin of 10 and
    ''' redraws.
    ''' </summary>
    Private Sub DG_ReDv(ByVal V As ED_Drag.Dvalue, ByVal 提示 As String) Handles DG.ReDv
        元.尺寸 = New Size(V.尺寸.Width - 10, V.尺寸.Height - 10)
        元.边界.值 = 属性.边界值(Me, 元.坐标, 元.尺寸, 10, "")
        Me.Width = 元.尺寸.Width
        Me.Height = 元.尺寸.Height
        画图(元.尺寸)
    End Sub
    ''' <summary>
    ''' Takes S as the element size itself, with no margin adjustment, resizes the control to it,
    ''' and redraws; D also rebuilds and shows the overlay.
    ''' </summary>
    Public Sub 绘制(ByVal S As Size, Optional D As Boolean = False)
        元.尺寸 = New Size(S.Width, S.Height)
        Me.Width = 元.尺寸.Width
        Me.Height = 元.尺寸.Height

        画图(元.尺寸, D)
    End Sub
    ''' <summary>
    ''' Every error in this block is traced, and the control then falls back to 100x100 instead of
    ''' failing; a bad geometry or dash string ends up here.
    ''' </summary>
    Public Sub 画图(ByVal S As Size, Optional D As Boolean = False)
        Try
            If D Then
                ' Math.Abs keeps the overlay size positive when a size is negative. The extra 20
                ' and the offset of -10 leave a 10-unit rim on each side.
                DG.Dv.尺寸 = New Size(Math.Abs(S.Width) + 20, Math.Abs(S.Height) + 20)
                Canvas.SetLeft(DG, -10)
                Canvas.SetTop(DG, -10)
                DG.ShowMe()
            End If
            If 元.路径.Count <= 0 Then 元.路径.Add(New 模板.图元.SVG)
            ' Style values come from the element merged with the row through 关联.元, not straight
            ' from 元.
            Dim P = 关联.元(元, 参).路径.First
            Dim M As 模板.事件内容
            Select Case 元.类型
                Case 模板.图元.图元类型.矩形
                    BX.Visibility = Visibility.Hidden
                    SBox.Visibility = Visibility.Hidden
                    ' An empty dash pattern draws with a Border, which allows a different radius
                    ' per corner and a 线框 thickness. A dashed outline needs a Rectangle instead,
                    ' which takes one 倒角 radius and a 粗细 stroke width.
                    If Len(P.虚线.Trim) <= 0 Then
                        RX.Visibility = Visibility.Hidden
                        SX.Visibility = Visibility.Visible
                        SX.Width = 元.尺寸.Width
                        SX.Height = 元.尺寸.Height
                        SX.Background = 颜色.笔刷(P.透明, P.填充, False)
                        SX.BorderBrush = 颜色.笔刷(P.线透, P.线色, False)
                        SX.BorderThickness = P.线框
                        SX.CornerRadius = New CornerRadius(P.圆角.Left, P.圆角.Top, P.圆角.Right, P.圆角.Bottom)
                    Else
                        SX.Visibility = Visibility.Hidden
                        RX.Visibility = Visibility.Visible
                        RX.Width = 元.尺寸.Width
                        RX.Height = 元.尺寸.Height
                        RX.Fill = 颜色.笔刷(P.透明, P.填充, False)
                        RX.StrokeDashArray = Windows.Media.DoubleCollection.Parse(P.虚线)
                        RX.Stroke = 颜色.笔刷(P.线透, P.线色, False)
                        RX.StrokeThickness = P.粗细
                        RX.RadiusX = P.倒角
                        RX.RadiusY = P.倒角
                    End If
                Case 模板.图元.图元类型.矢量
                    BX.Visibility = Visibility.Hidden
                    RX.Visibility = Visibility.Hidden
                    SX.Visibility = Visibility.Hidden
                    SBox.Visibility = Visibility.Visible
                    SBox.Width = 元.尺寸.Width
                    SBox.Height = 元.尺寸.Height
                    ' Geometry.Parse reads WPF path mini-language; text it cannot parse throws and
                    ' is handled by the Catch below.
                    SV.Data = Windows.Media.Geometry.Parse(路径.原图.数据)
                    SV.Fill = 颜色.笔刷(P.透明, P.填充, False)
                    SV.StrokeDashArray = Windows.Media.DoubleCollection.Parse(P.虚线)
                    SV.Stroke = 颜色.笔刷(P.线透, P.线色, False)
                    SV.StrokeThickness = P.线宽
                    Dim 阴影 As New Windows.Media.Effects.DropShadowEffect()
                    阴影.Direction = 元.阴影.角度
                    阴影.BlurRadius = 元.阴影.半径
                    阴影.ShadowDepth = 元.阴影.距离
                    阴影.Color = 元.阴影.颜色
                    阴影.Opacity = 元.阴影.透明 / P.透明
                    ' An angle of zero counts as "no shadow", even when a radius or distance is
                    ' set.
                    If 元.阴影.角度 = 0 Then
                        SV.Effect = Nothing
                    Else
                        SV.Effect = 阴影
                    End If
                ' Every other type draws the line BX from (0,0). 对角 ends at (W,H), 垂直 at (0,H) and
                ' 水平 at (W,0), while 斜角 runs from (0,H) to (W,0). Any other 方向 keeps the earlier
                ' end point.
                Case Else
                    BX.Visibility = Visibility.Visible
                    RX.Visibility = Visibility.Hidden
                    SX.Visibility = Visibility.Hidden
                    SBox.Visibility = Visibility.Hidden
                    BX.X1 = 0
                    BX.Y1 = 0
                    Select Case 元.方向
                        Case 模板.图元.方向类型.对角
                            BX.X2 = 元.尺寸.Width
                            BX.Y2 = 元.尺寸.Height
                        Case 模板.图元.方向类型.垂直
                            BX.X2 = 0
                            BX.Y2 = 元.尺寸.Height
                        Case 模板.图元.方向类型.水平
                            BX.X2 = 元.尺寸.Width
                            BX.Y2 = 0
                        Case 模板.图元.方向类型.斜角
                            BX.X1 = 0
                            BX.Y1 = 元.尺寸.Height
                            BX.X2 = 元.尺寸.Width
                            BX.Y2 = 0
                    End Select
                    BX.StrokeDashArray = Windows.Media.DoubleCollection.Parse(P.虚线)
                    BX.Stroke = 颜色.笔刷(P.线透, P.线色, False)
                    BX.StrokeThickness = P.线宽
            End Select
            ' Reports position, size and bounds as JSON under the tag "图元" once drawing succeeds,
            ' before the matrix copies are rebuilt.
            M = New 模板.事件内容(元.编号)
            基本.标记 = "图元"
            基本.坐标 = 元.坐标
            基本.尺寸 = 元.尺寸
            基本.边界 = 元.边界
            M.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(基本)
            RaiseEvent 返回指令(模板.单元事件.返回行列, M)
            矩阵化()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
            Me.Width = 100
            Me.Height = 100
        End Try
    End Sub
    ''' <summary>
    ''' Draws the same way as 画图 and also positions the control. It gives the rectangle branch a
    ''' shadow too, but sends no report and catches nothing, so parse errors reach the caller.
    ''' </summary>
    Sub 赋值()
        Canvas.SetLeft(Me, 元.坐标.X)
        Canvas.SetTop(Me, 元.坐标.Y)
        If 元.路径.Count <= 0 Then 元.路径.Add(New 模板.图元.SVG)
        Dim P = 关联.元(元, 参).路径.First
        Select Case 元.类型
            Case 模板.图元.图元类型.矩形
                BX.Visibility = Visibility.Hidden
                SBox.Visibility = Visibility.Hidden
                If Len(P.虚线.Trim) <= 0 Then
                    RX.Visibility = Visibility.Hidden
                    SX.Visibility = Visibility.Visible
                    SX.Width = 元.尺寸.Width
                    SX.Height = 元.尺寸.Height
                    SX.Background = 颜色.笔刷(P.透明, P.填充, False)
                    SX.BorderBrush = 颜色.笔刷(P.线透, P.线色, False)
                    SX.BorderThickness = P.线框
                    SX.CornerRadius = New CornerRadius(P.圆角.Left, P.圆角.Top, P.圆角.Right, P.圆角.Bottom)
                Else
                    SX.Visibility = Visibility.Hidden
                    RX.Visibility = Visibility.Visible
                    RX.Width = 元.尺寸.Width
                    RX.Height = 元.尺寸.Height
                    RX.Fill = 颜色.笔刷(P.透明, P.填充, False)
                    RX.StrokeDashArray = Windows.Media.DoubleCollection.Parse(P.虚线)
                    RX.Stroke = 颜色.笔刷(P.线透, P.线色, False)
                    RX.StrokeThickness = P.粗细
                    RX.RadiusX = P.倒角
                    RX.RadiusY = P.倒角
                End If
                ' The same effect instance goes to both rectangle visuals; only the visible one
                ' shows it.
                Dim 阴影 As New Windows.Media.Effects.DropShadowEffect()
                阴影.Direction = 元.阴影.角度
                阴影.BlurRadius = 元.阴影.半径
                阴影.ShadowDepth = 元.阴影.距离
                阴影.Color = 元.阴影.颜色
                阴影.Opacity = 元.阴影.透明 / P.透明
                If 元.阴影.角度 = 0 Then
                    RX.Effect = Nothing
                    SX.Effect = Nothing
                Else
                    RX.Effect = 阴影
                    SX.Effect = 阴影
                End If
            Case 模板.图元.图元类型.矢量
                BX.Visibility = Visibility.Hidden
                RX.Visibility = Visibility.Hidden
                SX.Visibility = Visibility.Hidden
                SBox.Visibility = Visibility.Visible
                SBox.Width = 元.尺寸.Width
                SBox.Height = 元.尺寸.Height
                SV.Data = Windows.Media.Geometry.Parse(路径.原图.数据)
                SV.Fill = 颜色.笔刷(P.透明, P.填充, False)
                SV.StrokeDashArray = Windows.Media.DoubleCollection.Parse(P.虚线)
                SV.Stroke = 颜色.笔刷(P.线透, P.线色, False)
                SV.StrokeThickness = P.线宽
                Dim 阴影 As New Windows.Media.Effects.DropShadowEffect()
                阴影.Direction = 元.阴影.角度
                阴影.BlurRadius = 元.阴影.半径
                阴影.ShadowDepth = 元.阴影.距离
                阴影.Color = 元.阴影.颜色
                阴影.Opacity = 元.阴影.透明 / P.透明
                If 元.阴影.角度 = 0 Then
                    SV.Effect = Nothing
                Else
                    SV.Effect = 阴影
                End If
            Case Else
                BX.Visibility = Visibility.Visible
                RX.Visibility = Visibility.Hidden
                SX.Visibility = Visibility.Hidden
                SBox.Visibility = Visibility.Hidden
                BX.X1 = 0
                BX.Y1 = 0
                Select Case 元.方向
                    Case 模板.图元.方向类型.对角
                        BX.X2 = 元.尺寸.Width
                        BX.Y2 = 元.尺寸.Height
                    Case 模板.图元.方向类型.垂直
                        BX.X2 = 0
                        BX.Y2 = 元.尺寸.Height
                    Case 模板.图元.方向类型.水平
                        BX.X2 = 元.尺寸.Width
                        BX.Y2 = 0
                    Case 模板.图元.方向类型.斜角
                        BX.X1 = 0
                        BX.Y1 = 元.尺寸.Height
                        BX.X2 = 元.尺寸.Width
                        BX.Y2 = 0
                End Select
                BX.StrokeDashArray = Windows.Media.DoubleCollection.Parse(P.虚线)
                BX.Stroke = 颜色.笔刷(P.线透, P.线色, False)
                BX.StrokeThickness = P.线宽
        End Select
        矩阵化()
    End Sub
    ''' <summary>
    ''' Drag show and hide requests are handled here, and every other command passes through
    ''' unchanged.
    ''' </summary>
    Private Sub LIP_返回指令(ByVal 指令 As 模板.单元事件, ByVal 内容 As 模板.事件内容)
        Select Case 指令
            Case 模板.单元事件.拖动显示 : 显示拖动(" LIP_返回指令:拖动显示")
            Case 模板.单元事件.拖动隐藏 : 隐藏拖动()
            Case Else
                RaiseEvent 返回指令(指令, 内容)
        End Select
    End Sub

    ''' <summary>
    ''' When true, 显示拖动 always hides the overlay instead of showing it.
    ''' </summary>
    Public Property 内件() As Boolean
        Get
            Return _内件
        End Get
        Set(ByVal val As Boolean)
            _内件 = val
        End Set
    End Property

    ''' <summary>
    ''' When false, hovering no longer brings up the overlay.
    ''' </summary>
    Public Property 设计() As Boolean
        Get
            Return _设计
        End Get
        Set(ByVal val As Boolean)
            _设计 = val
        End Set
    End Property

    ''' <summary>
    ''' Without LeftCtrl, hovering shows the overlay if it is not already shown, the element is
    ''' unlocked and design mode is on. Holding LeftCtrl hides it.
    ''' </summary>
    Private Sub ED_LIP_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles Me.MouseMove
        If Not Keyboard.IsKeyDown(Key.LeftCtrl) Then
            If Not DG.显示 And Not 锁定 And 设计 Then
                重绘拖动区()
                DG.ShowMe()
            End If
        Else
            DG.HideMe()
        End If
    End Sub
    ''' <summary>
    ''' The overlay is 20 larger and shifted by -10, so a 100x50 element gets a 120x70 overlay
    ''' placed at (-10,-10).
    ''' </summary>
    Private Sub 重绘拖动区()
        DG.Dv.尺寸 = New Size(元.尺寸.Width + 20, 元.尺寸.Height + 20)
        Canvas.SetLeft(DG, -10)
        Canvas.SetTop(DG, -10)
    End Sub
    ''' <summary>
    ''' Child elements and locked elements never get the overlay; this call hides it for them
    ''' instead.
    ''' </summary>
    Private Sub 显示拖动(Optional ByVal 提示 As String = "")
        Trace.WriteLine("显示拖动")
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
    ''' <summary>
    ''' Set while the pointer is over the overlay, so a hide request from a child leaves it visible
    ''' until the pointer actually leaves.
    ''' </summary>
    Dim InDg As Boolean = False
    Private Sub DG_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles DG.MouseEnter
        InDg = True
        显示拖动("DG_MouseEnter")
    End Sub
    Private Sub DG_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles DG.MouseLeave
        InDg = False
        隐藏拖动()
    End Sub

    ''' <summary>
    ''' Leaving the control itself hides the overlay no matter what InDg says.
    ''' </summary>
    Private Sub ED_LIP_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles Me.MouseLeave
        DG.HideMe()

    End Sub

    ''' <summary>
    ''' Hides the overlay only when the pointer is outside it; otherwise it shows it again.
    ''' </summary>
    Private Sub 隐藏拖动()
        If Not InDg Then
            DG.HideMe()
        Else
            DG.ShowMe()
        End If
    End Sub
    ''' <summary>
    ''' Ignored when 选态 is 0. Otherwise it copies the control's final canvas position into 元.坐标
    ''' before reporting it.
    ''' </summary>
    Private Sub ED_BSP_MouseUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles Me.PreviewMouseLeftButtonUp
        If 选择.选态 = 0 Then Return
        元.坐标 = New Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))

        修坐标()

    End Sub
    ''' <summary>
    ''' Bounds are recomputed only when 为模 is set. 基本.尺寸 is not refreshed here and keeps the value
    ''' from the last 画图. A full 属性 update follows the layout report.
    ''' </summary>
    Sub 修坐标()
        Dim M As 模板.事件内容
        If 元.为模 Then 元.边界.值 = 属性.边界值(Me, 元.坐标, 元.尺寸, 10, "")

        M = New 模板.事件内容(元.编号)
        基本.标记 = "图元"
        基本.坐标 = 元.坐标
        基本.边界 = 元.边界
        M.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(基本)
        RaiseEvent 返回指令(模板.单元事件.返回行列, M)
        Dim b As New 模板.控件 With {.类型 = 模板.控件类型.图元, .编号 = 元.编号, .数据 = Newtonsoft.Json.JsonConvert.SerializeObject(元)}
        RaiseEvent 控件更新(模板.操作类型.属性, b)
    End Sub
    ''' <summary>
    ''' Shift plus the wheel turns the element by one degree per notch; a locked element gets a
    ''' prompt instead. The new angle reaches the host only through 控件更新, and no visual is rotated
    ''' here.
    ''' </summary>
    Private Sub ED_BSP_PreviewMouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs) Handles Me.PreviewMouseWheel
        If Keyboard.IsKeyDown(Key.LeftShift) Then
            If DG.Dv.锁定 Then
                RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容 With {.编号 = 0, .信息 = "当前元素已锁定,无法进行鼠标操作"})
                e.Handled = True
                Exit Sub
            End If
            If e.Delta > 0 Then
                元.角度 += 1
            Else
                元.角度 -= 1
            End If
            Dim P = New Point(元.尺寸.Width, 元.尺寸.Height)
            K.编号 = 元.编号
            K.数据 = Newtonsoft.Json.JsonConvert.SerializeObject(元)
            RaiseEvent 控件更新(模板.操作类型.属性, K)

            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' For a lock toggle, the 控件 sent carries only the lock flag and 编号, with empty data. A
    ''' coordinate update syncs 元.坐标 from the canvas first. Any other operation is forwarded with a
    ''' fresh snapshot of the element.
    ''' </summary>
    Private Sub DG_指令(ByVal C As 模板.操作类型) Handles DG.指令
        Select Case C
            Case 模板.操作类型.锁定
                If DG.Dv.锁定 = True Then
                    RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容 With {.编号 = 0, .信息 = "当前元素已锁定,无法进行鼠标操作"})
                End If
                Dim TK As New 模板.控件 With {.锁定 = DG.Dv.锁定, .编号 = 元.编号, .数据 = ""}
                Dim M As New 模板.事件内容(TK.编号)
                M.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(TK)
                RaiseEvent 返回指令(模板.单元事件.锁定控件, M)
            Case 模板.操作类型.坐标

                元.坐标 = New Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))
                If 元.为模 Then 元.边界.值 = 属性.边界值(Me, 元.坐标, 元.尺寸, 10, "")
                K.编号 = 元.编号
                K.数据 = Newtonsoft.Json.JsonConvert.SerializeObject(元)
                RaiseEvent 控件更新(C, K)
            Case Else
                Dim CC As New 模板.控件 With {.类型 = 模板.控件类型.图元, .编号 = 元.编号, .数据 = Newtonsoft.Json.JsonConvert.SerializeObject(元)}
                RaiseEvent 控件更新(C, CC)
        End Select
    End Sub
    ''' <summary>
    ''' With Alt or either Shift held, a 复制 update is raised first, and its snapshot still holds the
    ''' position from before this move.
    ''' </summary>
    Private Sub DG_返回位移(P As System.Windows.Point) Handles DG.返回位移
        If Keyboard.IsKeyDown(Key.LeftAlt) Or Keyboard.IsKeyDown(Key.RightShift) Or Keyboard.IsKeyDown(Key.LeftShift) Then
            Dim b As New 模板.控件 With {.类型 = 模板.控件类型.图元, .编号 = 元.编号, .数据 = Newtonsoft.Json.JsonConvert.SerializeObject(元)}
            RaiseEvent 控件更新(模板.操作类型.复制, b)

        End If
        ' The drag delta is turned through 元.角度, so the move follows the element's rotated frame.
        ' LeftShift then limits it to X and RightShift to Y.
        P = CyvoTo.数据.坐标.转坐标(P, 元.角度)
        If Keyboard.IsKeyDown(Key.LeftShift) Then
            Canvas.SetLeft(Me, Canvas.GetLeft(Me) + P.X)
        ElseIf Keyboard.IsKeyDown(Key.RightShift) Then
            Canvas.SetTop(Me, Canvas.GetTop(Me) + P.Y)
        Else
            Canvas.SetLeft(Me, Canvas.GetLeft(Me) + P.X)
            Canvas.SetTop(Me, Canvas.GetTop(Me) + P.Y)
        End If
        元.坐标 = New Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))
        ' True when X is 35 or less, so X = 20 gives True and X = 40 gives False.
        DG.左侧露出 = IIf(元.坐标.X > 35, False, True)
    End Sub

    ''' <summary>
    ''' Each right-button press sends the current element as a 属性 update.
    ''' </summary>
    Private Sub ED_BOX_PreviewMouseRightButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles Me.PreviewMouseRightButtonDown
        Dim b As New 模板.控件 With {.类型 = 模板.控件类型.图元, .编号 = 元.编号, .数据 = Newtonsoft.Json.JsonConvert.SerializeObject(元)}
        RaiseEvent 控件更新(模板.操作类型.属性, b)
    End Sub

    ''' <summary>
    ''' Rebuilds the JZ layer as a grid of 横向 by 纵向 cells, skipping (0,0) where the main visual
    ''' sits. A count of 1 by 1, or any count of zero or less, adds nothing.
    ''' </summary>
    Private Sub 矩阵化()
        JZ.Children.Clear()
        For x = 0 To 元.矩阵.横向 - 1
            For y = 0 To 元.矩阵.纵向 - 1
                If x = 0 And y = 0 Then Continue For
                ' A rectangle copy is rebuilt from P just like the main visual; both kinds of
                ' visual are created, but only one is added. Every other type, vector included, is
                ' copied as a Line that takes its stroke from BX.
                If 元.类型 = 模板.图元.图元类型.矩形 Then
                    Dim NRX As New Rectangle, NSX As New Border, P = 关联.元(元, 参).路径.First
                    If Len(P.虚线.Trim) <= 0 Then
                        NSX.Width = 元.尺寸.Width
                        NSX.Height = 元.尺寸.Height
                        NSX.Background = 颜色.笔刷(P.透明, P.填充, False)
                        NSX.BorderBrush = 颜色.笔刷(P.线透, P.线色, False)
                        NSX.BorderThickness = P.线框
                        NSX.CornerRadius = New CornerRadius(P.圆角.Left, P.圆角.Top, P.圆角.Right, P.圆角.Bottom)
                        ' The spacing is size plus gap minus 1, so with W = 50 and 列距 = 5 the
                        ' columns start at 0, 54 and 108.
                        Canvas.SetLeft(NSX, x * (元.尺寸.Width + 元.矩阵.列距 - 1))
                        Canvas.SetTop(NSX, y * (元.尺寸.Height + 元.矩阵.行距 - 1))
                        JZ.Children.Add(NSX)
                    Else
                        NRX.Width = 元.尺寸.Width
                        NRX.Height = 元.尺寸.Height
                        NRX.Fill = 颜色.笔刷(P.透明, P.填充, False)
                        NRX.StrokeDashArray = Windows.Media.DoubleCollection.Parse(P.虚线)
                        NRX.Stroke = 颜色.笔刷(P.线透, P.线色, False)
                        NRX.StrokeThickness = P.粗细
                        NRX.RadiusX = P.倒角
                        NRX.RadiusY = P.倒角
                        Canvas.SetLeft(NRX, x * (元.尺寸.Width + 元.矩阵.列距 - 1))
                        Canvas.SetTop(NRX, y * (元.尺寸.Height + 元.矩阵.行距 - 1))
                        JZ.Children.Add(NRX)

                    End If

                    Dim 阴影 As New Windows.Media.Effects.DropShadowEffect()
                    阴影.Direction = 元.阴影.角度
                    阴影.BlurRadius = 元.阴影.半径
                    阴影.ShadowDepth = 元.阴影.距离
                    阴影.Color = 元.阴影.颜色
                    阴影.Opacity = 元.阴影.透明 / P.透明
                    If 元.阴影.角度 = 0 Then
                        NRX.Effect = Nothing
                        NSX.Effect = Nothing
                    Else
                        NRX.Effect = 阴影
                        NSX.Effect = 阴影
                    End If
                Else
                    Dim NBX As New Line
                    NBX.Width = BX.Width
                    NBX.Height = BX.Height
                    NBX.X1 = BX.X1
                    NBX.X2 = BX.X2
                    NBX.Y1 = BX.Y1
                    ' If 方向 matches no case below, the copy stays a flat segment from BX's X1 to
                    ' X2 at height Y1.
                    NBX.Y2 = NBX.Y1
                    Select Case 元.方向
                        Case 模板.图元.方向类型.对角
                            NBX.X2 = 元.尺寸.Width
                            NBX.Y2 = 元.尺寸.Height
                        Case 模板.图元.方向类型.垂直
                            NBX.X2 = 0
                            NBX.Y2 = 元.尺寸.Height
                        Case 模板.图元.方向类型.水平
                            NBX.X2 = 元.尺寸.Width
                            NBX.Y2 = 0
                        Case 模板.图元.方向类型.斜角
                            NBX.X1 = 0
                            NBX.Y1 = 元.尺寸.Height
                            NBX.X2 = 元.尺寸.Width
                            NBX.Y2 = 0
                    End Select
                    NBX.StrokeDashArray = BX.StrokeDashArray
                    NBX.Stroke = BX.Stroke
                    NBX.StrokeThickness = BX.StrokeThickness
                    Canvas.SetLeft(NBX, x * (元.尺寸.Width + 元.矩阵.列距 - 1))
                    Canvas.SetTop(NBX, y * (元.尺寸.Height + 元.矩阵.行距 - 1))
                    JZ.Children.Add(NBX)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' SBox gets a white background only while the dialog and render run, so transparent areas come
    ''' out white; it is cleared afterwards, even when the user cancels.
    ''' </summary>
    Public Sub 保存()
        SBox.Background = 颜色.白色笔刷
        Dim p As String = ""
        Dim sto As New Microsoft.Win32.SaveFileDialog
        sto.Filter = "易字帖文件(*.png)|*.png"
        sto.FileName = CyvoTo.Unix.NowToStr & ".png"
        sto.InitialDirectory = 模板.地址库.图形地址
        sto.AddExtension = True
        sto.RestoreDirectory = True
        If sto.ShowDialog() Then
            p = sto.FileName.ToString
            ' 文件.后缀 turns the chosen path into a 后缀类型, and SaveMade writes JPEG only for Jpg and
            ' PNG for anything else.
            Dim c = 文件.后缀(p)
            SaveMade(p, c, False)
            Dim S As String
            S = Newtonsoft.Json.JsonConvert.SerializeObject(Me.元)
            ' The element JSON is run through 替换.汉字转UT and prefixed with "(" before 写PNG embeds it
            ' in the saved file.
            Dim P1 As String = "(" & 替换.汉字转UT(S)
            EXIF.Img.写PNG(p, P1)
        End If
        SBox.Background = Nothing

    End Sub
    ''' <summary>
    ''' Renders through SaveMem, then writes JPEG when typ is Jpg and PNG for every other value.
    ''' </summary>
    Sub SaveMade(ByVal p As String, Optional ByVal typ As 文件.后缀类型 = 文件.后缀类型.Jpg, Optional 模板 As Boolean = True)
        Dim bitmap As System.Drawing.Bitmap = SaveMem()
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bitmap)

        ' 注意这个名字,你存的时候想设成什么格式的,一定要改,否则类型不一致的话,也会保存失败的.  
        g.DrawImage(bitmap, New System.Drawing.PointF(0, 0))
        g.Dispose()
        Select Case typ
            Case 文件.后缀类型.Jpg
                bitmap.Save(p, System.Drawing.Imaging.ImageFormat.Jpeg)
            Case Else
                bitmap.Save(p, System.Drawing.Imaging.ImageFormat.Png)
        End Select

    End Sub
    ''' <summary>
    ''' Renders only SBox, at 96 DPI, into a System.Drawing bitmap through GridToBmp.
    ''' </summary>
    Public Function SaveMem() As System.Drawing.Bitmap
        Dim GP As New GridToBmp()
        Return GP.BitmapImage2Bitmap(SBox, 96)
    End Function
End Class
