' Wraps a FenmetraPotrace tracer that turns a main bitmap 原片 and an optional secondary 副片 into
' vector outlines, reporting progress, images and WPF path-markup strings through events. 剪裁
' traces 原片 and keeps the tracer's bitmap as 成片. 存储 then crops 截区 from 成片 and 副片, rotates the crop
' by 偏转, resamples it into 1024-square working images 半成 and 半副, and calls 生成. 生成 pushes the
' settings into the tracer and retraces those images. 曲线 and 副线 are Shared, so every instance
' writes into the same two lists, and each trace clears them first.
Imports System.Windows.Media
Imports System.Drawing
Imports System.Threading.Thread
Imports System.Drawing.Imaging
Namespace CyvoTo
Public Class 矢量化2404
    Public Event 返回提示(ByVal msg As String)
    Public Event 返回矢量(ByVal s As String)
    Public Event 返回矢二(ByVal s1 As String, ByVal s2 As String)
    Public Event 返回图像(ByVal Img As System.Drawing.Bitmap)
    Public Property 地址 As String = AppDomain.CurrentDomain.BaseDirectory
    Public Property 原片 As Bitmap
    Public Property 副片 As Bitmap
    Dim 成片 As Bitmap
    Dim 半成 As Bitmap
    Dim 半副 As Bitmap
    Public Property 可存 As Boolean = True
    ''' <summary>
    ''' Exposed on a 0-255 scale while the tracer keeps a fraction: setting 51 stores 51/255 = 0.2,
    ''' and reading multiplies by 255 again.
    ''' </summary>
    Public Property 阈值 As Integer
        Get
            Return 矢量.阈值 * 255
        End Get
        Set(value As Integer)
            矢量.阈值 = value / 255
        End Set
    End Property
    Public Property 副阈 As Integer = 0
    ''' <summary>
    ''' Setting divides by 100 and rounds with Convert.ToInt32, which rounds halves to even, so 250
    ''' stores 2 and then reads back as 200.
    ''' </summary>
    Public Property 忽略 As Integer
        Get
            Return 矢量.噪点 * 100
        End Get
        Set(value As Integer)
            矢量.噪点 = Convert.ToInt32(value / 100)
        End Set
    End Property
    Public Property 公差 As Double
        Get
            Return 矢量.公差
        End Get
        Set(value As Double)
            矢量.公差 = value
        End Set
    End Property
    ''' <summary>
    ''' Scaled by 100 both ways, so 75 maps to a tracer value of 0.75.
    ''' </summary>
    Public Property 角阈 As Integer
        Get
            Return 矢量.角阈 * 100
        End Get
        Set(value As Integer)
            矢量.角阈 = value / 100
        End Set
    End Property
    ''' <summary>
    ''' Shared by all instances; each inner list holds the pieces of one outline and becomes one
    ''' PathFigure in RefreshGdi.
    ''' </summary>
    Public Shared 曲线 As New Generic.List(Of Generic.List(Of 曲线))
    Public Shared 副线 As New Generic.List(Of Generic.List(Of 曲线))
    Public Property 优化 As Boolean = True
    Public Property 缩放 As Single = 1
    Public Property 偏转 As Single = 0
    Public Property 歧意 As 策略 = 策略.少数
    Public Property 截区 As Rectangle = New Rectangle(0, 0, 1024, 1024)
    Private 矢量 As New FenmetraPotrace
    ''' <summary>
    ''' Must run before 存储, which draws from 成片; without it DrawImage receives Nothing and the
    ''' exception is only logged.
    ''' </summary>
    Public Sub 剪裁()
        Try
            Try
                矢量.公差 = 公差
            Catch ex As Exception
                公差 = 矢量.公差
            End Try
            矢量.优化 = 优化
            矢量.策略 = 歧意
            矢量.Clear()
            曲线.Clear()
            矢量.Potrace_Trace(原片, 曲线, False)
            成片 = 矢量.getBT

            ' 成片 is read before 副片 is traced, so it reflects 原片. The tracer gets 阈值 back after
            ' the secondary trace.
            If 副片 IsNot Nothing Then
                Dim 主阈 = 矢量.阈值
                矢量.Clear()
                副线.Clear()
                矢量.阈值 = 副阈 / 255
                矢量.Potrace_Trace(副片, 副线, False)
                矢量.阈值 = 主阈
            End If
            RaiseEvent 返回图像(成片)
        Catch ex As Exception
            Tlog.输出(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Traces a caller-supplied bitmap apart from 原片 and 副片, but it still overwrites the shared 曲线
    ''' list; on failure it returns the object with whatever fields were set before the exception.
    ''' </summary>
    Public Function 矢画(b As Bitmap, 坐标 As System.Drawing.Point) As 矢画数据
        Dim da As New 矢画数据
        Try
            矢量.Clear()
            曲线.Clear()
            Try
                矢量.公差 = 公差
            Catch ex As Exception
                公差 = 矢量.公差
            End Try
            矢量.优化 = 优化
            矢量.策略 = 歧意
            矢量.Potrace_Trace(b, 曲线, True)
            da.尺寸 = b.Size
            da.坐标 = 坐标
            da.数据 = RefreshGdi(曲线)
            Return da
        Catch ex As Exception
            Return da
        End Try
    End Function
    Public Sub 生成()
        RaiseEvent 返回提示("开始初始化操作")
        矢量.噪点 = Convert.ToInt32(忽略 / 100)
        Try
            矢量.角阈 = Convert.ToDouble(角阈) / 100
        Catch ex As Exception
            角阈 = 矢量.角阈
        End Try
        ' 公差 maps straight to the tracer; if setting it fails the property is reset from the
        ' tracer's value.
        Try
            矢量.公差 = 公差
        Catch ex As Exception
            公差 = 矢量.公差
        End Try
        矢量.优化 = 优化
        RaiseEvent 返回提示("初始换已完成 ")
        刷新图片()
    End Sub
    Private Sub 刷新图片()
        ' 半成 is set only by 存储, so before the first 存储 this does nothing and no event fires.
        If 半成 IsNot Nothing Then
            Trace()
            Dim s As String = RefreshGdi(曲线)
            Dim fs As String = ""
            If 副片 IsNot Nothing Then
                fs = RefreshGdi(副线)
            End If
            RaiseEvent 返回矢量(s)
            ' The second string is empty when there is no 副片.
            RaiseEvent 返回矢二(s, fs)
            RaiseEvent 返回提示("录入完成")
        End If
    End Sub
    Private Sub Trace()
        矢量.Clear()
        曲线.Clear()
        矢量.Potrace_Trace(半成, 曲线, True)
        矢量.Clear()
        副线.Clear()
        ' 副线 is cleared whether or not a secondary image exists, so secondary curves from an
        ' earlier trace do not survive a retrace.
        If 副片 IsNot Nothing Then
            矢量.Potrace_Trace(半副, 副线, True)
        End If
    End Sub
    ''' <summary>
    ''' Builds one PathFigure per outline and serializes the whole PathGeometry with ToString, which
    ''' yields path markup text. Only the first piece sets StartPoint. A straight piece adds one
    ''' line to its start and another to its end. Every other type becomes a cubic Bézier through
    ''' the two control points to 终点.
    ''' </summary>
    Private Function RefreshGdi(ByVal 线 As Generic.List(Of Generic.List(Of 曲线))) As String
        Dim geo As New Generic.List(Of PathFigure)
        For k = 0 To 线.Count - 1
            Dim myNewFigure As New PathFigure
            Dim x As List(Of 曲线) = 线(k)
            For l = 0 To x.Count - 1
                Dim y As 曲线 = x(l)
                If l = 0 Then myNewFigure.StartPoint = 两位坐标(New Windows.Point(y.起点.X, y.起点.Y))
                If y.类型 = 曲线类型.线段 Then
                    myNewFigure.Segments.Add(New LineSegment(两位坐标(New Windows.Point(y.起点.X, y.起点.Y)), True))
                    myNewFigure.Segments.Add(New LineSegment(两位坐标(New Windows.Point(y.终点.X, y.终点.Y)), True))
                Else
                    myNewFigure.Segments.Add(New BezierSegment(两位坐标(New Windows.Point(y.控制点A.X, y.控制点A.Y)), 两位坐标(New Windows.Point(y.控制点B.X, y.控制点B.Y)), 两位坐标(New Windows.Point(y.终点.X, y.终点.Y)), True))
                End If
            Next
            geo.Add(myNewFigure)
        Next
        Dim myNewGeometry As New PathGeometry(geo)
        Return myNewGeometry.ToString
    End Function
    ''' <summary>
    ''' CInt rounds halves to even: (10.5, 11.5) becomes (10, 12), so the markup carries whole
    ''' numbers.
    ''' </summary>
    Private Function 两位坐标(p As Windows.Point) As Windows.Point
        Return New Windows.Point(CInt(p.X), CInt(p.Y))
    End Function
    Public Sub 存储()
        Try
            RaiseEvent 返回提示("开始进行位图的绘制")
            ' Preview composite: 截区 is stretched into 512×512 and rotated by 偏转 degrees about the
            ' centre (256, 256). With the default 1024-square 截区, each axis is halved.
            Dim 副片1b As New Bitmap(512, 512)
            Dim 副片1f As Graphics = Graphics.FromImage(副片1b)
            副片1f.Clear(System.Drawing.Color.White)
            副片1f.TranslateTransform(256, 256)
            副片1f.RotateTransform(偏转)
            副片1f.TranslateTransform(-256, -256)
            副片1f.DrawImage(成片, New Rectangle(0, 0, 512, 512), 截区.X, 截区.Y, 截区.Width, 截区.Height, GraphicsUnit.Pixel)
            If 副片 IsNot Nothing Then
                副片1f.DrawImage(副片, New Rectangle(0, 0, 512, 512), 截区.X, 截区.Y, 截区.Width, 截区.Height, GraphicsUnit.Pixel)
            End If
            副片1f.Dispose()
            RaiseEvent 返回提示("开始进行位图的保存")
            ' The default 地址 is a folder, which can't be saved to: the trace then goes on unsaved.
            If Not IO.Directory.Exists(地址) Then 副片1b.Save(地址)
            ' Redrawn without 副片 so that 半成 holds only the main image.
            Dim bg_r1 As Bitmap
            bg_r1 = New Bitmap(512, 512)
            Dim f1 As Graphics = Graphics.FromImage(bg_r1)
            f1.Clear(System.Drawing.Color.White)
            f1.TranslateTransform(256, 256)
            f1.RotateTransform(偏转)
            f1.TranslateTransform(-256, -256)
            f1.DrawImage(成片, New Rectangle(0, 0, 512, 512), 截区.X, 截区.Y, 截区.Width, 截区.Height, GraphicsUnit.Pixel)
            f1.Dispose()
            RaiseEvent 返回提示("新建标准位图，并进行位图重绘")
            Dim bg_r11 As Bitmap
            bg_r11 = New Bitmap(1024, 1024)
            Dim f11 As Graphics = Graphics.FromImage(bg_r11)
            f11.Clear(System.Drawing.Color.White)
            ' The two translations cancel, so this step only stretches 512 to 1024. With the
            ' default 截区 and no rotation, a point halved by the crop comes back to about its
            ' original coordinates.
            f11.TranslateTransform(512, 512)
            f11.TranslateTransform(-512, -512)
            f11.DrawImage(bg_r1, New Rectangle(0, 0, 1024, 1024))
            f11.Dispose()
            半成 = bg_r11
            ' 半副 is rebuilt only when 副片 exists; otherwise it keeps any earlier image, which Trace
            ' skips because it checks 副片 as well.
            If 副片 IsNot Nothing Then
                Dim 副片2b As New Bitmap(512, 512)
                Dim 副片3f As Graphics = Graphics.FromImage(副片2b)
                副片3f.Clear(System.Drawing.Color.White)
                副片3f.TranslateTransform(256, 256)
                副片3f.RotateTransform(偏转)
                副片3f.TranslateTransform(-256, -256)
                副片3f.DrawImage(副片, New Rectangle(0, 0, 512, 512), 截区.X, 截区.Y, 截区.Width, 截区.Height, GraphicsUnit.Pixel)
                副片3f.Dispose()
                Dim bg_r12 As Bitmap
                bg_r12 = New Bitmap(1024, 1024)
                Dim f12 As Graphics = Graphics.FromImage(bg_r12)
                f12.Clear(System.Drawing.Color.White)
                f12.TranslateTransform(512, 512)
                f12.TranslateTransform(-512, -512)
                f12.DrawImage(副片2b, New Rectangle(0, 0, 1024, 1024))
                f12.Dispose()
                半副 = bg_r12
            End If
            生成()
        Catch ex As Exception
            Tlog.WriteLine(ex.ToString)
        End Try
    End Sub
End Class
End Namespace
