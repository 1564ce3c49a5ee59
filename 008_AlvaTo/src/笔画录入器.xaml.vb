' A WPF window for capturing a stroke or radical glyph. It loads a source image from a path typed
' into OPEN, a clipboard image or a dropped file, and lets the user drag, wheel-zoom and rotate it
' under a fixed 300-pixel crop frame. The shared 新矢量化 instance NSL does the cropping and saving on
' thread-pool threads. Its 返回图像, 返回提示 and 返回矢二 callbacks are marshalled back to the UI thread with
' Dispatcher.Invoke. The returned path is serialized to JSON, encrypted and written into the PNG
' at NSL.地址, under Fonts\笔画区 or Fonts\部首区 depending on 事件. Closing normally only hides the window
' and always raises 返回指令.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Shapes
Imports CyvoTo
Imports FenmetraControls
Imports RalnoLio

''' <summary>
''' 笔画录入器.xaml 的交互逻辑
''' </summary>
Partial Public Class 笔画录入器
    Inherits FenmetraControls.WindowBase

    ''' <summary>
    ''' Sent back as 编号 in 返回指令 when the window closes; stays -1 unless a caller sets it.
    ''' </summary>
    Private _标记号 As Integer = -1

    Public Property 标记号 As Integer
        Get
            Return Me._标记号
        End Get
        Set(value As Integer)
            Me._标记号 = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses the output folder, 笔画区 for 笔画录入 and 部首区 otherwise, and the candidate character set
    ''' in 标记字符; it is also echoed back as the command in 返回指令.
    ''' </summary>
    Private _事件 As 模板.单元事件 = 模板.单元事件.笔画录入

    Public Property 事件 As 模板.单元事件
        Get
            Return Me._事件
        End Get
        Set(value As 模板.单元事件)
            Me._事件 = value
        End Set
    End Property

    ''' <summary>
    ''' Copied into the 事件内容 raised with 返回指令 on closing.
    ''' </summary>
    Private _信息 As String = ""

    Public Property 信息 As String
        Get
            Return Me._信息
        End Get
        Set(value As String)
            Me._信息 = value
        End Set
    End Property

    ''' <summary>
    ''' Raised from the Closing handler whether the window really closes or is only hidden.
    ''' </summary>
    Public Event 返回指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)

    ''' <summary>
    ''' Pairs a scale factor with its one-decimal text, as produced by 转缩放.
    ''' </summary>
    Public Class DS
        Public Property D As Double = 1
        Public Property S As String = ""
    End Class

    ''' <summary>
    ''' Shared pipeline state: source image, threshold, rotation, scale, crop rectangle and output
    ''' address are set here on the UI thread, then 剪裁 or 存储 run on a worker.
    ''' </summary>
    Private NSL As New 新矢量化
    Private Load As Boolean = False

    Public Delegate Sub ShowIMG(m As System.Drawing.Bitmap)

    Public Delegate Sub WatitHandler(m As String)

    ''' <summary>
    ''' While False, closing the window hides it and cancels the close.
    ''' </summary>
    Private _关闭 As Boolean = False

    Public Property 关闭 As Boolean
        Get
            Return Me._关闭
        End Get
        Set(value As Boolean)
            Me._关闭 = value
        End Set
    End Property

    ''' <summary>
    ''' Mirrors the yuzhi slider and feeds 矢量化 in 画矢量效果.
    ''' </summary>
    Private _阈值 As Integer = 130

    Public Property 阈值 As Integer
        Get
            Return Me._阈值
        End Get
        Set(value As Integer)
            Me._阈值 = value
        End Set
    End Property

    ''' <summary>
    ''' Ratio of displayed Logo size to source pixels; divides the crop frame back into source-pixel
    ''' coordinates.
    ''' </summary>
    Private _缩放 As Double = 1

    Public Property 缩放 As Double
        Get
            Return Me._缩放
        End Get
        Set(value As Double)
            Me._缩放 = value
        End Set
    End Property

    Private 滚缩 As Boolean = False
    Private _角度 As Integer = 0

    Public Property 角度 As Integer
        Get
            Return Me._角度
        End Get
        Set(value As Integer)
            Me._角度 = value
        End Set
    End Property

    Private _坐标 As Point = New Point(0.0, 0.0)

    Public Property 坐标 As Point
        Get
            Return Me._坐标
        End Get
        Set(value As Point)
            Me._坐标 = value
        End Set
    End Property

    ''' <summary>
    ''' The Image inside Logo's template; it is only found in Loaded, so it is Nothing before then.
    ''' </summary>
    Private Box As Image
    Private NowPath As String = AppDomain.CurrentDomain.BaseDirectory

    Private Sub OPEN_TextChanged(sender As Object, e As TextChangedEventArgs) Handles OPEN.TextChanged
        Me.OPEN.Focus()
        ' 读粘贴板 writes this placeholder text, so a clipboard load must not be re-read as a file
        ' path.
        If Me.OPEN.Text.Trim = "粘贴板数据" Then Exit Sub

        Try
            Canvas.SetLeft(Me.Logo, 0.0)
            Canvas.SetTop(Me.Logo, 0.0)
            NSL.副片 = Nothing
            Me.xuanzhuan.Value = 0
            Dim SRC = OPEN.Text

            ' Any text change is tried as a file path; an incomplete or invalid path makes the
            ' Bitmap constructor throw, and the catch below only traces it.
            NSL.原片 = New System.Drawing.Bitmap(SRC)

            ' A new image resets NSL's threshold to 130 and rotation to 0, and the lines above
            ' reset position, rotation slider and 副片.
            NSL.阈值 = 130
            NSL.偏转 = 0
            ' Provisional address named from Unix.Unix(0); Button_Click replaces it with the 标记字符
            ' name before saving.
            NSL.地址 = System.AppDomain.CurrentDomain.BaseDirectory & "Fonts\" & IIf(事件 = 模板.单元事件.笔画录入, "笔画区", "部首区") & "\" & Unix.Unix(0) & ".png"
            ThreadPool.QueueUserWorkItem(Sub()
                                             ' The result returns through 返回图像 to ZK_REIMG, which
                                             ' re-enters the UI thread.
                                             NSL.剪裁()
                                         End Sub)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the dragged element by the drag delta, shifting the image under the fixed crop frame.
    ''' </summary>
    Private Sub Logo_DragDelta(sender As Object, e As DragDeltaEventArgs)
        Dim item = TryCast(e.Source, UIElement)
        Canvas.SetLeft(item, Canvas.GetLeft(item) + e.HorizontalChange)
        Canvas.SetTop(item, Canvas.GetTop(item) + e.VerticalChange)
    End Sub

    Private Tclip As 粘贴板

    Private Sub 笔画录入器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' FindName on a template only works once the template is applied, which is why this lookup
        ' waits for Loaded.
        Box = Me.Logo.Template.FindName("TestPBOX", Me.Logo)
        AddHandler Me.NSL.返回图像, New 新矢量化.返回图像EventHandler(AddressOf Me.ZK_REIMG)
        AddHandler Me.NSL.返回提示, New 新矢量化.返回提示EventHandler(AddressOf Me.收到提示)
        AddHandler Me.NSL.返回矢二, New 新矢量化.返回矢二EventHandler(AddressOf Me.输出矢二)
        Tclip = New 粘贴板
        AddHandler Tclip.返回数据, New 粘贴板.返回数据EventHandler(AddressOf Me.CB_返回数据)
        Tclip.开始()

        ' Placeholder 100x100 source, so the zoom and wheel handlers have a non-null 原片 with
        ' non-zero size before any real image arrives.
        Me.NSL.原片 = New System.Drawing.Bitmap(100, 100)
    End Sub

    ''' <summary>
    ''' Both cases run on the UI dispatcher at SystemIdle priority, because the called methods touch
    ''' controls.
    ''' </summary>
    Private Sub CB_返回数据(d As 粘贴板.数据类型)
        Select Case d
            Case 粘贴板.数据类型.剪贴板图片
                Application.Current.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.SystemIdle,
                                                              New Action(Sub()
                                                                             Me.读粘贴板()
                                                                         End Sub))
            Case 粘贴板.数据类型.文件拖放
                Application.Current.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.SystemIdle,
                                                              New Action(Sub()
                                                                             Me.首个文件()
                                                                         End Sub))
        End Select
    End Sub

    Private Sub 输出矢二(s As String, s1 As String)
        收到路径(s, s1)
    End Sub

    ''' <summary>
    ''' Runs the two-string PathShow overload synchronously on the UI thread.
    ''' </summary>
    Private Sub 收到路径(p As String, p1 As String)
        Dim Why = New 手写字选择器.矢二Handler(AddressOf Me.PathShow)
        MyBase.Dispatcher.Invoke(Why, {p, p1})
    End Sub

    Private Sub PathShow(p As String, p1 As String)
        '首先序列化为JSON
        Dim ON_A = New 手写字.手写()
        ON_A.矢量 = p
        Dim List_O = New List(Of 手写字.手写)
        List_O.Add(ON_A)
        ' The path is stored as a one-element list of 手写 records before encryption.
        Dim json_s = Newtonsoft.Json.JsonConvert.SerializeObject(List_O)
        '写入帧，到PNG中
        Dim jj = New MyDes
        Dim je = jj.encrypt(json_s)
        ' The encrypted JSON is embedded in the PNG at NSL.地址, the same address 存储 writes to.
        EXIF.Img.写PNG(NSL.地址, je)
    End Sub

    Private Sub 收到提示(msg As String)
        Dim Why = New WatitHandler(AddressOf Me.WaitShow)
        MyBase.Dispatcher.Invoke(Why, {msg})
    End Sub

    Private Sub WaitShow(m As String)
        Me.MyWait.Text = m
        ' This message ends capture; with 关闭 False the Close call hides the window and raises
        ' 返回指令.
        If m.Trim = "笔画录入完成" Then
            Close()
        End If
    End Sub

    Private Sub yuzhi_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles yuzhi.PreviewMouseLeftButtonUp
        Try
            ' Re-crops once on mouse release rather than per value tick; it does nothing with no
            ' path or for clipboard images.
            If Me.OPEN.Text = "" Or Me.OPEN.Text = "粘贴板数据" Then Exit Sub
            NSL.阈值 = CInt(yuzhi.Value)
            ThreadPool.QueueUserWorkItem(Sub()
                                             NSL.剪裁()
                                         End Sub)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    Private Sub yuzhi_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        Me.阈值 = CInt(yuzhi.Value)
    End Sub

    Private Sub suofang_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Try
            If Me.OPEN.Text = "" Then Exit Sub

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The angle goes to NSL as 偏转 for saving, and to 旋转 for display.
    ''' </summary>
    Private Sub xuanzhuan_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        Me.角度 = CInt(Me.xuanzhuan.Value)
        Me.NSL.偏转 = CSng(Me.角度)
        旋转(Me.角度)
    End Sub

    ''' <summary>
    ''' Rotates Box about canvas point (200,200) expressed relative to Logo; e.g. Logo at (50,50)
    ''' sized 300x300 gives x = 150 and origin (0.5, 0.5).
    ''' </summary>
    Private Sub 旋转(角度 As Integer)
        Dim a As Double = Canvas.GetLeft(Me.Logo)
        Dim b As Double = Canvas.GetTop(Me.Logo)
        Dim x As Double = 200 - a
        Dim y As Double = 200 - b
        Dim x1 As Double = x / Me.Logo.Width
        Dim y1 As Double = y / Me.Logo.Height
        Me.Box.RenderTransformOrigin = New Point(x1, y1)
        Me.Box.RenderTransform = New RotateTransform(角度)
    End Sub

    Private Sub suofang_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        Try
            If NSL.原片 IsNot Nothing Then
                ' Slider is in percent: 150 gives 缩放 1.5, so a 400-pixel-wide source shows 600
                ' pixels wide.
                Me.缩放 = Me.suofang.Value / 100.0
                Me.NSL.缩放 = CSng(Me.缩放)
                Me.Logo.Width = Me.NSL.原片.Width * 缩放
                Me.Logo.Height = Me.NSL.原片.Height * 缩放
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Maps an offset to a scale: i = 50 gives D = 1.5 and S = "1.5".
    ''' </summary>
    Private Function 转缩放(i As Integer) As DS
        Dim _I = i + 100
        Dim ds1 As New DS With {.D = _I / 100.0}
        ds1.S = ds1.D.ToString("F1")
        Return ds1
    End Function

    Private Sub ZK_REIMG(I As System.Drawing.Bitmap)
        '显示到界面上
        Try
            Dim WhyOne = New ShowIMG(AddressOf Me.NewIMG)
            MyBase.Dispatcher.Invoke(WhyOne, {I})
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sizes Logo from the returned bitmap times 缩放 before showing it in Box.
    ''' </summary>
    Private Sub NewIMG(i As System.Drawing.Bitmap)
        Try
            Me.Logo.Width = i.Width * 缩放
            Me.Logo.Height = i.Height * 缩放
            Me.Box.Source = BitMapUtilities.ToImageSource(i)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the 矢量化 pipeline on a worker with the current threshold; its path arrives at the
    ''' one-string 收到路径.
    ''' </summary>
    Private Sub 画矢量效果(m As System.Drawing.Bitmap)
        Try
            Dim mix = New 矢量化()
            AddHandler mix.返回提示, New 矢量化.返回提示EventHandler(AddressOf Me.收到提示)
            AddHandler mix.返回路径, New 矢量化.返回路径EventHandler(AddressOf Me.收到路径)
            mix.原片 = m
            mix.阈值 = Me.阈值
            mix.路径 = True
            mix.填充 = False
            mix.矢量 = True
            ThreadPool.QueueUserWorkItem(Sub() mix.生成())
        Catch ex As Exception

        End Try

    End Sub

    Private Sub 收到路径(p As String)
        Dim Why = New WatitHandler(AddressOf Me.PathShow)
        MyBase.Dispatcher.Invoke(Why, {p})
    End Sub

    Private Sub PathShow(p As String)

        Try
            ' Writes the path into the file at NowPath, the application base directory, then
            ' closes.
            EXIF.Img.写PNG(Me.NowPath, p)
            Close()
        Catch ex As Exception
            Tlog.写日志(ex)
        End Try

    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Try
            If Me.OPEN.Text = "" Then
                Me.MyWait.Text = "请选择原始图片，然后进行截取"
                Exit Sub
            End If
            Dim a_L As Double = Canvas.GetLeft(Me.Logo)
            Dim a_T As Double = Canvas.GetTop(Me.Logo)
            ' The crop frame sits at canvas (50,50), 300 pixels square; e.g. Logo at (-100,20)
            ' with 缩放 2 gives XL = 150, YT = 25, and a rectangle of (75, 12, 150, 150) after CInt
            ' rounding.
            Dim XL As Single = CSng(50.0 - a_L)
            Dim YT As Single = CSng(50.0 - a_T - 5.0)
            Me.NSL.截区 = New System.Drawing.Rectangle(CInt(XL / 缩放), CInt(YT / 缩放), CInt(300 / 缩放), CInt(300 / 缩放))
            ' The file is named after the next character not yet saved in the target folder.
            Me.NSL.地址 = System.AppDomain.CurrentDomain.BaseDirectory & "Fonts\" & IIf(事件 = 模板.单元事件.笔画录入, "笔画区", "部首区") & "\" & 标记字符() & ".png"
            ThreadPool.QueueUserWorkItem(Sub()
                                             NSL.存储()
                                         End Sub)
            ' Shown at once; completion is reported later through 返回提示.
            Me.MyWait.Text = "开始进行截图操作"
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
            Me.MyWait.Text = ex.Message
        End Try

    End Sub

    Private Sub 笔画录入器_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' When hiding, the close is cancelled, but the event below is still raised.
        If Me.关闭 = False Then
            Hide()
            e.Cancel = True
        End If
        Dim ac = New 模板.事件内容
        ac.信息 = 信息
        ac.编号 = Me.标记号
        RaiseEvent 返回指令(Me.事件, ac)
    End Sub

    Private Sub 笔画录入器_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        If Tclip IsNot Nothing Then
            ' A new delegate to the same method and instance compares equal, so this detaches the
            ' one added in Loaded.
            RemoveHandler Tclip.返回数据, New 粘贴板.返回数据EventHandler(AddressOf Me.CB_返回数据)
        End If
    End Sub

    Private Sub Logo_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)
        Try
            ' Each wheel notch changes width by 1/50 of the source width, or by 1 pixel while left
            ' Shift is held; e.g. a 500-pixel source steps 10 pixels.
            Dim QD As Size = New Size(Me.NSL.原片.Width / 50.0, Me.NSL.原片.Height / 50.0)
            If Keyboard.IsKeyDown(Key.LeftShift) Then QD = New Size(1, 1)
            Dim SizeSet As Double = Me.Logo.Width
            SizeSet = IIf(e.Delta > 0, SizeSet + QD.Width, SizeSet - QD.Width)
            ' Below 10 the width is left unchanged, yet 缩放 is still computed from 10.
            If SizeSet < 10.0 Then
                SizeSet = 10.0
            Else
                Me.Logo.Width = SizeSet
            End If

            ' Height follows width to keep the source aspect ratio.
            Me.Logo.Height = Me.Logo.Width * Me.NSL.原片.Height / Me.NSL.原片.Width
            Me.缩放 = SizeSet / Me.NSL.原片.Width
            Me.suofang.Value = Me.缩放 * 100.0
            Dim a As Double = Canvas.GetLeft(Me.Logo)
            Dim b As Double = Canvas.GetTop(Me.Logo)
            Dim x As Double = 200 - a
            Dim y As Double = 200 - b
            Dim x1 As Double = x / Me.Logo.Width
            Dim y1 As Double = y / Me.Logo.Height
            Me.NSL.缩放 = CSng(Me.缩放)
            ' Shifts Logo by the step times the relative position of canvas point (200,200), so
            ' that point stays near the same image spot; e.g. x1 = 0.5 moves left 5 for a 10-pixel
            ' step.
            Canvas.SetLeft(Me.Logo, Canvas.GetLeft(Me.Logo) - IIf(e.Delta > 0, QD.Width * x1, -QD.Width * x1))
            Canvas.SetTop(Me.Logo, Canvas.GetTop(Me.Logo) - IIf(e.Delta > 0, QD.Height * y1, -QD.Height * y1))
            滚缩 = True

        Catch ex As Exception

        End Try


    End Sub

    Private Sub Logo_MouseLeave(sender As Object, e As MouseEventArgs)
    End Sub

    Private Sub Logo_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs)
    End Sub

    Private Sub Logo_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs)
    End Sub
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        ' Keeps the window on top only while it is visible.
        If (MyBase.Visibility = Visibility.Visible) Then
            MyBase.Topmost = True
        Else
            MyBase.Topmost = False
        End If
    End Sub

    Private Function 标记字符()
        ' Candidates are 三千五百字 minus its first Len(笔划) characters for stroke capture, otherwise
        ' 精简字符.
        Dim ZF As String = IIf(事件 = 模板.单元事件.笔画录入, Right(数据.汉字.三千五百字, Len(数据.汉字.三千五百字) - Len(模板.文字库.笔划)), 数据.汉字.精简字符)
        Dim SB = New Ford()
        Dim SF = AppDomain.CurrentDomain.BaseDirectory & "Fonts\" & IIf(事件 = 模板.单元事件.笔画录入, "笔画区", "部首区") & "\"
        SB.BulidMoreFord(SF)
        Dim Pa = SB.GetAllFF(SF, True)
        For Each f As FileInfo In Pa
            Try
                ' Each existing file name is read as an integer and its character removed from the
                ' candidates; names that are not integers throw and are skipped.
                Dim k = 替换.INT转汉字(CInt(f.Name.Replace(f.Extension, "")), 0, 0)
                ZF = ZF.Replace(k, "")

            Catch ex As Exception

            End Try

        Next
        ' The first remaining candidate, as an integer, becomes the new file name.
        Return 替换.汉字转INT(Mid(ZF, 1, 1))
    End Function

    Private Sub 首个文件()
        Try
            ' Assigning the path fires OPEN_TextChanged, which loads the image.
            Me.OPEN.Text = 粘贴板.首个图片()
            粘贴板.清理图片()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Last clipboard image handled; 比较图片 against it skips repeat notifications for the same
    ''' picture.
    ''' </summary>
    Private 旧缓存 As System.Windows.Media.Imaging.BitmapSource = 粘贴板.空白BS(1, 1)

    Private Sub 读粘贴板()
        Try
            If 粘贴板.比较图片(旧缓存) Then Exit Sub
            ' Set first so the TextChanged handler sees the placeholder and returns instead of
            ' treating it as a path.
            Me.OPEN.Text = "粘贴板数据"
            旧缓存 = 粘贴板.图片()
            Dim new_BT = 粘贴板.读图片()
            粘贴板.清理图片()

            Canvas.SetLeft(Me.Logo, 0.0)
            Canvas.SetTop(Me.Logo, 0.0)
            NSL.副片 = Nothing
            Me.xuanzhuan.Value = 0

            NSL.原片 = new_BT

            NSL.阈值 = 130
            NSL.偏转 = 0
            NSL.地址 = System.AppDomain.CurrentDomain.BaseDirectory & "Fonts\" & IIf(事件 = 模板.单元事件.笔画录入, "笔画区", "部首区") & "\" & Unix.Unix(0) & ".png"
            ThreadPool.QueueUserWorkItem(Sub()
                                             NSL.剪裁()
                                         End Sub)
        Catch ex As Exception

        End Try


    End Sub

    Private Sub OPEN_LostKeyboardFocus(sender As Object, e As KeyboardFocusChangedEventArgs) Handles OPEN.LostKeyboardFocus

    End Sub
End Class
