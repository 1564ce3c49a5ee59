' Shows one picture element on a page canvas. 加载 resolves the picture source, loads the bitmap,
' and applies mirroring, opacity, blur, size, tiling, crop region, position and rotation from the
' model in 图. Mouse handlers move, rotate and resize the element. After each change they serialize
' 图, or the smaller 基本 record, to JSON and raise 控件更新 or 返回指令 so the host can store the result.
' DG's lock flag, size and visibility are kept in step with the picture, and its ReDv, 指令 and 返回位移
' events lead into 绘制, command dispatch and position updates. 从页 should be set before 加载 or 控件分拣
' runs, because both read it.
Imports System.IO
Imports System.Windows.Media.Effects
Imports CyvoTo
Imports Newtonsoft.Json

Public Class ED_IMG
    Public Event 返回指令(ByVal 指令 As 模板.单元事件, ByVal 内容 As 模板.事件内容)
    Public Event 控件更新(ByVal 指令 As 模板.操作类型, ByVal C As 模板.控件)

    ''' <summary>
    ''' When 图.全幅 is set, this size replaces 图.尺寸 for the image and for DG's frame.
    ''' </summary>
    Public Property 页尺寸 As Size = New Size(100, 100)
    Public Property 从页 As Integer = 1

    ''' <summary>
    ''' The single model that every handler reads, changes and serializes into its events.
    ''' </summary>
    Public Property 图 As New 模板.图片

    Public Property 锁定 As Boolean
        Get
            Return DG.Dv.锁定
        End Get
        Set(value As Boolean)
            ' The flag is stored in DG.Dv, and DG.锁定 is called after the write so DG applies the
            ' new value.
            DG.Dv.锁定 = value
            DG.锁定()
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

    Public Property 选择 As 模板.选择态
        Get
            Return Me.DG.选择
        End Get
        Set(value As 模板.选择态)
            Me.DG.选择 = value
        End Set
    End Property

    Private Sub ED_IMG_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' DG starts hidden. Mouse entry, mouse movement or 绘制 with D set makes it visible.
        DG.Visibility = Visibility.Hidden
    End Sub


    ''' <summary>
    ''' Rebuilds the whole visual from 图. An exception is only traced, so the steps before it stay
    ''' applied.
    ''' </summary>
    Public Sub 加载(Optional 层深 As Integer = 2, Optional 提示 As String = "", Optional 序号 As Integer = 0)
        Try
            Dim src = 读取图源()
            IMGBRUSH.ImageSource = BindSource(src)

            '元素定义
            IMG.LayoutTransform = New ScaleTransform(
                                       IIf(图.镜像.水平, -1, 1),
                                       IIf(图.镜像.垂直, -1, 1))
            ' 透明 is a percentage, so 50 gives an opacity of 0.5.
            IMG.Opacity = 图.透明 / 100
            Visibility = 图.可见

            Dim BE As New BlurEffect
            BE.Radius = 图.模糊
            IMG.Effect = BE

            ' A full-width picture takes the page size and ignores its own 尺寸.
            IMG.Width = IIf(图.全幅, 页尺寸.Width, 图.尺寸.Width)
            IMG.Height = IIf(图.全幅, 页尺寸.Height, 图.尺寸.Height)
            ' The viewport is relative to the element, so 水密 = 50 and 密度 = 25 give tiles of 0.5 by
            ' 0.25: two tiles across and four down.
            IMGBRUSH.Viewport = New Rect(0, 0, 图.水密 / 100, 图.密度 / 100)
            ' 无 maps to None, 全显 maps to Uniform, and every other layout maps to Fill.
            IMGBRUSH.Stretch = IIf(图.布局 = 模板.图片.布局形式.无, Stretch.None, IIf(图.布局 = 模板.图片.布局形式.全显, Stretch.Uniform, Stretch.Fill))
            ' 垂直, 水平 and 对角 map to the flip modes. Every other value tiles without flipping.
            IMGBRUSH.TileMode = IIf(图.平铺 = 模板.图片.对称形式.垂直, TileMode.FlipY, IIf(图.平铺 = 模板.图片.对称形式.水平, TileMode.FlipX, IIf(图.平铺 = 模板.图片.对称形式.对角, TileMode.FlipXY, TileMode.Tile)))

            区域赋值()

            ' A full-width picture is pinned to the canvas origin, whatever 图.坐标 holds.
            If 图.全幅 Then
                Canvas.SetLeft(Me, 0)
                Canvas.SetTop(Me, 0)
            Else
                Canvas.SetLeft(Me, 图.坐标.X)
                Canvas.SetTop(Me, 图.坐标.Y)
            End If

            ' A full-width picture gets a zero rotation and ignores 图.角度. Any other picture
            ' rotates by 角度 about its own centre.
            If 图.全幅 Then
                Dim C = New RotateTransform(0)
                C.CenterX = IMG.Width / 2
                C.CenterY = IMG.Height / 2
                Me.RenderTransform = C
            Else
                Me.RenderTransformOrigin = New Point(0.5, 0.5)
                Me.RenderTransform = New RotateTransform(图.角度)
            End If

            ' Only elements flagged 为模 recompute their boundary value from the current position
            ' and size.
            If 图.为模 Then
                图.边界.值 = 属性.边界值(Me, 图.坐标, 图.尺寸, 10, "")
            End If

        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Case 无 returns without touching Visibility, so the value from 加载 stays. For 偶数页, 从页 = 4
    ''' shows the element and 3 hides it.
    ''' </summary>
    Public Sub 控件分拣()
        Select Case 图.扩展.类型
            Case 模板.页码扩展.扩展类型.无
                Exit Sub
            Case 模板.页码扩展.扩展类型.全部页
                Visibility = Visibility.Visible
            Case 模板.页码扩展.扩展类型.当前页
                If 从页 = 图.扩展.该页 Then
                    Visibility = Visibility.Visible
                Else
                    Visibility = Visibility.Hidden
                End If
            Case 模板.页码扩展.扩展类型.偶数页
                If 从页 Mod 2 = 0 Then
                    Visibility = Visibility.Visible
                Else
                    Visibility = Visibility.Hidden
                End If

            Case 模板.页码扩展.扩展类型.奇数页
                If 从页 Mod 2 = 1 Then
                    Visibility = Visibility.Visible
                Else
                    Visibility = Visibility.Hidden
                End If
            Case 模板.页码扩展.扩展类型.自定义
                If 替换.数字在序列(从页, 图.扩展.页码) Then
                    Visibility = Visibility.Visible
                Else
                    Visibility = Visibility.Hidden
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Starts from a rect of 图.尺寸. It takes the actual size of the parent (层深 1) or of the
    ''' grandparent (any other 层深). If that ancestor is missing or is not a Canvas, the error is
    ''' traced and the 图.尺寸 rect is returned.
    ''' </summary>
    Private Function 父容器(ByVal 层深 As Integer) As System.Windows.Rect
        Dim R As New Rect(New Point(0, 0), 图.尺寸)
        Try
            Dim p As Object
            Select Case 层深
                Case 1
                    p = VisualTreeHelper.GetParent(Me)
                Case 2
                    p = VisualTreeHelper.GetParent(VisualTreeHelper.GetParent(Me))
                Case Else
                    p = VisualTreeHelper.GetParent(VisualTreeHelper.GetParent(Me))
            End Select
            Dim BSP As Canvas = p
            R.Width = BSP.ActualWidth
            R.Height = BSP.ActualHeight

        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
        Return R
    End Function


    ''' <summary>
    ''' Shifts the element by the drag delta, relative to its current canvas position.
    ''' </summary>
    Private Sub ED_Drag_ReEHV(e As System.Windows.Controls.Primitives.DragDeltaEventArgs)
        Dim H As Double = e.HorizontalChange
        Dim v As Double = e.VerticalChange
        Canvas.SetLeft(Me, Canvas.GetLeft(Me) + H)
        Canvas.SetTop(Me, Canvas.GetTop(Me) + v)
    End Sub

    ''' <summary>
    ''' Unrooted paths are resolved against the application base. OnLoad reads the whole file during
    ''' EndInit. If anything fails, a relative Uri built from the converted S is returned instead.
    ''' </summary>
    Private Function BindSource(ByVal S As String) As ImageSource

        Try
            S = 寻址.转绝对(S)
            Dim str As String = S.TrimStart(" "c, "/"c, "\"c)
            If Not Path.IsPathRooted(str) Then
                str = GetPhysicalPath(str)
            End If
            Dim P As New BitmapImage()
            P.BeginInit()
            P.UriSource = New Uri(str)
            P.CacheOption = BitmapCacheOption.OnLoad
            P.EndInit()
            Return P

        Catch
            Return New BitmapImage(New Uri(S, UriKind.Relative))
        End Try

    End Function

    ''' <summary>
    ''' For example, "~/img/a.png" becomes "~\img\a.png", then "\img\a.png", then "img\a.png", and
    ''' is finally joined to the application base. Null or empty input returns an empty string.
    ''' </summary>
    Public Shared Function GetPhysicalPath(ByVal relativePath As String) As String
        If String.IsNullOrEmpty(relativePath) Then
            Return String.Empty
        End If
        relativePath = relativePath.Replace("/", "\").Replace("~", String.Empty).Replace("~/", String.Empty)
        relativePath = If(relativePath.StartsWith("\"), relativePath.Substring(1, relativePath.Length - 1), relativePath)
        Return Path.Combine(AppDomain.CurrentDomain.SetupInformation.ApplicationBase, relativePath)
    End Function


    Private Sub DG_ReDv(ByVal V As ED_Drag.Dvalue, 提示 As String) Handles DG.ReDv
        Trace.WriteLine("DG_ReDv:::::" & 提示)
        ' Takes 10 off the size DG reports, so 220×120 becomes 210×110.
        Dim SZ As New Size(V.尺寸.Width - 10, V.尺寸.Height - 10)
        绘制(SZ)

    End Sub


    ''' <summary>
    ''' Does nothing for full-width pictures. With D set, it also shows DG at |S| + 20, offset by
    ''' -10, which leaves a 10-unit margin on each side. The new size is then stored in 图 and
    ''' reported through 返回基本.
    ''' </summary>
    Public Sub 绘制(S As Size, Optional D As Boolean = False)
        If 图.全幅 = False Then
            If D Then
                DG.Visibility = Visibility.Visible
                DG.Dv.尺寸 = New Size(Math.Abs(S.Width) + 20, Math.Abs(S.Height) + 20)
                Canvas.SetLeft(DG, -10)
                Canvas.SetTop(DG, -10)
                DG.ShowMe()
            End If
            IMG.Width = S.Width
            IMG.Height = S.Height
            图.尺寸 = S
            返回基本()
        End If


    End Sub

    ''' <summary>
    ''' One record is reused by 返回基本 and 修坐标. 修坐标 does not set 尺寸, so that field keeps whatever
    ''' value it last had.
    ''' </summary>
    Private 基本 As New 模板.基本

    ''' <summary>
    ''' Reports the position, size and boundary, tagged "图片", as a 返回行列 event.
    ''' </summary>
    Private Sub 返回基本()
        Dim 内容 As New 模板.事件内容(图.编号)
        基本.标记 = "图片"
        基本.坐标 = 图.坐标
        基本.尺寸 = 图.尺寸
        基本.边界 = 图.边界
        内容.信息 = JsonConvert.SerializeObject(基本)
        RaiseEvent 返回指令(模板.单元事件.返回行列, 内容)

    End Sub

    Public Sub 透视(ByVal T As Boolean)
        ' True turns hit testing off, so mouse input passes through to whatever lies beneath.
        IsHitTestVisible = IIf(T, False, True)
    End Sub

    ''' <summary>
    ''' True while the pointer is over the element. 隐藏拖动 reads it.
    ''' </summary>
    Private InDg As Boolean = False

    Private Sub ED_Text_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles Me.MouseEnter
        InDg = True
        显示拖动("DG_MouseEnter")
    End Sub
    Private Sub ED_LIP_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles Me.MouseLeave
        InDg = False
        隐藏拖动()
    End Sub
    Private _内件 As Boolean = False
    ''' <summary>
    ''' When true, DG stays hidden in 显示拖动 and on mouse move.
    ''' </summary>
    Public Property 内件 As Boolean
        Get
            Return _内件
        End Get
        Set(value As Boolean)
            _内件 = value
        End Set
    End Property
    ''' <summary>
    ''' 内件 takes precedence over the lock. A locked element hides DG. An unlocked one resizes DG's
    ''' frame before showing it.
    ''' </summary>
    Private Sub 显示拖动(Optional 提示 As String = "")
        If 内件 Then
            DG.Visibility = Visibility.Hidden
        Else
            If 锁定 Then
                DG.HideMe()
            Else
                重绘拖动区()
                DG.ShowMe()
            End If
        End If

    End Sub
    Private Sub 隐藏拖动()

        ' MouseLeave clears InDg just before calling this method, so on that path DG is hidden.
        If Not InDg Then
            DG.HideMe()
        Else
            DG.ShowMe()

        End If
    End Sub

    Private Sub Me_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles Me.PreviewMouseMove
        ' Reshows DG when it is hidden and the element is unlocked. The 内件 check runs afterwards,
        ' so it wins.
        If DG.Visibility <> Visibility.Visible And Not 锁定 Then
            DG.Visibility = Visibility.Visible
            重绘拖动区()
        End If
        If 内件 Then
            DG.Visibility = Visibility.Hidden
        End If
    End Sub

    Private Sub 重绘拖动区()
        ' A 200×100 picture gets a 220×120 frame placed at (-10,-10).
        DG.Dv.尺寸 = New Size(IIf(图.全幅, 页尺寸.Width, 图.尺寸.Width) + 20, IIf(图.全幅, 页尺寸.Height, 图.尺寸.Height) + 20)
        Canvas.SetLeft(DG, -10)
        Canvas.SetTop(DG, -10)
    End Sub

    Private Sub DG_指令(C As 模板.操作类型) Handles DG.指令
        Select Case C
            Case 模板.操作类型.属性
                Dim CT As New 模板.控件
                CT.类型 = 模板.控件类型.图片
                CT.编号 = 图.编号
                CT.数据 = JsonConvert.SerializeObject(图)
                RaiseEvent 控件更新(C, CT)

            Case 模板.操作类型.锁定
                ' Shows a tip when the element is now locked, then sends the lock state with empty
                ' 数据 as 锁定控件.
                If DG.Dv.锁定 = True Then
                    RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容 With {.编号 = 0, .信息 = "当前元素已锁定,无法进行鼠标操作"})
                End If
                Dim CT As New 模板.控件
                CT.锁定 = DG.Dv.锁定
                CT.编号 = 图.编号
                CT.数据 = ""
                Dim 内容 As New 模板.事件内容(CT.编号)
                内容.信息 = JsonConvert.SerializeObject(CT)
                RaiseEvent 返回指令(模板.单元事件.锁定控件, 内容)
            ' Every other command sends the same serialized 图 payload as 属性.
            Case Else
                Dim CT As New 模板.控件
                CT.类型 = 模板.控件类型.图片
                CT.编号 = 图.编号
                CT.数据 = JsonConvert.SerializeObject(图)
                RaiseEvent 控件更新(C, CT)

        End Select
    End Sub

    Private Sub ED_IMG_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseDoubleClick
        ' 读取图源 can return 模板.默认图片, and that path is then written back into 图.图源 before the host is
        ' asked for 修改图像.
        Dim SRC = 读取图源()
        图.图源 = 寻址.转绝对(SRC)
        Dim Content As New 模板.事件内容
        Content.编号 = 图.编号
        Content.信息 = JsonConvert.SerializeObject(图)
        RaiseEvent 返回指令(模板.单元事件.修改图像, Content)

    End Sub

    ''' <summary>
    ''' Runs on MouseUp. It copies the canvas position into 图, reports the boundary through 修坐标, and
    ''' then sends the full model.
    ''' </summary>
    Private Sub ED_IMG_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseUp
        图.坐标 = New Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))
        修坐标()
        Dim C As New 模板.控件
        C.类型 = 模板.控件类型.图片
        C.编号 = 图.编号
        C.数据 = JsonConvert.SerializeObject(图)
        RaiseEvent 控件更新(模板.操作类型.属性, C)
    End Sub

    ''' <summary>
    ''' Reports the position and boundary as 返回行列, refreshing the boundary first for 为模 elements.
    ''' </summary>
    Public Sub 修坐标()
        If 图.为模 Then
            图.边界.值 = 属性.边界值(Me, 图.坐标, 图.尺寸, 10, "")
        End If

        Dim 内容 As New 模板.事件内容(图.编号)
        基本.标记 = "图片"
        基本.坐标 = 图.坐标
        基本.边界 = 图.边界
        内容.信息 = JsonConvert.SerializeObject(基本)
        RaiseEvent 返回指令(模板.单元事件.返回行列, 内容)
    End Sub

    Private Sub ED_BSP_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs) Handles Me.PreviewMouseWheel
        ' Without LeftCtrl, each wheel step turns an unlocked, non-full-width picture by 1 degree
        ' in the wheel's direction. Full-width pictures return unhandled. Only 图.角度 changes here,
        ' because the rotation transform is built in 加载. With LeftCtrl held, the rotation is
        ' skipped but the model is still sent.
        If Not Keyboard.IsKeyDown(Key.LeftCtrl) Then
            If 图.全幅 = False Then
                If DG.Dv.锁定 Then
                    RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容 With {.编号 = 0, .信息 = "当前元素已锁定,无法进行鼠标操作"})
                    e.Handled = True
                    Exit Sub
                End If
                If e.Delta > 0 Then
                    图.角度 += 1
                Else
                    图.角度 -= 1
                End If
            Else
                Exit Sub
            End If
        End If

        Dim C As New 模板.控件
        C.类型 = 模板.控件类型.图片
        C.编号 = 图.编号
        C.数据 = JsonConvert.SerializeObject(图)
        RaiseEvent 控件更新(模板.操作类型.属性, C)
        e.Handled = True
    End Sub

    Private Sub DG_返回位移(ByVal P As Point) Handles DG.返回位移
        Trace.WriteLine("DG_返回位移:::::::::::")
        ' Any of Left Alt, Left Ctrl or Left Shift first sends the current model as 复制, before the
        ' move.
        If Keyboard.IsKeyDown(Key.LeftAlt) Or Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.LeftShift) Then
            Dim C As New 模板.控件
            C.类型 = 模板.控件类型.图片
            C.编号 = 图.编号
            C.数据 = JsonConvert.SerializeObject(图)
            RaiseEvent 控件更新(模板.操作类型.复制, C)
        End If
        ' The delta is converted according to 图.角度 before it is applied.
        P = 数据.坐标.转坐标(P, 图.角度)

        ' LeftShift moves along X only, RightShift moves along Y only, and otherwise the element
        ' moves along both.
        If Keyboard.IsKeyDown(Key.LeftShift) Then
            Canvas.SetLeft(Me, Canvas.GetLeft(Me) + P.X)
        ElseIf Keyboard.IsKeyDown(Key.RightShift) Then
            Canvas.SetTop(Me, Canvas.GetTop(Me) + P.Y)
        Else
            Canvas.SetLeft(Me, Canvas.GetLeft(Me) + P.X)
            Canvas.SetTop(Me, Canvas.GetTop(Me) + P.Y)
        End If
        图.坐标 = New Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))
        ' True when X is 35 or less.
        DG.左侧露出 = IIf(图.坐标.X > 35, False, True)
    End Sub

    ''' <summary>
    ''' In 单独 mode, the crop region and source come from the 补充 entry for 从页. A zero or negative
    ''' width or height means the full image dimension.
    ''' </summary>
    Private Sub 区域赋值()
        Dim 图域 = 图.区域
        Dim 图源 = 图.图源
        Dim FD = -1

        If 图.扩展.模式 = 模板.页码扩展.内容模式.单独 Then
            FD = 图.扩展.补充.FindIndex(Function(x) x.页码 = 从页)
            If FD >= 0 Then
                图域 = 图.扩展.补充(FD).区域
                图源 = 图.扩展.补充(FD).图源
            End If
        End If

        Try
            If 文件.存在(图源) Then
                Dim 原图 = (文件.图片(图源))
                If 图域.Width <= 0 Then 图域.Width = 原图.Width
                If 图域.Height <= 0 Then 图域.Height = 原图.Height
                ' The viewbox is relative. Region (50,20,100,60) on a 200×100 image gives
                ' (0.25,0.2,0.5,0.6). If the file is missing, the viewbox is left unchanged.
                IMGBRUSH.Viewbox = New Rect(图域.X / 原图.Width, 图域.Y / 原图.Height, 图域.Width / 原图.Width, 图域.Height / 原图.Height)
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    Private Function 读取图源() As String
        Dim SRC = 寻址.绝对地址(图.图源)
        Dim FD As Integer = -1
        If 图.扩展.模式 = 模板.页码扩展.内容模式.单独 Then
            ' The entry is chosen by 总页.当前 here, whereas 区域赋值 chooses by 从页.
            FD = 图.扩展.补充.FindIndex(Function(x) x.页码 = 图.扩展.总页.当前)
            If FD >= 0 Then
                SRC = 寻址.绝对地址(图.扩展.补充(FD).图源)
            End If
        End If
        If 文件.存在(SRC) Then
            Return SRC
        Else
            ' Falls back to the default picture when the resolved file does not exist.
            Return 模板.默认图片
        End If
    End Function

    ''' <summary>
    ''' A right-click release sends the full model as 属性 and marks the event handled.
    ''' </summary>
    Private Sub ED_IMG_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseRightButtonUp
        Dim C As New 模板.控件
        C.类型 = 模板.控件类型.图片
        C.编号 = 图.编号
        C.数据 = JsonConvert.SerializeObject(图)
        RaiseEvent 控件更新(模板.操作类型.属性, C)
        e.Handled = True
    End Sub
End Class
