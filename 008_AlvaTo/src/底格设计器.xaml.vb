' Window that builds custom 底格 entries from an image, chosen either by file path or taken from the
' clipboard. The image is redrawn on a 512 by 512 white canvas and handed to SL on a thread-pool
' thread, and its bitmap results come back through events that are marshalled to the UI thread
' with Dispatcher.Invoke. Saving runs SL.位图区, and the bitmap returned through 返回重绘 is traced again
' by a second 矢量化, whose path text is written into the PNG at NowPath. After each save the 底格\自制
' folder is rescanned, each new grid is cached in 底格缓存器 and shown as a thumbnail, and clicking a
' thumbnail forwards its command through 返回指令 and closes the window.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Public Class 底格设计器
    ''' <summary>
    ''' 生成矢量信息
    ''' </summary>
    ''' <remarks></remarks>
    Dim SL As New CyvoTo.矢量化

#Region "定义区域"
    Public Enum 请求方
        主面板 = 0
        特殊格 = 1
        未知 = 2
    End Enum
    ''' <summary>
    ''' 这个代表今次呼叫请求的发起者
    ''' </summary>
    ''' <remarks></remarks>
    Public Property 发起 As 请求方 = 请求方.未知
    ''' <summary>
    ''' 设置默认阈值
    ''' </summary>
    ''' <remarks></remarks>
    Public Property 阈值 As Integer = 200
    ''' <summary>
    ''' 定义这个窗口是不是关闭。指的是关闭还是隐藏
    ''' </summary>
    ''' <remarks></remarks>
    Public Property 关闭 As RalnoLio.模板.窗口关闭 = RalnoLio.模板.窗口关闭.隐藏

