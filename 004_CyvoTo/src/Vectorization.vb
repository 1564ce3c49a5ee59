' Binarizes a source bitmap and then either redraws it as a scaled bitmap or traces it into curves
' with CsPotrace, draws those curves and publishes the results through events. 生成 is the entry
' point. In vector mode it pushes the tuning properties into the library's shared settings and
' traces into 曲线库. Then 刷新矩阵 and 刷新图片 rebuild the preview in 成片, and the vector branch ends in
' Draw and 保存, which raises 返回路径. 位图区 must run after 生成, since it crops and rotates 成片 and 半成 into
' 512 and 1024 pixel images.
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Text
Imports System.Globalization

Namespace CyvoTo
Public Class 矢量化
    '只需要以下数据
#Region "参数声明"
    Public Property 原片 As Bitmap
    Public Property 地址 As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' Threshold passed to BitMapToBinary whenever 矩阵 is rebuilt.
    ''' </summary>
    Public Property 阈值 As Integer = 0
    Public Property 矢量 As Boolean = False
    ''' <summary>
    ''' Scale factor for the preview size and, in vector mode, for every curve coordinate; 1.5 turns
    ''' a 200 by 100 result into 300 by 150.
    ''' </summary>
    Public Property 缩放 As Single = 1.0
    ''' <summary>
    ''' Source rectangle that 位图区 reads from 成片 and 半成. With the default 1024 square, the 512 output
    ''' halves it and the 1024 output copies it one to one.
    ''' </summary>
    Public Property 截区 As New Rectangle(0, 0, 1024, 1024)
    ''' <summary>
    ''' Rotation in degrees that 位图区 applies around the centre of each output image.
    ''' </summary>
    Public Property 偏转 As Single = 0.0
    Public Property 填充 As Boolean = True
    Public Property 路径 As Boolean = False
    Public Property 角点 As Boolean = False
    Public Property 忽略 As Integer = 2        'turdsize , Default = 2
    Public Property 公差 As Double = 0.2         'opttolerance, Default = 0.2
    Public Property 角阈 As Integer = 1      'alphamax, Default = 1.0
    Public Property 优化 As Boolean = True

    '以下数据为自提刚需要的
    Private 成片 As Bitmap
    ''' <summary>
    ''' Copy of 原片 drawn at the preview size; only the bitmap branch of 刷新图片 sets it.
    ''' </summary>
    Private 半成 As Bitmap
    ''' <summary>
    ''' Binary matrix from BitMapToBinary. In vector mode its first dimension sets the preview width
    ''' and its second sets the height.
    ''' </summary>
    Private 矩阵(,) As Boolean
    ''' <summary>
    ''' Traced figures: Draw and Export2Path treat the first item of each entry as the outline curve
    ''' array and the later items as its holes. It is Nothing when vector mode is off, which makes
    ''' Draw and showPoints exit at once.
    ''' </summary>
    Private 曲线库 As ArrayList
    ''' <summary>
    ''' Fixed culture, so coordinates in the path text always use a dot as the decimal separator.
    ''' </summary>
    Private Shared enUsCulture As CultureInfo = CultureInfo.GetCultureInfo("en-US")
#End Region

#Region "自定义事件"
    Public Event ReBitmap(Img As Bitmap)
    Public Event 返回重绘(img As Bitmap)
    Public Event 返回提示(msg As String)
    Public Event 返回路径(path As String)
#End Region

#Region "主部分"

    ''' <summary>
    ''' Vector mode traces here, so 曲线库 is filled before 刷新矩阵 leads on to Draw. Bitmap mode sets 曲线库
    ''' to Nothing so the later drawing steps skip.
    ''' </summary>
    Public Sub 生成()
        RaiseEvent 返回提示("开始初始化操作")
        If 矢量 Then
            曲线库 = New ArrayList
            ' These are Shared settings on the library class, so they affect every trace in the
            ' process, not just this instance.
            CsPotrace.Potrace.turdsize = 忽略
            Try
                ' If the library rejects the value, the property is reset to the library's current
                ' value so the two stay in step.
                CsPotrace.Potrace.alphamax = 角阈
            Catch ex As Exception
                角阈 = CsPotrace.Potrace.alphamax
            End Try
            Try
                CsPotrace.Potrace.opttolerance = 公差
            Catch ex As Exception
                公差 = CsPotrace.Potrace.opttolerance
            End Try
            CsPotrace.Potrace.curveoptimizing = 优化

            矩阵 = CsPotrace.Potrace.BitMapToBinary(原片, 阈值)

            ' Fills 曲线库 in place from the matrix just built with the current 阈值.
            CsPotrace.Potrace.potrace_trace(矩阵, 曲线库)

        Else
            曲线库 = Nothing
        End If

        RaiseEvent 返回提示("初始换已完成 ")

        '函数
        刷新矩阵()

    End Sub

    ''' <summary>
    ''' Exports the traced figures as SVG text at the size of 原片, keeps only the path data and
    ''' raises it through 返回路径; Draw calls it after each drawing.
    ''' </summary>
    Private Sub 保存()
        If 曲线库 Is Nothing Then
            MsgBox("Please vectorize the image first")
            Return
        End If
        '   导出为SVG格式
        RaiseEvent 返回提示("开始进行矢量数据整理")
        Dim xtmp = CsPotrace.Potrace.Export2SVG(曲线库, 原片.Width, 原片.Height)
        Dim xd As String = ""
        ' Captures each run from a quoted M to a closing Z, allowing only letters, digits,
        ' whitespace, hyphens and dots in between.
        Dim xr As New System.Text.RegularExpressions.Regex("(\""M)([\w\d\s\-\.]*)(Z\"")")
        Dim xms As System.Text.RegularExpressions.MatchCollection
        xms = xr.Matches(xtmp)
        For i = 0 To xms.Count - 1
            Dim xs As String
            xs = xms(i).ToString
            xd &= xs
        Next
        ' Matches are joined directly, then line breaks and quotes are stripped. A quoted M1 2, a
        ' line break and L3 4Z therefore become M1 2L3 4Z, with nothing between one figure's Z and
        ' the next M.
        xd = xd.Replace(vbCr, "").Replace(vbLf, "").Replace("""", "")
        Trace.WriteLine(Tlog.时间类名() & xd)
        RaiseEvent 返回路径(xd)

    End Sub


    ''' <summary>
    ''' Makes the final crops. 截区 of 成片 is rotated by 偏转 into a 512 square and may be saved to 地址;
    ''' then 截区 of 半成 goes into a 1024 square raised through 返回重绘.
    ''' </summary>
    Public Sub 位图区()
        RaiseEvent 返回提示("开始进行位图的绘制")
        Dim v As New Bitmap(512, 512)
        Dim g As Graphics = Graphics.FromImage(v)
        g.Clear(Color.White)
        ' Moving the origin to the centre before rotating and back afterwards turns the image
        ' about its middle; rotating alone would pivot on the top-left corner.
        g.TranslateTransform(256, 256)  ' 将旋转中心设置为坐标系原点
        g.RotateTransform(偏转)  ' 设置旋转角度
        g.TranslateTransform(-256, -256) ' 将旋转中心还原回图形中心点
        ' The 截区 rectangle is stretched to fill 512 by 512, so the default 1024 square is drawn at
        ' half size.
        g.DrawImage(成片, New Rectangle(0, 0, 512, 512), 截区.X, 截区.Y, 截区.Width, 截区.Height, GraphicsUnit.Pixel)
        g.Dispose()

        RaiseEvent 返回提示("开始进行位图的保存")
        Try
            ' If saving throws, the 1024 preview is never raised and the exception is only logged. The
            ' default 地址 is a folder, which can't be saved to: the preview then comes unsaved.
            If Not IO.Directory.Exists(地址) Then v.Save(地址)
            RaiseEvent 返回提示("新建标准位图，并进行位图重绘")
            Dim v2 As New Bitmap(1024, 1024)
            Dim g2 As Graphics = Graphics.FromImage(v2)
            g2.Clear(Color.White)
            g2.TranslateTransform(512, 512)  ' 将旋转中心设置为坐标系原点
            g2.RotateTransform(偏转)  ' 设置旋转角度
            g2.TranslateTransform(-512, -512) ' 将旋转中心还原回图形中心点
            ' Same crop at full 1024 size, taken from 半成, the copy of 原片, rather than from the
            ' binarized result.
            g2.DrawImage(半成, New Rectangle(0, 0, 1024, 1024), 截区.X, 截区.Y, 截区.Width, 截区.Height, GraphicsUnit.Pixel)
            g2.Dispose()

            RaiseEvent 返回重绘(v2)
        Catch ex As Exception
            Tlog.WriteLine(ex.ToString)
        End Try
    End Sub

    Public Sub 写入()



    End Sub

    ''' <summary>
    ''' Reads a fixed file named 123.png in the application folder, not 原片 or 地址.
    ''' </summary>
    Public Sub 读取()
        '使用EXIF读图片描述
        EXIF.Img.读注释(AppDomain.CurrentDomain.BaseDirectory & "123.png")
    End Sub


    ''' <summary>
    ''' Rebuilds 矩阵 from 原片 with the current 阈值 and redraws. With no 原片 it does nothing, and any
    ''' exception is reported through 返回提示 instead of reaching the caller.
    ''' </summary>
    Private Sub 刷新矩阵()
        Try
            If Me.原片 Is Nothing Then Exit Sub
            矩阵 = CsPotrace.Potrace.BitMapToBinary(原片, 阈值)

            RaiseEvent 返回提示("开始进行图片二值化处理")
            刷新图片()


        Catch ex As Exception
            RaiseEvent 返回提示("易字帖正在进行内存整理,请稍后再试")
        End Try

    End Sub

    ''' <summary>
    ''' Chooses the preview path by 矢量. Bitmap mode redraws the matrix as a scaled bitmap; vector
    ''' mode makes an empty canvas of the scaled matrix size and hands it to Draw.
    ''' </summary>
    Private Sub 刷新图片()
        Trace.WriteLine(Tlog.时间类名() & 矩阵.Length)
        If 矩阵 Is Nothing Then
            Exit Sub
        End If
        Dim enable As Boolean = 矢量
        Trace.WriteLine(enable.ToString())
        If Not enable Then
            '非矢量模式，位图模式
            Dim bmp As Bitmap = CsPotrace.Potrace.BinaryToBitmap(矩阵, True)
            ' CInt rounds half to even, so a 201 by 100 matrix bitmap at 缩放 0.5 gives 100 by 50.
            Dim sizeold As Size = New Size(CInt(bmp.Width * Me.缩放), CInt(bmp.Height * Me.缩放))
            Dim bitmap As Bitmap = New Bitmap(sizeold.Width, sizeold.Height)
            Dim g As Graphics = Graphics.FromImage(bitmap)

            ' Painting onto white first and then making white transparent leaves only the dark
            ' pixels visible in the preview raised by ReBitmap.
            g.Clear(Color.White)
            g.DrawImage(bmp, New Rectangle(0, 0, bitmap.Width, bitmap.Height))
            g.Dispose()

            bitmap.MakeTransparent(Color.White)
            成片 = bitmap
            RaiseEvent ReBitmap(bitmap)

            ' 半成 gets 原片 at the same size, so 位图区 crops the same region from both images.
            Dim bit As Bitmap = New Bitmap(sizeold.Width, sizeold.Height)
            Dim g2 As Graphics = Graphics.FromImage(bit)
            g2.DrawImage(原片, New Rectangle(0, 0, bitmap.Width, bitmap.Height))
            半成 = bit

            g2.Dispose()
            Return
        End If

        '矢量模式，SVG模式
        RaiseEvent 返回提示("开始进行图片矢量化绘制")
        Dim size As Size = New Size(CInt(矩阵.GetLength(0) * Me.缩放), CInt(矩阵.GetLength(1) * Me.缩放))
        Dim b As Bitmap = New Bitmap(size.Width, size.Height)
        成片 = b

        Draw()
    End Sub

    ''' <summary>
    ''' Converts 曲线库 into one GraphicsPath on 成片 and fills or outlines it as 填充 and 路径 ask. It marks
    ''' curve starts when 角点 is set, then calls 保存 so the path text follows each drawing.
    ''' </summary>
    Private Sub Draw()
        If 曲线库 Is Nothing Then Exit Sub
        Dim g As Graphics = Graphics.FromImage(成片)
        g.Clear(Color.White)
        Dim allPaths As GraphicsPath = New GraphicsPath()

        ' 多个封闭曲线（灰度图下的各个分区，用面积大小排序）
        For j = 0 To 曲线库.Count - 1
            ' 一个封闭曲线（轮廓线和洞）
            Dim fig As ArrayList = CType(曲线库(j), ArrayList)
            Dim contourPath As GraphicsPath = Nothing
            Dim holePath As GraphicsPath = Nothing
            Dim currentPath As GraphicsPath = Nothing

            ' Index 0 of each figure becomes the outline path; each later item gets a fresh path
            ' that is appended to the outline.
            For i = 0 To fig.Count - 1
                ' 生成轮廓线和洞
                If i = 0 Then
                    ' 一定先生成轮廓线
                    contourPath = New GraphicsPath()
                    currentPath = contourPath
                Else
                    ' 然后生成洞
                    holePath = New GraphicsPath()
                    currentPath = holePath
                End If

                ' 一条曲线（轮廓线和洞的曲线）
                Dim p As CsPotrace.Potrace.Curve() = CType(fig(i), CsPotrace.Potrace.Curve())

                ' 先判断图片大小是否需要缩放
                Dim scale As Single = 1.0

                ' Draw is only reached in vector mode, so 缩放 is always used here; with 缩放 2 a
                ' point at (10.5, 3) is drawn at (21, 6).
                If 矢量 Then
                    scale = Me.缩放
                End If

                ' 形成轮廓或洞
                For pp = 0 To p.Length - 1
                    ' Raised once per curve segment, so large images send many prompts.
                    RaiseEvent 返回提示("正在矢量绘制，已完成：" & j + 1 & "/" & 曲线库.Count & "|" _
                                   & i + 1 & " /" & fig.Count & "|" _
                                   & pp + 1 & "/" & p.Length)

                    ' Bezier segments run from A to B through both control points; every other
                    ' kind is drawn as a straight line from A to B.
                    If p(pp).Kind = CsPotrace.Potrace.CurveKind.Bezier Then
                        currentPath.AddBezier(
                                       CSng(p(pp).A.X) * scale, CSng(p(pp).A.Y) * scale,
                                       CSng(p(pp).ControlPointA.X) * scale, CSng(p(pp).ControlPointA.Y) * scale,
                                       CSng(p(pp).ControlPointB.X) * scale, CSng(p(pp).ControlPointB.Y) * scale,
                                       CSng(p(pp).B.X) * scale, CSng(p(pp).B.Y) * scale)
                    Else
                        currentPath.AddLine(CSng(p(pp).A.X) * scale, CSng(p(pp).A.Y) * scale, CSng(p(pp).B.X) * scale, CSng(p(pp).B.Y) * scale)
                    End If
                Next

                ' 将洞与轮廓合并为封闭曲线
                If i > 0 Then
                    ' False keeps the hole as its own figure instead of joining it to the
                    ' outline's last point. With GraphicsPath's default alternate fill mode the
                    ' overlap stays unfilled, which cuts the hole out.
                    contourPath.AddPath(holePath, False)
                End If
            Next

            ' 将各个分区合并
            allPaths.AddPath(contourPath, False)
        Next
        RaiseEvent 返回提示("矢量绘制已完成，正在进行图片合成")
        ' Fill comes first, so the red outline and the yellow corner marks stay on top.
        If 填充 Then g.FillPath(Brushes.Blue, allPaths)
        If 路径 Then g.DrawPath(Pens.Red, allPaths)
        If 角点 Then Call showPoints()

        保存()

    End Sub

    ''' <summary>
    ''' Marks the start point A of every curve segment with a 3 by 3 yellow square centred on it.
    ''' For A at (10, 4) and scale 1, the square spans 8.5 to 11.5 across and 2.5 to 5.5 down.
    ''' </summary>
    Private Sub showPoints()
        If 曲线库 Is Nothing Then Exit Sub
        Dim g As Graphics = Graphics.FromImage(成片)

        ' 多个封闭曲线（灰度图下的各个分区，用面积大小排序）
        For j = 0 To 曲线库.Count - 1
            ' 一个封闭曲线（轮廓线和洞）
            Dim fig As ArrayList = CType(曲线库(j), ArrayList)

            ' 轮廓和洞
            For i = 0 To fig.Count - 1
                ' 一条曲线（轮廓线和洞的曲线）
                Dim p As CsPotrace.Potrace.Curve() = CType(fig(i), CsPotrace.Potrace.Curve())
                Dim scale As Single = 1.0

                If 矢量 Then
                    scale = Me.缩放
                End If

                For pp = 0 To p.Length - 1
                    g.FillRectangle(Brushes.Yellow, CSng(p(pp).A.X * scale - 1.5), CSng(p(pp).A.Y * scale - 1.5), 3, 3)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds path text straight from a traced figure list without the SVG round trip. In each
    ''' figure the first curve array becomes the outline via GetContourPath, and later arrays become
    ''' holes via GetHolePath.
    ''' </summary>
    Public Shared Function Export2Path(ByVal Fig As System.Collections.ArrayList, ByVal Width As Integer, ByVal Height As Integer) As String
        Dim sb As New StringBuilder

        For Each figItem As ArrayList In Fig
            Dim firstContour As Boolean = True

            For cc As Integer = 0 To figItem.Count - 1
                Dim p As CsPotrace.Potrace.Curve() = CType(figItem(cc), CsPotrace.Potrace.Curve())
                Dim pathstr As String

                If firstContour Then
                    firstContour = False
                    pathstr = GetContourPath(p)
                Else
                    pathstr = GetHolePath(p)
                End If

                ' Arrays within a figure are separated by line breaks, but a figure's last array
                ' is followed directly by the next figure's M.
                If cc = figItem.Count - 1 Then
                    sb.Append(pathstr)
                Else
                    sb.AppendLine(pathstr)
                End If
            Next
        Next
        sb.Replace("'", """")

        Return sb.ToString()
    End Function


    ''' <summary>
    ''' Writes one closed subpath: M at the first segment's A, then per segment C with both control
    ''' points and end B, or L to B, and Z after the last. Values have one decimal in en-US form, so
    ''' A at (12.34, 7) gives M12.3 7.0.
    ''' </summary>
    Private Shared Function GetContourPath(ByVal Curves() As CsPotrace.Potrace.Curve) As String
        Dim sb As New StringBuilder

        For i As Integer = 0 To Curves.Length - 1
            Dim curve As CsPotrace.Potrace.Curve = Curves(i)

            If i = 0 Then
                sb.AppendLine("M" & curve.A.X.ToString("0.0", enUsCulture) & " " & curve.A.Y.ToString("0.0", enUsCulture))
            End If

            If curve.Kind = CsPotrace.Potrace.CurveKind.Bezier Then
                sb.Append("C" & curve.ControlPointA.X.ToString("0.0", enUsCulture) & " " & curve.ControlPointA.Y.ToString("0.0", enUsCulture) & " " & curve.ControlPointB.X.ToString("0.0", enUsCulture) & " " & curve.ControlPointB.Y.ToString("0.0", enUsCulture) & " " & curve.B.X.ToString("0.0", enUsCulture) & " " & curve.B.Y.ToString("0.0", enUsCulture))
            End If

            If curve.Kind = CsPotrace.Potrace.CurveKind.Line Then
                sb.Append("L" & curve.B.X.ToString("0.0", enUsCulture) & " " & curve.B.Y.ToString("0.0", enUsCulture))
            End If

            If i = Curves.Length - 1 Then
                sb.Append("Z")
            End If
        Next

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Writes the curves backwards: it starts at the last segment's B, and each segment runs to its
    ''' A with its control points swapped. For segments P to Q and Q to R it writes M at R, then Q,
    ''' then P, then Z, reversing the direction the tracer gave.
    ''' </summary>
    Private Shared Function GetHolePath(ByVal Curves() As CsPotrace.Potrace.Curve) As String
        Dim sb As New StringBuilder

        For i As Integer = Curves.Length - 1 To 0 Step -1

            Dim curve As CsPotrace.Potrace.Curve = Curves(i)

            If i = Curves.Length - 1 Then
                sb.AppendLine("M" & curve.B.X.ToString("0.0", enUsCulture) & " " & curve.B.Y.ToString("0.0", enUsCulture))
            End If

            If curve.Kind = CsPotrace.Potrace.CurveKind.Bezier Then
                sb.Append("C" & curve.ControlPointB.X.ToString("0.0", enUsCulture) & " " & curve.ControlPointB.Y.ToString("0.0", enUsCulture) & " " & curve.ControlPointA.X.ToString("0.0", enUsCulture) & " " & curve.ControlPointA.Y.ToString("0.0", enUsCulture) & " " & curve.A.X.ToString("0.0", enUsCulture) & " " & curve.A.Y.ToString("0.0", enUsCulture))
            End If

            If curve.Kind = CsPotrace.Potrace.CurveKind.Line Then
                sb.Append("L" & curve.A.X.ToString("0.0", enUsCulture) & " " & curve.A.Y.ToString("0.0", enUsCulture))
            End If

            If i = 0 Then
                sb.Append("Z")
            End If
        Next

        Return sb.ToString()
    End Function

#End Region
End Class
End Namespace
