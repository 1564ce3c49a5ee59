' Lets the user load an image, either from a path typed into OPEN or from the clipboard, then
' move, zoom and rotate it under the crop box and hand a crop rectangle and a .png path to NSL. A
' single 新矢量化 instance, NSL, holds the source bitmap, threshold, angle, zoom and output path.
' Image edits update those fields and then queue NSL.剪裁 or NSL.存储 on the thread pool. NSL answers
' through events that are marshalled to the UI thread to refresh the preview or status text, or to
' write a PNG. The Loaded handler must run first, because it finds Box and wires those events.
Imports FenmetraControls
Imports CyvoTo
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports Bitmap = System.Drawing.Bitmap

Public Class 图形采集器
    Inherits WindowBase
#Region "变量"
    Private Load As Boolean = False
    Dim Box As Image
    Private NowPath As String = AppDomain.CurrentDomain.BaseDirectory
#End Region
#Region "事件"
    Public Event 返回指令(ByVal 指令 As RalnoLio.模板.单元事件, ByVal 编号 As RalnoLio.模板.事件内容)
#End Region

    ''' <summary>
    ''' Any text other than the clipboard marker is treated as a file path. An invalid path makes
    ''' the Bitmap constructor throw, and the exception is only traced.
    ''' </summary>
    Private Sub OPEN_TextChanged(sender As Object, e As TextChangedEventArgs) Handles OPEN.TextChanged
        OPEN.Focus()
        If OPEN.Text.Trim <> "粘贴板数据" Then
            Try
                ' Resets the view (position, 100% zoom, zero rotation) and NSL's threshold and
                ' angle, so a new image never inherits the previous image's transform.
                Canvas.SetLeft(Logo, 0)
                Canvas.SetTop(Logo, 0)
                suofang.Value = 100
                xuanzhuan.Value = 0

                NSL.原片 = New Bitmap(OPEN.Text)
                NSL.阈值 = 130
                NSL.偏转 = 0
                NSL.地址 = AppDomain.CurrentDomain.BaseDirectory & "Fonts\控笔区\" & Unix.Unix(0) & ".png"
                ThreadPool.QueueUserWorkItem(Sub() NSL.剪裁())
                Load = True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString)
            End Try
        End If
    End Sub

    Public Property 角度 As Integer = 0
    Public Property 坐标 As Point = New Point(0, 0)
    Public Property 缩放 As Double = 1
    Private NSL As New 新矢量化
    Private LogoP As Point = New Point(0, 0)
    Public Property 阈值 As Integer = 130
    ''' <summary>
    ''' Only records the value. Re-cropping waits for the mouse release in
    ''' yuzhi_PreviewMouseLeftButtonUp, so dragging the slider does not queue a crop for every step.
    ''' </summary>
    Private Sub yuzhi_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        阈值 = yuzhi.Value
    End Sub
    Private Sub yuzhi_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles yuzhi.PreviewMouseLeftButtonUp
        Try
            ' A threshold change is ignored while the image came from the clipboard, because the
            ' handler exits on the marker text.
            If OPEN.Text = "" Or OPEN.Text = "粘贴板数据" Then Exit Sub
            NSL.阈值 = yuzhi.Value
            ThreadPool.QueueUserWorkItem(Sub() NSL.剪裁())
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Me.Visibility = Windows.Visibility.Visible Then Me.Topmost = True Else Me.Topmost = False
    End Sub
    ''' <summary>
    ''' The angle goes to both NSL, which uses it for processing, and the on-screen preview, so the
    ''' two stay in step.
    ''' </summary>
    Private Sub xuanzhuan_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        角度 = xuanzhuan.Value
        NSL.偏转 = 角度
        旋转(角度)
    End Sub
    ''' <summary>
    ''' Rotates Box about the canvas point (200,200), expressed as a fraction of Logo's size. For
    ''' example, with Logo at left 50, top 0 and size 300x400, the origin is (150/300, 200/400) =
    ''' (0.5, 0.5), so it turns about its centre.
    ''' </summary>
    Private Sub 旋转(角度 As Integer)
        Dim PX As Double
        Dim PY As Double
        PX = Canvas.GetLeft(Logo)
        PY = Canvas.GetTop(Logo)
        Dim Rpx As Double = 200 - PX
        Dim Rpy As Double = 200 - PY
        Dim Ol As Double = Rpx / Logo.Width
        Dim Rl As Double = Rpy / Logo.Height
        Box.RenderTransformOrigin = New Point(Ol, Rl)
        Box.RenderTransform = New RotateTransform(角度)
    End Sub
    Private Sub 提取_Click(sender As Object, e As RoutedEventArgs)
        Try
            If OPEN.Text = "" Then
                MyWait.Text = "请选择原始图片，然后进行截取"
                Exit Sub
            End If
            NowPath = AppDomain.CurrentDomain.BaseDirectory & "Fonts\控笔区\" & Unix.Unix(0) & ".png"
            Dim Cx As Double = Canvas.GetLeft(Logo)
            Dim Cy As Double = Canvas.GetTop(Logo)
            ' The crop origin is Logo's offset negated, so Logo at (-30,-40) gives a rectangle
            ' starting at (30,40) with Cbox's size. The Single values are converted to integers by
            ' Rectangle.
            Dim Mx As Single = -Cx
            Dim My As Single = -Cy
            NSL.截区 = New System.Drawing.Rectangle(Mx, My, Cbox.Width, Cbox.Height)
            NSL.地址 = NowPath
            ThreadPool.QueueUserWorkItem(Sub() NSL.存储())
            MyWait.Text = "开始进行截图操作"
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Logo_DragDelta(sender As Object, e As Primitives.DragDeltaEventArgs)
        Dim target As UIElement = TryCast(e.Source, UIElement)
        Canvas.SetLeft(target, Canvas.GetLeft(target) + e.HorizontalChange)
        Canvas.SetTop(target, Canvas.GetTop(target) + e.VerticalChange)
    End Sub
    Private Sub 灰度_Click(sender As Object, e As RoutedEventArgs)
        NSL.原片 = 图片处理.反灰度(NSL.原片)
        ThreadPool.QueueUserWorkItem(Sub() NSL.剪裁())
    End Sub

    ''' <summary>
    ''' Box lives inside Logo's template, so it can only be found once the window has loaded. 旋转 and
    ''' NewIMG rely on it being set here.
    ''' </summary>
    Private Sub 图形采集器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Box = Logo.Template.FindName("TestPBOX", Logo)
        AddHandler NSL.返回图像, AddressOf ZK_REIMG
        AddHandler NSL.返回提示, AddressOf 收到提示
        AddHandler NSL.返回矢量, AddressOf 输出矢量

        Dim NCB As New 粘贴板
        AddHandler NCB.返回数据, AddressOf CB_返回数据
        NCB.开始()

        ' The 100x100 placeholder gives the zoom handlers a width and height to read before any
        ' image is loaded.
        NSL.原片 = New Bitmap(100, 100)
    End Sub

    Private Sub CB_返回数据(ByVal d As 粘贴板.数据类型)
        Select Case d
            Case 粘贴板.数据类型.图片
                ' Dispatcher.Invoke is synchronous and runs the clipboard read at SystemIdle
                ' priority on the UI thread, because it touches OPEN and Logo.
                Application.Current.Dispatcher.Invoke(Windows.Threading.DispatcherPriority.SystemIdle, New Action(Sub() 读粘贴板()))
            Case 粘贴板.数据类型.文件
                Application.Current.Dispatcher.Invoke(Windows.Threading.DispatcherPriority.SystemIdle, New Action(Sub() 首个文件()))
        End Select
    End Sub
    Public Delegate Sub PathHandler(ByVal m As String)
    Public Delegate Sub WatitHandler(ByVal m As String)
    ''' <summary>
    ''' NSL's work runs on thread-pool threads, so its callbacks are forwarded through
    ''' Dispatcher.Invoke before any control is touched.
    ''' </summary>
    Private Sub 收到提示(ByVal msg As String)
        Dim FD As New WatitHandler(AddressOf WaitShow)
        Me.Dispatcher.Invoke(FD, msg)
    End Sub
    Private Sub WaitShow(ByVal m As String)
        MyWait.Text = m
    End Sub

    Public Delegate Sub ShowIMG(ByVal m As Bitmap)
    Private Sub ZK_REIMG(ByVal I As Bitmap)
        Try
            Dim FD As New ShowIMG(AddressOf NewIMG)
            Me.Dispatcher.Invoke(FD, I)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub 输出矢量(ByVal s As String)
        收到路径(s)
    End Sub
    Private Sub 画矢量效果(ByVal m As Bitmap)
        Try
            Dim M2 As New 矢量化
            AddHandler M2.返回提示, AddressOf 收到提示
            AddHandler M2.返回路径, AddressOf 收到路径
            M2.原片 = m
            M2.阈值 = 阈值
            M2.路径 = True
            M2.填充 = False
            M2.矢量 = True
            ThreadPool.QueueUserWorkItem(Sub() M2.生成())
        Catch ex As Exception
        End Try
    End Sub

    Private Sub 收到路径(ByVal p As String)
        Dim FD As New WatitHandler(AddressOf PathShow)
        Me.Dispatcher.Invoke(FD, p)
    End Sub
    ''' <summary>
    ''' The path text is passed through MyDes.encrypt, and the result is written with EXIF.Img.写PNG
    ''' to the file named by NSL.地址.
    ''' </summary>
    Private Sub PathShow(ByVal p As String)
        Dim K As String = p
        Dim os As String = New MyDes().encrypt(K, MyDes.编码类型.默认)
        Trace.WriteLine(p)
        EXIF.Img.写PNG(NSL.地址, os)
    End Sub
    ''' <summary>
    ''' Logo is resized to the bitmap's pixel size, which undoes any earlier zoom on the preview.
    ''' </summary>
    Private Sub NewIMG(ByVal i As Bitmap)
        Try
            Logo.Width = i.Width
            Logo.Height = i.Height
            Box.Source = BitMapUtilities.ToImageSource(i)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub 水平翻转_Click(sender As Object, e As RoutedEventArgs)
        NSL.原片 = (图片处理.水平翻转(NSL.原片))
        ThreadPool.QueueUserWorkItem(Sub() NSL.剪裁())
    End Sub
    Private Sub 垂直反转_Click(sender As Object, e As RoutedEventArgs)
        NSL.原片 = (图片处理.垂直翻转(NSL.原片))
        ThreadPool.QueueUserWorkItem(Sub() NSL.剪裁())
    End Sub

    Private Sub suofang_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
    End Sub
    Private Sub xuanzhuan_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)
        xuanzhuan.Value = IIf(e.Delta > 0, xuanzhuan.Value + 1, xuanzhuan.Value - 1)
    End Sub
    ''' <summary>
    ''' Clicking the slider only shows a hint and snaps the value back to NSL's zoom, so zoom is
    ''' changed only with the wheel.
    ''' </summary>
    Private Sub suofang_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Try
            FenmetraControls.Msg.Warning("请使用鼠标滚轮在该区域(或图像区域)进行图片的缩放", 200, , 12)
            suofang.Value = NSL.缩放 * 100
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Each notch changes zoom by 1%. Logo is then shifted by 1% of the image size, weighted by
    ''' where (200,200) falls inside it. For example, an 800x600 image going from 100 to 101 becomes
    ''' 808x606; at (0,0), Ol = 200/808 ≈ 0.25, so Logo moves left about 8*0.25 ≈ 2.
    ''' </summary>
    Private Sub suofang_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)
        suofang.Value = IIf(e.Delta > 0, suofang.Value + 1, suofang.Value - 1)
        Dim Z As Double = suofang.Value / 100
        Logo.Width = NSL.原片.Width * Z
        Logo.Height = NSL.原片.Height * Z
        Dim PX As Double
        Dim PY As Double
        PX = Canvas.GetLeft(Logo)
        PY = Canvas.GetTop(Logo)
        Dim Rpx As Double = 200 - PX
        Dim Rpy As Double = 200 - PY
        Dim Ol As Double = Rpx / Logo.Width
        Dim Rl As Double = Rpy / Logo.Height
        NSL.缩放 = Z
        Dim sw As New Size(NSL.原片.Width / 100, NSL.原片.Height / 100)
        Canvas.SetLeft(Logo, Canvas.GetLeft(Logo) - IIf(e.Delta > 0, sw.Width * Ol, -sw.Width * Ol))
        Canvas.SetTop(Logo, Canvas.GetTop(Logo) - IIf(e.Delta > 0, sw.Height * Rl, -sw.Height * Rl))

    End Sub


    Private 滚缩 As Boolean = False
    Private Sub Logo_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)
        Try
            ' The step is 1/50 of the source width, or 1 pixel while Left Shift is held. Height is
            ' recomputed from the aspect ratio. For example, a 1000x500 image goes to 1020x510, Z
            ' = 1.02, and the slider shows 102.00.
            Dim s As Size = New Size(NSL.原片.Width / 50, NSL.原片.Height / 50)
            If Keyboard.IsKeyDown(Key.LeftShift) Then s = New Size(1, 1)
            Dim Lw As Double = Logo.Width
            Lw = IIf(e.Delta > 0, Lw + s.Width, Lw - s.Width)
            ' Shrinking below 10 pixels wide leaves Logo unchanged.
            If Lw < 10 Then
                Lw = 10
                Exit Sub
            End If
            Logo.Width = Lw
            Logo.Height = Logo.Width * NSL.原片.Height / NSL.原片.Width
            Dim Z As Double = Lw / NSL.原片.Width
            Dim Px As Double = Canvas.GetLeft(Logo)
            Dim Py As Double = Canvas.GetTop(Logo)
            Dim Rpx As Double = 200 - Px
            Dim Rpy As Double = 200 - Py
            Dim Ol As Double = Rpx / Logo.Width
            Dim Rl As Double = Rpy / Logo.Height
            NSL.缩放 = Z
            Canvas.SetLeft(Logo, Canvas.GetLeft(Logo) - IIf(e.Delta > 0, s.Width * Ol, -s.Width * Ol))
            Canvas.SetTop(Logo, Canvas.GetTop(Logo) - IIf(e.Delta > 0, s.Height * Rl, -s.Height * Rl))
            滚缩 = True

            suofang.Value = FormatNumber(Z * 100, 2, TriState.True)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub yuzhi_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)
        yuzhi.Value = IIf(e.Delta > 0, yuzhi.Value + 1, yuzhi.Value - 1)
    End Sub

    Private Sub 初始_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private 旧缓存 As BitmapSource = 粘贴板.空白BS(1, 1)
    Private Sub 首个文件()
        Try
            OPEN.Text = 粘贴板.首个图片()
            粘贴板.清理图片()
            Return
        Catch ex As Exception

        End Try
    End Sub
    Private Sub 读粘贴板()
        Try
            ' The same clipboard image seen again is skipped, so repeated clipboard notifications
            ' do not reload it.
            If 粘贴板.比较图片(旧缓存) Then
                Exit Sub
            End If
            ' Setting the marker fires OPEN_TextChanged, which skips the marker text, so the load
            ' is done here instead with the same resets.
            OPEN.Text = "粘贴板数据"
            旧缓存 = 粘贴板.图片()
            Dim Z As Bitmap = 粘贴板.读图片()
            粘贴板.清理图片()
            Canvas.SetLeft(Logo, 0)
            Canvas.SetTop(Logo, 0)
            suofang.Value = 100
            xuanzhuan.Value = 0
            NSL.原片 = Z
            NSL.阈值 = 130
            NSL.偏转 = 0
            NSL.地址 = AppDomain.CurrentDomain.BaseDirectory & "Fonts\控笔区\" & Unix.Unix(0) & ".png"
            ThreadPool.QueueUserWorkItem(Sub() NSL.剪裁())
            Load = True
        Catch ex As Exception
        End Try
    End Sub
End Class