#End Region


    ''' <summary>
    ''' 返回指令的目的地
    ''' </summary>
    ''' <remarks></remarks>
    Public Event 返回指令(指令 As RalnoLio.模板.单元事件, 编号 As RalnoLio.模板.事件内容)


    ''' <summary>
    ''' Target PNG for the next save. 提取_Click sets it to a new file under 底格\自制, and PathShow
    ''' writes the traced path into that same file, so 提取_Click has to run before the path text
    ''' arrives.
    ''' </summary>
    Private NowPath As String = AppDomain.CurrentDomain.BaseDirectory
    Private CB As CyvoTo.粘贴板
    ''' <summary>
    ''' Wires SL's two bitmap events and starts clipboard watching. 原片 gets a 100 by 100 bitmap so
    ''' that 提取_Click can read its Width and Height before any image is loaded.
    ''' </summary>
    Private Sub 底格设计器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        AddHandler SL.ReBitmap, AddressOf ZK_REIMG
        AddHandler SL.返回重绘, AddressOf 画矢量效果

        CB = New CyvoTo.粘贴板
        AddHandler CB.返回数据, AddressOf CB_返回数据
        CB.开始()

        SL.原片 = New System.Drawing.Bitmap(100, 100)

    End Sub


    ''' <summary>
    ''' Runs on whatever thread CB raises 返回数据 on, so each handled case is pushed to the UI thread
    ''' at SystemIdle priority, and Invoke blocks the calling thread until that work finishes. Text
    ''' and bitmap notifications do nothing. A single file goes to 读粘贴板 and several files go to
    ''' 首个文件.
    ''' </summary>
    Private Sub CB_返回数据(d As CyvoTo.粘贴板.数据类型)
        Select Case d
            Case CyvoTo.粘贴板.数据类型.文本
            Case CyvoTo.粘贴板.数据类型.单文件
                Application.Current.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.SystemIdle, New Action(Sub()
                                                                                                                          读粘贴板()

                                                                                                                      End Sub))
            Case CyvoTo.粘贴板.数据类型.多文件
                Application.Current.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.SystemIdle, New Action(Sub()
                                                                                                                          首个文件()

                                                                                                                      End Sub))
            Case CyvoTo.粘贴板.数据类型.位图
            Case CyvoTo.粘贴板.数据类型.位图组
            Case CyvoTo.粘贴板.数据类型.其他
                Application.Current.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.SystemIdle, New Action(Sub()
                                                                                                                          隐藏粘贴按钮()

                                                                                                                      End Sub))
        End Select
    End Sub

    Private Sub 显示粘贴按钮()

    End Sub
    Private Sub 隐藏粘贴按钮()

    End Sub


    ''' <summary>
    ''' 委托
    ''' </summary>
    ''' <param name="m">形参</param>
    ''' <remarks>定义时只定义函数的参数和返回值类型,并不定义执行体。这与Delegate定义时的类型声明实际上是一样的</remarks>
    Public Delegate Sub WatitHandler(ByVal m As String)
    Public Delegate Sub PathHandler(ByVal m As String)
    Public Delegate Sub ShowFile(ByVal i As Integer, ByVal F As IO.FileInfo)

    ''' <summary>
    ''' Handles SL's ReBitmap event by handing the bitmap to NewIMG on the UI thread. Any failure is
    ''' dropped.
    ''' </summary>
    Private Sub ZK_REIMG(ByVal I As System.Drawing.Bitmap)
        Try
            Dim Show As New ShowIMG(AddressOf NewIMG)
            Me.Dispatcher.Invoke(Show, I)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' 委托
    ''' </summary>
    ''' <param name="m">形参</param>
    ''' <remarks>定义时只定义函数的参数和返回值类型,并不定义执行体。这与Delegate定义时的类型声明实际上是一样的</remarks>
    Public Delegate Sub ShowIMG(ByVal m As System.Drawing.Bitmap)
    Private IMG As System.Drawing.Bitmap
    ''' <summary>
    ''' Keeps the latest bitmap in IMG and shows it in 原始图. Errors are logged through Tlog.
    ''' </summary>
    Private Sub NewIMG(ByVal i As System.Drawing.Bitmap)
        Try
            IMG = i
            Me.原始图.Source = CyvoTo.BitMapUtilities.ToImageSource(i)
        Catch ex As Exception
            CyvoTo.Tlog.输出(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A new path in OPEN loads that file and stretches it to fill a 512 by 512 white canvas, so a
    ''' 1024 by 768 source becomes 512 by 512 and its aspect ratio is not kept. SL.生成 then starts at
    ''' threshold 200, with filling on and vector output off. The "粘贴板数据" text is skipped because
    ''' 读粘贴板 sets it and queues the clipboard image itself.
    ''' </summary>
    Private Sub OPEN_TextChanged(sender As Object, e As TextChangedEventArgs) Handles OPEN.TextChanged
        If OPEN.Text = "" Or OPEN.Text = "粘贴板数据" Then
            Exit Sub
        End If
        Try
            Dim L As New System.Drawing.Bitmap(OPEN.Text)
            Dim I As New System.Drawing.Bitmap(512, 512)
            Dim G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(I)
            G.Clear(System.Drawing.Color.White)
            G.DrawImage(L, New System.Drawing.Rectangle(0, 0, 512, 512))
            G.Dispose()
            L.Dispose()
            SL.原片 = I
            SL.阈值 = 200
            SL.矢量 = False
            SL.填充 = True
            SL.路径 = True
            ''这里将阈值拉到200才解析完毕200
            ThreadPool.QueueUserWorkItem(AddressOf SL.生成)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Only records the slider value in 阈值. 画矢量效果 reads it later for the second trace.
    ''' </summary>
    Private Sub yuzhi_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))

        阈值 = CInt(yuzhi.Value)

    End Sub

    ''' <summary>
    ''' Reruns SL.生成 with the released slider value and keeps the other SL settings from the last
    ''' load. Nothing runs while OPEN is empty.
    ''' </summary>
    Private Sub yuzhi_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles yuzhi.PreviewMouseLeftButtonUp
        Try
            If OPEN.Text = "" Then Exit Sub
            SL.阈值 = CInt(yuzhi.Value)
            ThreadPool.QueueUserWorkItem(AddressOf SL.生成)
        Catch ex As Exception
            CyvoTo.Tlog.输出(ex)
        End Try

    End Sub

    Private Sub 提取_Click(sender As Object, e As RoutedEventArgs)

        If OPEN.Text = "" Then
            FenmetraControls.Msg.Warning("请首先选择你要使用的底格图片", 200, Nothing, 14)
            Exit Sub
        End If

        Try
            ' The file name comes from CyvoTo.Unix.Unix(0), and the file sits under 底格\自制\, the
            ' folder that GetDF scans.
            NowPath = AppDomain.CurrentDomain.BaseDirectory & "底格\自制\" & CyvoTo.Unix.Unix(0) & ".png"
            ' The cut area is the whole 原片, which is 512 by 512 after any load.
            SL.截区 = New System.Drawing.Rectangle(0, 0, SL.原片.Width, SL.原片.Height)
            SL.地址 = NowPath
            ThreadPool.QueueUserWorkItem(AddressOf SL.位图区)

        Catch
            FenmetraControls.Msg.Warning("请首先选择你要使用的底格图片", 200, Nothing, 14)

        End Try
    End Sub


    ''' <summary>
    ''' Handles SL's 返回重绘. A fresh 矢量化 traces m with vector and path output on and filling off, at
    ''' the slider threshold, and reports progress text and the path string through its own events.
    ''' Exceptions during setup are swallowed.
    ''' </summary>
    Private Sub 画矢量效果(ByVal m As System.Drawing.Bitmap)
        Try
            Dim SLZZ As New CyvoTo.矢量化
            AddHandler SLZZ.返回提示, AddressOf 收到提示
            AddHandler SLZZ.返回路径, AddressOf 收到路径
            SLZZ.原片 = m
            SLZZ.阈值 = 阈值
            SLZZ.路径 = True
            SLZZ.填充 = False
            SLZZ.矢量 = True
            ThreadPool.QueueUserWorkItem(AddressOf SLZZ.生成)

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Passes the path to PathShow on the UI thread, reusing the WatitHandler delegate because it
    ''' takes a single string.
    ''' </summary>
    Private Sub 收到路径(p As String)
        Dim h As New WatitHandler(AddressOf PathShow)
        Me.Dispatcher.Invoke(h, p)

    End Sub
    ''' <summary>
    ''' Stores the path text inside the PNG at NowPath, then rescans so the new grid appears.
    ''' </summary>
    Private Sub PathShow(p As String)
        CyvoTo.EXIF.Img.写PNG(NowPath, p)
        GetDF()

    End Sub

    ''' <summary>
    ''' Progress text from the second trace goes to MyWait on the UI thread.
    ''' </summary>
    Private Sub 收到提示(msg As String)
        Dim h As New WatitHandler(AddressOf WaitShow)
        Me.Dispatcher.Invoke(h, msg)
    End Sub
    Private Sub WaitShow(ByVal m As String)
        MyWait.Text = m
    End Sub

    ''' <summary>
    ''' Shows 背景提示 until the first file arrives. The files directly inside 底格\自制\ are then listed on
    ''' a thread-pool thread, and each one comes back through 返回文件.
    ''' </summary>
    Private Sub GetDF()
        Me.背景提示.Visibility = Visibility.Visible
        Dim Fbut As String = AppDomain.CurrentDomain.BaseDirectory & "底格\自制\"
        Dim F As New CyvoTo.Ford(Fbut)
        F.目录 = Fbut
        AddHandler F.返回文件, AddressOf F_ReFile

        ThreadPool.QueueUserWorkItem(AddressOf F.一级文件)


    End Sub

    ''' <summary>
    ''' 一级文件 runs on the thread pool, so 返回文件 arrives off the UI thread. The index and the file are
    ''' packed in an object array to match ShowFile.
    ''' </summary>
    Private Sub F_ReFile(ByVal i As Integer, ByVal F As IO.FileInfo)
        Me.Dispatcher.Invoke(New ShowFile(AddressOf 显示图片), New Object() {i, F})


    End Sub

    Private Sub 显示图片(i As Integer, f As IO.FileInfo)
        Me.背景提示.Visibility = Visibility.Hidden
        Dim Na As String = "ZZ" & f.Name.Replace(f.Extension, "")
        ' Ili is keyed by "ZZ" plus the file name without its extension, so each rescan after a
        ' save only adds grids not already shown.
        ' An element name takes only letters, digits and "_", so other characters in the file name become "_".
        Dim 元素名 As String = System.Text.RegularExpressions.Regex.Replace(Na, "[^\p{L}\p{Nd}_]", "_")
        ' Names that are already shown are skipped. File names that differ only in replaced
        ' characters, such as a-b.png and a_b.png, both give ZZa_b, so only the first one seen is
        ' shown.
        If Ili.Find(Function(x) x.Name = 元素名) Is Nothing Then
            Dim Nei As String = CyvoTo.EXIF.Img.读PNG(f.FullName)
            ' Text shorter than 10 characters counts as no grid. Such a file is never added to
            ' Ili, so it is read again on every rescan.
            If Nei.Length >= 10 Then


                Dim s As New RalnoLio.DLineS.Dline With {
                           .数据 = Nei,
                            .粗细 = 0,
                            .填充 = CyvoTo.颜色.可调笔刷
                       }

                ' The grid takes the thumbnail's name, which MyImage sends back as the grid to use.
                Dim D As New RalnoLio.DLineS With {
                   .Name = 元素名}
                D.Item.Add(s)
                ' Each grid is added to 底格缓存器.列表, and 抛出 is called right after every add.
                RalnoLio.底格缓存器.列表.Add(D)
                RalnoLio.底格缓存器.抛出()
                Dim IMG As New MyImage
                AddHandler IMG.返回指令, AddressOf 接收指令

                AddHandler IMG.MouseEnter, AddressOf DWB_MouseEnter
                AddHandler IMG.MouseLeave, AddressOf DWB_MouseLeave
                ' The thumbnail draws from the same text as the cached grid and fills its 100 by
                ' 100 box using UniformToFill.
                IMG.Id = i
                IMG.Name = 元素名
                IMG.填充 = Stretch.UniformToFill
                IMG.数据 = Nei
                IMG.Width = 100
                IMG.Height = 100
                IMG.Margin = New Thickness(5)
                Ili.Add(IMG)
                Wbox.Children.Add(IMG)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Forwards the thumbnail's command unchanged, then closes. With 关闭 left at 隐藏 the close
    ''' becomes a hide, so the window and its thumbnails remain for the next showing.
    ''' </summary>
    Private Sub 接收指令(指令 As RalnoLio.模板.单元事件, 内容 As RalnoLio.模板.事件内容)
        RaiseEvent 返回指令(指令, 内容)
        Me.Close()
    End Sub
    ''' <summary>
    ''' 鼠标放上去阴影
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DWB_MouseEnter(sender As Object, e As MouseEventArgs)
        ' Hovering shows a soft gray glow. Zero depth and direction with a 5 pixel blur place the
        ' shadow evenly around the thumbnail.
        Dim img As MyImage = TryCast(sender, MyImage)
        Dim Shawdow As New Effects.DropShadowEffect
        '阴影方向
        Shawdow.Direction = 0
        '阴影大小
        Shawdow.BlurRadius = 5
        '阴影深度
        Shawdow.ShadowDepth = 0
        '阴影颜色
        Shawdow.Color = CyvoTo.颜色.中国.灰色
        img.Effect = Shawdow

    End Sub
    ''' <summary>
    ''' 鼠标离开去阴影
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DWB_MouseLeave(sender As Object, e As MouseEventArgs)
        ' Leaving swaps in a zero-blur white shadow rather than clearing Effect.
        Dim img As MyImage = TryCast(sender, MyImage)
        Dim Shawdow As New Effects.DropShadowEffect
        '阴影方向
        Shawdow.Direction = 0
        '阴影大小
        Shawdow.BlurRadius = 0
        '阴影深度
        Shawdow.ShadowDepth = 0
        '阴影颜色
        Shawdow.Color = CyvoTo.颜色.中国.白
        img.Effect = Shawdow

    End Sub
    ''' <summary>
    ''' First scan of the saved grids, run once the window has drawn.
    ''' </summary>
    Private Sub 底格设计器_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        GetDF()
    End Sub

    ''' <summary>
    ''' Closed only fires when 关闭 lets the close through. A hidden window keeps receiving clipboard
    ''' notifications.
    ''' </summary>
    Private Sub 底格设计器_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        If CB IsNot Nothing Then
            RemoveHandler CB.返回数据, AddressOf CB_返回数据
        End If
    End Sub

    ''' <summary>
    ''' With 隐藏 the close is cancelled and the window is hidden instead. Any other value lets it
    ''' close.
    ''' </summary>
    Private Sub 底格设计器_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Select Case 关闭
            Case RalnoLio.模板.窗口关闭.隐藏
                Me.Hide()
                e.Cancel = True
            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Keeps the window above others only while it is shown.
    ''' </summary>
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Me.Visibility = Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub

    Private Sub 原始图_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)

    End Sub
    ''' <summary>
    ''' 粘贴板
    ''' </summary>
    ''' <remarks></remarks>

    Private FL As List(Of IO.FileInfo)
    Private Ili As New List(Of MyImage)
    ''' <summary>
    ''' Putting the first image path into OPEN triggers OPEN_TextChanged, which loads that file, and
    ''' the clipboard image is then cleared. Failures are ignored.
    ''' </summary>
    Private Sub 首个文件()
        Try
            Me.OPEN.Text = CyvoTo.粘贴板.首个图片()
            CyvoTo.粘贴板.清理图片()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Holds the last clipboard image processed. It starts as a 1 by 1 blank, so the first real
    ''' image compares as different.
    ''' </summary>
    Private 旧缓存 As System.Windows.Media.Imaging.BitmapSource = CyvoTo.粘贴板.空白BS(1, 1)
    Private Sub 读粘贴板()
        Try

            ' Only a clipboard image that differs from 旧缓存 is processed, so repeated notifications
            ' for the same image do nothing.
            If CyvoTo.粘贴板.比较图片(旧缓存) = False Then
                ' Setting the marker text first makes OPEN_TextChanged return early instead of
                ' treating the text as a path.
                Me.OPEN.Text = "粘贴板数据"
                旧缓存 = CyvoTo.粘贴板.图片()
                Dim 图片 As System.Drawing.Bitmap = CyvoTo.粘贴板.读图片()
                CyvoTo.粘贴板.清理图片()
                ' Uses the same 512 by 512 white canvas and SL settings as a file load, so both
                ' sources are traced the same way.
                Dim L As New System.Drawing.Bitmap(512, 512)
                Dim G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(L)
                G.Clear(System.Drawing.Color.White)
                G.DrawImage(图片, New System.Drawing.Rectangle(0, 0, 512, 512))
                G.Dispose()
                图片.Dispose()
                SL.原片 = L
                SL.阈值 = 200
                SL.矢量 = False
                SL.填充 = True
                SL.路径 = True
                ''这里将阈值拉到200才解析完毕200
                ThreadPool.QueueUserWorkItem(AddressOf SL.生成)

            End If
        Catch ex As Exception
            CyvoTo.Tlog.输出(ex)
        End Try
    End Sub

End Class
