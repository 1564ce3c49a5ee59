Imports System.Windows
Imports System.Windows.Controls
Imports Newtonsoft
Imports RalnoLio
Imports RalnoLio.模板
Imports CyvoTo
Imports FenmetraControls


''' <summary>
''' A picture-settings window that edits one 模板.图片 (图) and reports every change live through the
''' 返回指令 event. Each control handler writes one field of 图 and then calls 图片赋值, which sends the
''' whole picture as JSON tagged 单元事件.图片设置. 加载 must run after the caller sets 图: it fills the
''' controls from 图 and stores a JSON snapshot in OldPic. 取消 sends that snapshot back to undo the
''' live edits, and 确定 simply closes. Closing raises 图片在右 when 弹出 is set, and the backdrop slider
''' sends its own 背布透明 event.
''' </summary>
Public Class 图片设置器

    Public Sub New()
        ' The snapshot is taken here so that 取消 has something to send even if 加载 is never called;
        ' it then holds the default picture.
        OldPic = Json.JsonConvert.SerializeObject(图)
        '此调用是设计器所必需的。
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Page size; 初始坐标 uses it as the upper bound of both position sliders.
    ''' </summary>
    Public Property 页面 As New System.Windows.Size(200, 200)
    Public Property 页码 As Integer = 1
    Public Property 版本 As 软件版本 = 0
    ''' <summary>
    ''' Only 指令集.素材 makes a newly chosen file re-read its pixel size; other modes keep the current
    ''' 图.尺寸.
    ''' </summary>
    Public Property 方式 As 指令集 = 指令集.图片
    Public Property 弹出 As Boolean = True
    Public Property 图 As New 模板.图片
    ''' <summary>
    ''' When True, a width or height change scales the other side by the same factor.
    ''' </summary>
    Public Property 比例 As Boolean = True
    ''' <summary>
    ''' 背透 is restored into 桌布透视 each time the window is activated.
    ''' </summary>
    Public Property 背透 As Integer = 50
    Public Property 镜像 As New 镜像(False, False)
    Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)
    ''' <summary>
    ''' JSON of 图 as it was at construction or at the last 加载; only 取消 replays it.
    ''' </summary>
    Dim OldPic As String
    ''' <summary>
    ''' 旋转图片
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 旋转角度_ValueChanged(sender As Object, e As Windows.RoutedPropertyChangedEventArgs(Of Double))
        图.角度 = 旋转角度.Value
        图片赋值()
    End Sub
    ''' <summary>
    ''' 缩放图片
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 横向缩放_ValueChanged(sender As Object, e As Windows.RoutedPropertyChangedEventArgs(Of Double))
        ' Any exception, for example CInt overflowing when the stored width is zero, is caught and
        ' ignored, and no notification is raised.
        Try

            ' Z is the new width over the stored width: for 200x100 with the slider moved to 300,
            ' Z=1.5, 缩放 becomes (1.5,1.5), the height is set to 150 and 尺寸 becomes 300x150.
            Dim Z As Single = 图片宽度.Value / 图.尺寸.Width
            图.缩放 = New System.Windows.Size(Z, IIf(比例, Z, 1))
            If 比例 Then
                图片高度.Value = CInt(图.尺寸.Height * Z)
            End If
            图.尺寸 = New System.Windows.Size(图片宽度.Value, 图片高度.Value)
            图片赋值()
            初始坐标()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub 纵向缩放_ValueChanged(sender As Object, e As Windows.RoutedPropertyChangedEventArgs(Of Double))
        Try
            ' Z is the new height over the stored height, and the width factor is Z only when 比例
            ' is on, otherwise 1.
            Dim Z As Single = 图片高度.Value / 图.尺寸.Height
            图.缩放 = New System.Windows.Size(IIf(比例, Z, 1), Z)
            If 比例 Then
                图片宽度.Value = CInt(图.尺寸.Width * Z)
            End If
            图.尺寸 = New System.Windows.Size(图片宽度.Value, 图片高度.Value)
            图片赋值()
            初始坐标()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 移动图片
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 横向位置_ValueChanged(sender As Object, e As Windows.RoutedPropertyChangedEventArgs(Of Double))
        图.坐标 = New Windows.Point(横向位置.Value, 图.坐标.Y)
        图片赋值()
    End Sub
    Private Sub 纵向位置_ValueChanged(sender As Object, e As Windows.RoutedPropertyChangedEventArgs(Of Double))
        图.坐标 = New Windows.Point(图.坐标.X, 纵向位置.Value)
        图片赋值()
    End Sub
    ''' <summary>
    ''' 图片透明
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 图片透明_ValueChanged(sender As Object, e As Windows.RoutedPropertyChangedEventArgs(Of Double))
        ' 透明 is a percentage (0～100), as 模板.图片 and ED_IMG take it.
        图.透明 = 图片透明.Value
        图片赋值()
    End Sub
    ''' <summary>
    ''' 在页 takes the page value as the string it receives.
    ''' </summary>
    Private Sub PageN_ReValue(val As String)
        图.在页 = val
        图片赋值()
    End Sub
    ''' <summary>
    ''' 窗体显示变化
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        ' Keeps the window above others only while it is shown.
        If Visibility = Visibility.Visible Then
            Topmost = True
        Else
            Topmost = False
        End If
    End Sub
    Private Sub 图片设置器_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            ' The file box starts in the IMG\背景 folder for background pictures and in IMG\插画
            ' otherwise.
            If 图.背景 Then
                ControlAttachProperty.设置路径(Me.OPEN, AppDomain.CurrentDomain.BaseDirectory & "IMG\背景")
            Else
                ControlAttachProperty.设置路径(Me.OPEN, AppDomain.CurrentDomain.BaseDirectory & "IMG\插画")
            End If
            Dim VL As New System.Collections.ObjectModel.ObservableCollection(Of 数据.列表项)
            Dim VL1 As New 数据.列表项 With {.ID = 0, .Info = "全部页"}
            VL.Add(VL1)
            Dim VL2 As New 数据.列表项 With {.ID = 图.页码, .Info = "当前页"}
            VL.Add(VL2)

            桌布透视.Value = 背透
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 打开图片
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Private Sub OPEN_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs) Handles OPEN.TextChanged
        Try
            ' Empty text is ignored, so clearing the box with 新建 leaves 图 unchanged.
            If Me.OPEN.Text <> "" Then
                Me.PicView.Source = 寻址.转绝对(Me.OPEN.Text)

                If 方式 = 指令集.素材 Then
                    图.尺寸 = 寻址.图片.尺寸(Me.OPEN.Text)
                End If
                图片宽度.Maximum = 图.尺寸.Width * 2
                图片高度.Maximum = 图.尺寸.Height * 2

                图片宽度.Value = 图.尺寸.Width
                图片高度.Value = 图.尺寸.Height

                图.图源 = 寻址.转相对(Me.OPEN.Text)

                图片赋值()
                初始坐标()
            End If
        Catch ex As Exception
            ' Errors go only to the trace output; the user sees nothing.
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub 新建()
        ' Clears the chosen file; the TextChanged handler skips empty text.
        Me.OPEN.Text = ""
    End Sub
    Public Sub 加载()
        ' The snapshot is taken before any control is set, because setting controls raises live
        ' updates that change 图.
        OldPic = Json.JsonConvert.SerializeObject(图)
        Me.OPEN.Text = 图.图源
        Me.PicView.Source = 图.图源
        初始坐标()
        比例 = 图.缩放.Width = 图.缩放.Height

        保持比例.IsChecked = 比例
        横向位置.Value = CInt(图.坐标.X)
        纵向位置.Value = CInt(图.坐标.Y)
        图片宽度.Value = 图.尺寸.Width
        图片高度.Value = 图.尺寸.Height
        旋转角度.Value = Int(图.角度)
        图片模糊.Value = 图.模糊
        镜像 = 图.镜像
        水平镜像.IsChecked = 镜像.水平
        垂直镜像.IsChecked = 镜像.垂直
        图片透明.Value = CInt(图.透明)
    End Sub
    ''' <summary>
    ''' 程序图片赋值
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub 图片赋值()
        ' 编号 0 with the full JSON of 图 lets the receiver rebuild the picture from this message
        ' alone.
        Dim boxx As New 事件内容 With {.编号 = 0, .信息 = Json.JsonConvert.SerializeObject(图)}
        RaiseEvent 返回指令(单元事件.图片设置, boxx)
    End Sub
    ''' <summary>
    ''' 不允许在该文本框输入字母汉字
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 初始宽度_PreviewTextInput(sender As Object, e As System.Windows.Input.TextCompositionEventArgs)
        ' Rejects any typed text containing a character other than a digit, '.' or '-'; only the
        ' characters are checked, not the number format.
        Dim re As New System.Text.RegularExpressions.Regex("[^0-9.-]+") '匹配非数字，小数点，减号
        e.Handled = re.IsMatch(e.Text)
    End Sub
    ''' <summary>
    ''' 不允许在该文本框输入字母汉字
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 初始高度_PreviewTextInput(sender As Object, e As System.Windows.Input.TextCompositionEventArgs)
        Dim re As New System.Text.RegularExpressions.Regex("[^0-9.-]+") '匹配非数字，小数点，减号
        e.Handled = re.IsMatch(e.Text)
    End Sub
    ''' <summary>
    ''' 根据图片尺寸初始图片坐标
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub 初始坐标()
        ' The position minimum is minus the diagonal: a 300x400 picture gives 500, so X and Y
        ' range from -500 up to the page width and height.
        Dim w As Double = 图.尺寸.Width
        Dim h As Double = 图.尺寸.Height
        Dim 对角线 As Integer = Math.Sqrt(w * w + h * h)
        横向位置.Minimum = 0 - 对角线
        横向位置.Maximum = 页面.Width
        纵向位置.Minimum = 0 - 对角线
        纵向位置.Maximum = 页面.Height
    End Sub
    Private Sub 图片设置器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    End Sub

    Private Sub 图片模糊_ValueChanged(sender As Object, e As Windows.RoutedPropertyChangedEventArgs(Of Double))
        图.模糊 = CInt(图片模糊.Value)
        图片赋值()
    End Sub
    ''' <summary>
    ''' This changes only how later size edits behave; it does not rescale the picture now.
    ''' </summary>
    Private Sub 保持比例_Click(sender As Object, e As RoutedEventArgs)
        比例 = 保持比例.IsChecked
    End Sub
    ''' <summary>
    ''' 图.镜像 is changed in place and then sent with the rest of 图.
    ''' </summary>
    Private Sub 垂直镜像_Click(sender As Object, e As RoutedEventArgs)
        图.镜像.垂直 = 垂直镜像.IsChecked
        图片赋值()
    End Sub
    Private Sub 水平镜像_Click(sender As Object, e As RoutedEventArgs)
        图.镜像.水平 = 水平镜像.IsChecked
        图片赋值()
    End Sub

    Private Sub 桌布透视_ValueChanged(sender As Object, e As Windows.RoutedPropertyChangedEventArgs(Of Double))
        ' Kept, so Activated, which runs each time the window comes back to the front, does not send 50 again.
        背透 = CInt(桌布透视.Value)
        ' The percentage travels in 编号, and 信息 is left empty.
        Dim boxx As New 事件内容 With {.编号 = CInt(桌布透视.Value), .信息 = ""}
        RaiseEvent 返回指令(单元事件.背布透明, boxx)
    End Sub

    Private Sub 取消_Click(sender As Object, e As RoutedEventArgs)
        ' The snapshot is sent as an ordinary 图片设置 so that the receiver restores the earlier
        ' state; Close then also runs the Closed handler.
        Dim boxx As New 事件内容 With {.编号 = 0, .信息 = OldPic}
        RaiseEvent 返回指令(单元事件.图片设置, boxx)
        Me.Close()
    End Sub

    Private Sub 确定_Click(sender As Object, e As RoutedEventArgs)
        ' Nothing is sent here because every change was already reported live.
        Me.Close()
    End Sub

    Private Sub 图片设置器_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' This runs on every close, through 确定, 取消 or the window frame.
        Dim boxx As New 事件内容 With {.编号 = 1, .信息 = "图像列表"}
        If 弹出 Then
            RaiseEvent 返回指令(单元事件.图片在右, boxx)
        End If
    End Sub

    Private Sub 初始化_Click(sender As Object, e As RoutedEventArgs)
        ' The picture is reset to a new 模板.图片 but keeps its source and 编号, and its size is read
        ' again from the file.
        Dim 原图源 = 图.图源
        Dim 原编号 = 图.编号
        图 = New 模板.图片
        图.编号 = 原编号
        图.图源 = 原图源
        Me.OPEN.Text = 原图源
        Me.PicView.Source = 寻址.转绝对(原图源)
        图.尺寸 = 寻址.图片.尺寸(Me.OPEN.Text)
        初始坐标()
        横向位置.Value = 图.坐标.X
        纵向位置.Value = 图.坐标.Y
        图片宽度.Value = 图.尺寸.Width
        图片高度.Value = 图.尺寸.Height
        旋转角度.Value = Int(图.角度)
        图片模糊.Value = 图.模糊
        镜像 = 图.镜像
        水平镜像.IsChecked = 镜像.水平
        垂直镜像.IsChecked = 镜像.垂直
        图片透明.Value = CInt(图.透明)
    End Sub
    ''' <summary>
    ''' Each wheel notch moves the value by 1; only the sign of Delta is used, not its size.
    ''' </summary>
    Private Sub 横向缩放_PreviewMouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs)
        图片宽度.Value = IIf(e.Delta > 0, 图片宽度.Value + 1, 图片宽度.Value - 1)
    End Sub
    Private Sub 纵向缩放_PreviewMouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs)
        图片高度.Value = IIf(e.Delta > 0, 图片高度.Value + 1, 图片高度.Value - 1)
    End Sub
    Private Sub 旋转角度_PreviewMouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs)
        旋转角度.Value = IIf(e.Delta > 0, 旋转角度.Value + 1, 旋转角度.Value - 1)
    End Sub
    Private Sub 横向位置_PreviewMouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs)
        横向位置.Value = IIf(e.Delta > 0, 横向位置.Value + 1, 横向位置.Value - 1)
    End Sub
    Private Sub 纵向位置_PreviewMouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs)
        纵向位置.Value = IIf(e.Delta > 0, 纵向位置.Value + 1, 纵向位置.Value - 1)
    End Sub
    Private Sub 图片透明_PreviewMouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs)
        图片透明.Value = IIf(e.Delta > 0, 图片透明.Value + 1, 图片透明.Value - 1)
    End Sub
    Private Sub 图片模糊_PreviewMouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs)
        图片模糊.Value = IIf(e.Delta > 0, 图片模糊.Value + 1, 图片模糊.Value - 1)
    End Sub
    Private Sub 桌布透视_PreviewMouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs)
        桌布透视.Value = IIf(e.Delta > 0, 桌布透视.Value + 1, 桌布透视.Value - 1)
    End Sub
End Class
