' Traces bitmaps into vector outlines with the mPotrace library and reports progress and results
' through events. 剪裁 copies the tuning properties into the library's shared settings and traces
' 原片, plus the optional 副片, to build the preview 成片. 存储 must come after it: it crops 截区 from 成片,
' rotates by 偏转, upscales to 1024 square working bitmaps and calls 生成, which traces those bitmaps
' into WPF path markup strings. Curves live in the Shared lists 曲线 and 副线, which each pass clears
' and refills. 矢画 is a separate pass that returns one path string with its size.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Media
Imports mPotrace
Imports mPotrace.Potrace

Namespace CyvoTo
Public Class 新矢量化
    Public Event 返回提示(ByVal msg As String)
    Public Event 返回矢量(ByVal s As String)
    Public Event 返回矢二(ByVal s1 As String, ByVal s2 As String)
    Public Event 返回图像(ByVal Img As Bitmap)
    Public Property 地址 As String = AppDomain.CurrentDomain.BaseDirectory
    Public Property 原片 As Bitmap
    Public Property 副片 As Bitmap
    ''' <summary>
    ''' Shared by every instance, so a trace on any instance replaces the curves left by the
    ''' previous one.
    ''' </summary>
    Public Shared 曲线 As New List(Of List(Of Curve))
    Public Shared 副线 As New List(Of List(Of Curve))
    ''' <summary>
    ''' 成片 is set by 剪裁 and read by 存储. 半成 and 半副 are the 1024×1024 working bitmaps that Trace
    ''' consumes.
    ''' </summary>
    Private 成片 As Bitmap
    Private 半成 As Bitmap
    Private 半副 As Bitmap
    Public Property 可存 As Boolean = True
    Public Property 阈值 As Integer = 0
    Public Property 副阈 As Integer = 0
    Public Property 忽略 As Integer = 2
    Public Property 公差 As Double = 0.2
    Public Property 角阈 As Integer = 1
    Public Property 优化 As Boolean = True

    Public Property 缩放 As Single = 1
    Public Property 偏转 As Single = 0
    Public Property 歧意 As mPotrace.TurnPolicy = mPotrace.TurnPolicy.minority
    Public Property 截区 As Rectangle = New Rectangle(0, 0, 1024, 1024)

    Public Sub 剪裁()
        Try

            turdsize = 忽略
            ' If the conversion throws, the property is reset to the library's current value
            ' instead.
            Try
                alphamax = Convert.ToDouble(角阈)
            Catch
                角阈 = alphamax
            End Try

            Try
                opttolerance = Convert.ToDouble(公差)
            Catch
                公差 = opttolerance
            End Try

            ' The / operator yields a Double, mapping 0–255 onto 0–1. For example, 128 gives about
            ' 0.502.
            Treshold = 阈值 / 255
            curveoptimizing = 优化
            mPotrace.Potrace.turnpolicy = 歧意
            Clear()
            曲线.Clear()
            Potrace_Trace(原片, 曲线, False)
            成片 = getBT()

            If 副片 IsNot Nothing Then
                Clear()
                副线.Clear()
                ' The second image uses its own threshold, which stays in effect until the next
                ' pass sets Treshold again.
                Treshold = 副阈 / 255
                Potrace_Trace(副片, 副线, False)
            End If

            RaiseEvent 返回图像(成片)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    Function 矢画(ByVal b As Bitmap) As 矢画数据
        Dim mPic As New 矢画数据

        Try
            Clear()
            曲线.Clear()
            System.Diagnostics.Trace.WriteLine("矢画")
            Potrace_Trace(b, 曲线, True)
            mPic.尺寸 = b.Size
            mPic.数据 = RefreshGdi(曲线)
            Return mPic

        Catch ex As Exception
            ' On failure the object keeps whatever fields were already set, for example an empty
            ' 数据 if tracing threw.
            Return mPic
        End Try

    End Function

    Public Sub 生成()
        RaiseEvent 返回提示("开始初始化操作")

        ' These are the same settings as 剪裁, except the turn policy, which keeps whatever value
        ' was last assigned.
        turdsize = 忽略

        Try
            alphamax = Convert.ToDouble(角阈)
        Catch
            角阈 = alphamax
        End Try

        Try
            opttolerance = Convert.ToDouble(公差)
        Catch
            公差 = opttolerance
        End Try

        Treshold = 阈值 / 255

        curveoptimizing = 优化

        RaiseEvent 返回提示("初始换已完成 ")

        刷新图片()
    End Sub

    Private Sub 刷新图片()
        ' There is nothing to trace until 存储 has built 半成.
        If 半成 Is Nothing Then Exit Sub
        Trace()


        Dim s1 As String = RefreshGdi(曲线)
        Dim s2 As String = ""
        If 副片 IsNot Nothing Then
            s2 = RefreshGdi(副线)
        End If

        RaiseEvent 返回矢量(s1)
        ' When there is no 副片, the second string is empty.
        RaiseEvent 返回矢二(s1, s2)

        RaiseEvent 返回提示("录入完成")
    End Sub

    Private Sub Trace()

        Clear()
        曲线.Clear()
        Potrace_Trace(半成, 曲线, True)
        ' 副线 is emptied even without 副片, so curves from an earlier second image do not remain.
        Clear()
        副线.Clear()
        If 副片 IsNot Nothing Then
            Potrace_Trace(半副, 副线, True)
        End If
    End Sub

    ''' <summary>
    ''' Each inner list becomes one open PathFigure that starts at the first curve's A point. A line
    ''' curve adds two straight segments, to A and then to B. Any other kind adds a cubic Bézier
    ''' through its two control points, ending at B. PathGeometry.ToString then serialises the
    ''' figures as path markup.
    ''' </summary>
    Private Function RefreshGdi(ByVal 线 As List(Of List(Of Curve))) As String
        '填充所有数据
        Dim pf As New List(Of PathFigure)

        For i = 0 To 线.Count - 1
            Dim pfi As New PathFigure

            Dim l_text = 线(i)
            For j = 0 To l_text.Count - 1
                Dim c As Curve = l_text(j)

                If j = 0 Then
                    pfi.StartPoint = 两位坐标(New System.Windows.Point(c.A.x, c.A.y))
                End If


                If c.Kind = CurveKind.Line Then
                    pfi.Segments.Add(New LineSegment(两位坐标(New System.Windows.Point(c.A.x, c.A.y)), True))
                    pfi.Segments.Add(New LineSegment(两位坐标(New System.Windows.Point(c.B.x, c.B.y)), True))
                Else
                    pfi.Segments.Add(New System.Windows.Media.BezierSegment(两位坐标(New System.Windows.Point(c.ControlPointA.x, c.ControlPointA.y)), 两位坐标(New System.Windows.Point(c.ControlPointB.x, c.ControlPointB.y)), 两位坐标(New System.Windows.Point(c.B.x, c.B.y)), True))
                End If

            Next

            pf.Add(pfi)
        Next

        Return New PathGeometry(pf).ToString
    End Function

    Private Function 两位坐标(p As System.Windows.Point) As System.Windows.Point
        ' CInt rounds to the nearest integer, with halves going to even: 2.5 becomes 2 and 3.5
        ' becomes 4.
        Return New System.Windows.Point(CInt(p.X), CInt(p.Y))
    End Function

    Public Sub 存储()
        Try

            RaiseEvent 返回提示("开始进行位图的绘制")
            Dim b2 As New Bitmap(512, 512)
            Using g = Graphics.FromImage(b2)
            g.Clear(System.Drawing.Color.White)
            ' The translate, rotate, translate sequence rotates by 偏转 degrees about the centre
            ' (256,256) of the 512 square.
            g.TranslateTransform(512 / 2, 512 / 2)
            g.RotateTransform(偏转)
            g.TranslateTransform(512 / -2, 512 / -2)

            ' The 截区 region of 成片 is scaled to fill 512×512. With the default 1024 square, each
            ' side is halved.
            g.DrawImage(成片, New Rectangle(0, 0, 512, 512), 截区.X, 截区.Y, 截区.Width, 截区.Height, GraphicsUnit.Pixel)

            If 副片 IsNot Nothing Then
                ' 副片 is overlaid only in this saved composite. The traced bitmaps keep the two
                ' images apart.
                g.DrawImage(副片, New Rectangle(0, 0, 512, 512), 截区.X, 截区.Y, 截区.Width, 截区.Height, GraphicsUnit.Pixel)
            End If

            End Using

            RaiseEvent 返回提示("开始进行位图的保存")
            ' The default 地址 is a folder, which can't be saved to: the trace then goes on unsaved.
            If Not IO.Directory.Exists(地址) Then b2.Save(地址)
            b2.Dispose()

            Dim b3 = New Bitmap(512, 512)
            Using g2 As Graphics = Graphics.FromImage(b3)
            g2.Clear(System.Drawing.Color.White)
            g2.TranslateTransform(512 / 2, 512 / 2)
            g2.RotateTransform(偏转)
            g2.TranslateTransform(512 / -2, 512 / -2)
            g2.DrawImage(成片, New Rectangle(0, 0, 512, 512), 截区.X, 截区.Y, 截区.Width, 截区.Height, GraphicsUnit.Pixel)
            End Using

            RaiseEvent 返回提示("新建标准位图，并进行位图重绘")

            Dim b1 = New Bitmap(1024, 1024)
            Using g1 As Graphics = Graphics.FromImage(b1)
            g1.Clear(System.Drawing.Color.White)
            g1.TranslateTransform(1024 / 2, 1024 / 2)
            g1.TranslateTransform(1024 / -2, 1024 / -2)
            ' Scaling the 512 bitmap up to 1024 doubles each side, so traced coordinates come out
            ' in 1024 space.
            g1.DrawImage(b3, New Rectangle(0, 0, 1024, 1024))
            End Using
            b3.Dispose()

            半成 = b1

            If 副片 IsNot Nothing Then

                Dim b0 As New Bitmap(512, 512)
                Using g0 = Graphics.FromImage(b0)
                g0.Clear(System.Drawing.Color.White)
                g0.TranslateTransform(512 / 2, 512 / 2)
                g0.RotateTransform(偏转)
                g0.TranslateTransform(512 / -2, 512 / -2)

                g0.DrawImage(副片, New Rectangle(0, 0, 512, 512), 截区.X, 截区.Y, 截区.Width, 截区.Height, GraphicsUnit.Pixel)
                End Using
                Dim b01 As New Bitmap(1024, 1024)
                Using g01 = Graphics.FromImage(b01)
                g01.Clear(System.Drawing.Color.White)
                g01.TranslateTransform(1024 / 2, 1024 / 2)
                g01.TranslateTransform(1024 / -2, 1024 / -2)
                g01.DrawImage(b0, New Rectangle(0, 0, 1024, 1024))
                End Using
                b0.Dispose()

                半副 = b01

            End If

            生成()

        Catch ex As Exception
            ' Any failure is logged and skips 生成. This includes a missing 成片 when 剪裁 has not run,
            ' since DrawImage rejects Nothing.
            Tlog.WriteLine(ex.ToString)
        End Try
    End Sub

End Class
''' <summary>
''' Holds the result of 矢画: 尺寸 is the traced bitmap size and 数据 is its path markup. 坐标 and 容器 stay
''' at zero unless a caller sets them.
''' </summary>
Public Class 矢画数据
    Public Property 尺寸 As Size = New Size(0, 0)
    Public Property 坐标 As Point = New Point(0, 0)
    Public Property 容器 As Size = New Size(0, 0)
    Public Property 数据 As String = ""
End Class
End Namespace
