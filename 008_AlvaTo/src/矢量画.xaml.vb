' Lets the user draw and edit one vector shape, described by the RalnoLio 矢量 object S, with three
' point handles (起点, 中点, 终点) and a move handle 锚点. Mouse moves and handle drags change the
' handles' canvas positions. 图形绘制 copies those positions into S.点阵(0), draws the type's path into
' 园 from WPF path markup, writes the point string S.矢量 and applies S's style through 设置线形. 图形载入
' runs the other way, placing the handles from a stored S before drawing. 操作 acts as a small state
' machine: 建立 while the first drag follows the mouse, 选择 after the first click for the three-point
' types, and 载入 after loading, which both canvas mouse handlers ignore. Finished and loaded shapes
' are reported through 返回指令, and switching 置顶 off hides the handles and stops the control from
' receiving mouse input.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports System.Windows.Media

Public Class 矢量画
    ''' <summary>
    ''' Listeners get the shape number, a status and the whole shape object. 修改 is raised when a
    ''' shape is finished or a 螺旋弧 is redrawn. 载入 is raised when certain types are loaded, on a 放置
    ''' click, and by 图形绘制 for types it has no drawing branch for.
    ''' </summary>
    Public Delegate Sub 返回指令EventHandler(ByVal 编号 As Long, ByVal 命令 As RalnoLio.模板.矢量.状态, ByVal S As RalnoLio.模板.矢量)
    Public Event 返回指令 As 返回指令EventHandler
    Private _S As New RalnoLio.模板.矢量
    ''' <summary>
    ''' Assigning a new shape only swaps the reference and writes a trace line; nothing is redrawn
    ''' until 图形载入 or 图形绘制 runs.
    ''' </summary>
    Public Property S As RalnoLio.模板.矢量
        Set(value As RalnoLio.模板.矢量)
            Trace.WriteLine("设置SSSSSSSSSSSSSSSSSSSSSSSSSSSSSS")
            _S = value
        End Set
        Get
            Return _S
        End Get
    End Property
    ''' <summary>
    ''' The value is kept on the shape itself, so it travels with S. Turning it on shows all four
    ''' handles and enables hit testing. Turning it off hides them and disables hit testing for the
    ''' whole control, which also stops the canvas mouse handlers and handle drags from firing.
    ''' </summary>
    Public Property 置顶 As Boolean
        Get
            Return S.置顶
        End Get
        Set(value As Boolean)
            S.置顶 = value
            If value Then
                起点.Visibility = Visibility.Visible
                中点.Visibility = Visibility.Visible
                终点.Visibility = Visibility.Visible
                锚点.Visibility = Visibility.Visible
                Me.IsHitTestVisible = True
            Else
                起点.Visibility = Visibility.Hidden
                中点.Visibility = Visibility.Hidden
                终点.Visibility = Visibility.Hidden
                锚点.Visibility = Visibility.Hidden
                Me.IsHitTestVisible = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' A new control starts in 建立, where mouse moves drag the free handles after the cursor. 图形载入
    ''' switches this to 载入, which neither mouse handler acts on.
    ''' </summary>
    Public Property 操作 As RalnoLio.模板.矢量.状态 = RalnoLio.模板.矢量.状态.建立
    ''' <summary>
    ''' Draws a circle of radius 半径 centred on 点一 as an arc through three points: both ends of a
    ''' horizontal diameter and a point 0.1 below the left end. For 点一 (100,100) and 半径 20 the
    ''' points are (80,100), (120,100) and (80,100.1), which gives the centre (100,100.05). The 0.1
    ''' gap keeps the arc's start and end apart, so the path covers nearly the whole circle instead
    ''' of running from a point to itself.
    ''' </summary>
    Public Sub 单点画圆(ByVal 点一 As Point, Optional ByVal 半径 As Single = 20)
        三点画弧(New Point(点一.X - 半径, 点一.Y), New Point(点一.X + 半径, 点一.Y), New Point(点一.X - 半径, 点一.Y + 0.1), True)
    End Sub
    '俯仰角度
    Public Sub 三点画弧(ByVal px1 As Point, ByVal px2 As Point, ByVal px3 As Point, Optional ByVal 左上 As Boolean = False)
        ' Finds the circle through px1, px2 and px3, then draws the arc from px1 to px3 that
        ' passes through px2. D, e, f and a, b, c form the two perpendicular-bisector equations
        ' D·X + e·Y = f and a·X + b·Y = c, which are solved below by Cramer's rule; collinear
        ' points make both denominators zero. Example: (0,0), (2,0), (0,2) give D=4, e=0, f=4,
        ' a=-4, b=4, c=0, so the centre is (1,1) and R is √2.
        Dim x1, y1, x2, y2, x3, y3, D As Single
        Dim T As Point = New Point
        x1 = px1.X
        y1 = px1.Y
        x2 = px2.X
        y2 = px2.Y
        x3 = px3.X
        y3 = px3.Y
        D = 2 * (x2 - x1)
        Dim e = 2 * (y2 - y1)
        Dim f As Single = x2 * x2 - x1 * x1 + y2 * y2 - y1 * y1
        Dim a = 2 * (x3 - x2)
        Dim b = 2 * (y3 - y2)
        Dim c = x3 * x3 - x2 * x2 + y3 * y3 - y2 * y2
        '求圆心
        T.X = (f * b - c * e) / (D * b - a * e)
        T.Y = (a * f - c * D) / (a * e - b * D)

        ' 求半径
        Dim R As Single = Math.Sqrt((T.X - x1) * (T.X - x1) + (T.Y - y1) * (T.Y - y1))

        ' The inscribed angle at px2 decides which of the two arcs between px1 and px3 is drawn.
        ' In the example it is 45°, and 左右两侧 turns that into the flags "1 1": a large clockwise
        ' arc that runs through (2,0).
        Dim a_用 As Double = 三点求角(px2, px1, px3)
        Dim 顺逆用 As String = 左右两侧(T, a_用, px1, px3)

        ' The markup moves to px1, then adds an elliptical arc with both radii R, no rotation, the
        ' large-arc and sweep flags, ending at px3.
        Dim Str As String = "M " & px1.X & "," & px1.Y & "A" & R & "," & R &
" 0 " & 顺逆用 & " " & px3.X & "," & px3.Y

        园.Data = Geometry.Parse(Str)
        ' A 螺旋弧 keeps its move handle on the start handle; every other type puts it at the average
        ' of the three points.
        Select Case S.类型
            Case RalnoLio.模板.矢量.图形.螺旋弧
                Canvas.SetLeft(锚点, Canvas.GetLeft(起点))
                Canvas.SetTop(锚点, Canvas.GetTop(起点))
            Case Else
                定位锚点(New Point() {px1, px2, px3})
        End Select
    End Sub
    '俯仰角度
    Public Sub 两点箭头(ByVal 点一 As Point, ByVal 点二 As Point, Optional ByVal arrowAngle As Double = Math.PI / 12, Optional ByVal arrowLength As Double = 20)
        ' Atan only returns angles between -90° and 90°, so the sign chosen below restores which
        ' way the line runs along X. When the points share X the ratio is infinite and Atan gives
        ' ±90°; coinciding points give NaN.
        Dim angle = Math.Atan((点二.Y - 点一.Y) / (点二.X - 点一.X))
        Dim arrowAngle1 = angle - arrowAngle
        Dim arrowAngle2 = angle + arrowAngle

        ' The value is -1 when 点二 lies right of or level with 点一, which lays both barbs back from
        ' the tip towards 点一, each arrowAngle off the shaft. Example: (0,0) to (100,0) with the
        ' defaults gives barbs near (80.7, 5.2) and (80.7, -5.2).
        Dim direction = If(点二.X >= 点一.X, -1, 1)
        Dim arrowX1 = 点二.X + direction * arrowLength * Math.Cos(arrowAngle1)
        Dim arrowY1 = 点二.Y + direction * arrowLength * Math.Sin(arrowAngle1)
        Dim arrowX2 = 点二.X + direction * arrowLength * Math.Cos(arrowAngle2)
        Dim arrowY2 = 点二.Y + direction * arrowLength * Math.Sin(arrowAngle2)

        Dim px1 = New Point(arrowX1, arrowY1)
        Dim px2 = New Point(arrowX2, arrowY2)

        ' The path is the shaft from 点一 to the tip, then around the head through both barbs and
        ' back to the tip.
        Dim Str As String = "M " & 点一.X & "," & 点一.Y &
"L" & 点二.X & "," & 点二.Y &
"L" & px1.X & "," & px1.Y &
"L" & px2.X & "," & px2.Y &
"L" & 点二.X & "," & 点二.Y
        定位锚点(New Point() {点一, 点二})

        园.Data = Geometry.Parse(Str)
    End Sub
    ''' <summary>
    ''' Draws a leader line. An arrowhead sits at 点二, pointing away from 点一, using the same barb
    ''' maths as 两点箭头. A line runs from 点二 back to 点一, then a horizontal tail goes from 点一 to 终点's X
    ''' at 点一's height, so 终点.Y is never used.
    ''' </summary>
    Public Sub 三点指示(ByVal 点一 As Point, ByVal 点二 As Point, ByVal 终点 As Point, Optional ByVal arrowAngle As Double = Math.PI / 12, Optional ByVal arrowLength As Double = 20)
        Dim angle = Math.Atan((点二.Y - 点一.Y) / (点二.X - 点一.X))
        Dim arrowAngle1 = angle - arrowAngle
        Dim arrowAngle2 = angle + arrowAngle

        Dim direction = If(点二.X >= 点一.X, -1, 1)
        Dim arrowX1 = 点二.X + direction * arrowLength * Math.Cos(arrowAngle1)
        Dim arrowY1 = 点二.Y + direction * arrowLength * Math.Sin(arrowAngle1)
        Dim arrowX2 = 点二.X + direction * arrowLength * Math.Cos(arrowAngle2)
        Dim arrowY2 = 点二.Y + direction * arrowLength * Math.Sin(arrowAngle2)

        Dim px1 = New Point(arrowX1, arrowY1)
        Dim px2 = New Point(arrowX2, arrowY2)


        Dim Str As String = "M " & 点二.X & "," & 点二.Y &
"L" & px1.X & "," & px1.Y &
"L" & px2.X & "," & px2.Y &
"L" & 点二.X & "," & 点二.Y &
"L" & 点一.X & "," & 点一.Y &
"L" & 终点.X & "," & 点一.Y
        定位锚点(New Point() {点一, 点二})

        园.Data = Geometry.Parse(Str)
    End Sub
    Public Sub 两点画线(ByVal 点一 As Point, ByVal 点二 As Point)
        Dim Str As String = "M " & 点一.X & "," & 点一.Y &
"L" & 点二.X & "," & 点二.Y
        定位锚点(New Point() {点一, 点二})

        园.Data = Geometry.Parse(Str)
    End Sub
    ''' <summary>
    ''' Draws an axis-aligned rectangle with 点一 and 点二 as opposite corners; Z closes the outline.
    ''' </summary>
    Public Sub 两点画矩(ByVal 点一 As Point, ByVal 点二 As Point)
        Dim Str As String = "M " & 点一.X & "," & 点一.Y &
          "L" & 点二.X & "," & 点一.Y &
          "L" & 点二.X & "," & 点二.Y &
"L" & 点一.X & "," & 点二.Y & "Z"
        定位锚点(New Point() {点一, 点二})
        园.Data = Geometry.Parse(Str)
    End Sub
    ''' <summary>
    ''' Draws a circle through 点一 and 点二 whose centre lies 0.05 below 点一's height, because the third
    ''' point is 点一 moved down 0.1. For example, (0,0) and (10,0) give the centre (5,0.05) and a
    ''' radius just over 5. When 点二 shares 点一's X, the three points are collinear and no centre can
    ''' be solved.
    ''' </summary>
    Public Sub 两点画圆(ByVal 点一 As Point, ByVal 点二 As Point)
        三点画弧(点一, 点二, New Point(点一.X, 点一.Y + 0.1))
    End Sub


    ''' <summary>
    ''' Draws the arms 点一–顶点–点二 and labels them with the angle at 顶点, rounded by CInt and stored in
    ''' S.文本. The label sits halfway between 顶点 and the midpoint of the arm ends, raised by 23.
    ''' Example: 顶点 (0,0), 点一 (10,0), 点二 (0,10) give 90° and a label at (2.5, -20.5).
    ''' </summary>
    Public Sub 三点画角(ByVal 顶点 As Point, ByVal 点一 As Point, ByVal 点二 As Point)
        Dim Str As String = "M " & 点一.X & "," & 点一.Y &
 "L" & 顶点.X & "," & 顶点.Y &
    "L" & 点二.X & "," & 点二.Y
        Dim P As New Point(点一.X / 2 + 点二.X / 2, 点一.Y / 2 + 点二.Y / 2)
        ' An error in positioning, angle or parsing is only traced, and 园 keeps its previous
        ' geometry.
        Try
            定位锚点(New Point() {点一, 点二, 顶点})
            Canvas.SetLeft(角度, 顶点.X / 2 + P.X / 2)
            Canvas.SetTop(角度, 顶点.Y / 2 + P.Y / 2 - 23)
            S.文本 = CInt(三点求角(顶点, 点一, 点二))
            角度.Tag = S.文本
            角度.FontSize = 45
            园.Data = Geometry.Parse(Str)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' Draws from 点一 to 顶点 and on to the point that 坐标.镜像 returns for 顶点, 点二 and 点一. The move
    ''' handle is not repositioned here.
    ''' </summary>
    Public Sub 三点方向(ByVal 顶点 As Point, ByVal 点一 As Point, ByVal 点二 As Point)
        Dim P As Point = CyvoTo.数据.坐标.镜像(顶点, 点二, 点一)

        Dim Str As String = "M " & 点一.X & "," & 点一.Y &
"L" & 顶点.X & "," & 顶点.Y &
"L" & P.X & "," & P.Y
        Try
            园.Data = Geometry.Parse(Str)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Places the move handle at the average of the given points; for example, (0,0), (10,0) and
    ''' (5,9) give (5,3). Every caller here passes two or three points.
    ''' </summary>
    Private Sub 定位锚点(ByVal points() As Point)
        Dim X As Single = 0
        Dim Y As Single = 0
        For Each po In points
            X += po.X
            Y += po.Y
        Next
        Dim COUNT = points.Length
        Dim 中心点 As New Point(X / COUNT, Y / COUNT)
        Canvas.SetLeft(锚点, 中心点.X)
        Canvas.SetTop(锚点, 中心点.Y)
    End Sub

    ''' <summary>
    ''' Returns the angle in degrees at 圆心 between the rays to 点一 and 点二, from Acos of their dot
    ''' product divided by the product of their lengths. The result lies between 0 and 180 and does
    ''' not depend on the order of the rays. For example, (0,0), (1,0), (0,1) give a cosine of 0 and
    ''' 90°.
    ''' </summary>
    Public Function 三点求角(ByVal 圆心 As Point, ByVal 点一 As Point, ByVal 点二 As Point) As Double
        Try
            ' A point equal to the centre would have zero length, so 0 is returned at once.
            If 圆心.Equals(点二) Or 圆心.Equals(点一) Then Return 0
            Dim bx As Double = 点一.X - 圆心.X
            Dim by As Double = 点一.Y - 圆心.Y
            Dim cx As Double = 点二.X - 圆心.X
            Dim cy As Double = 点二.Y - 圆心.Y

            Dim numerator As Double = bx * cx + by * cy
            Dim denominator As Double = Math.Sqrt(bx * bx + by * by) * Math.Sqrt(cx * cx + cy * cy)
            Return Math.Acos(numerator / denominator) * 180 / 3.1415926535897
        Catch ex As Exception
            Return 0
        End Try

    End Function
    Public Function 左右两侧(ByVal 圆心 As Point, ByVal 角度 As Double, ByVal 点一 As Point, ByVal 点二 As Point) As String
        ' The flags are returned as one string, "largeArc sweep". For a sloped chord the choice depends
        ' on which way the chord runs vertically, on whether the center is right of the chord midpoint,
        ' and on whether the angle is at least 90°. A level chord uses the center's side of it instead.
        If 点一.Y > 点二.Y Then
            ' The large-arc flag is 1 exactly when the angle is under 90°, because an inscribed
            ' angle below 90° means the middle point lies on the major arc.
            Return IIf(圆心.X > (点一.X + 点二.X) / 2, IIf(角度 >= 90, "0 1", "1 0"), IIf(角度 >= 90, "0 0", "1 1"))
        ElseIf 点一.Y < 点二.Y Then
            ' This branch keeps the large-arc flag of the branch above but flips the sweep flag.
            ' In the 三点画弧 example, centre (1,1) lies right of the chord (0,0)–(0,2) and the angle
            ' is 45°, so the result is "1 1".
            Return IIf(圆心.X > (点一.X + 点二.X) / 2, IIf(角度 >= 90, "0 0", "1 1"), IIf(角度 >= 90, "0 1", "1 0"))
        Else
            ' The product is positive when the centre lies below a chord drawn rightward, or above
            ' a chord drawn leftward, since Y grows downward.
            Return IIf((点二.X - 点一.X) * (圆心.Y - 点一.Y) > 0, IIf(角度 >= 90, "0 1", "1 0"), IIf(角度 >= 90, "0 0", "1 1"))
        End If
    End Function

    ''' <summary>
    ''' Moves the dragged point handle by the drag delta; 图形绘制 then re-reads every handle position
    ''' into S and redraws.
    ''' </summary>
    Private Sub 起点_DragDelta(sender As Object, e As Primitives.DragDeltaEventArgs)
        Dim thumb = TryCast(e.Source, UIElement)
        Canvas.SetLeft(thumb, Canvas.GetLeft(thumb) + e.HorizontalChange)
        Canvas.SetTop(thumb, Canvas.GetTop(thumb) + e.VerticalChange)
        图形绘制()
    End Sub

    Private Sub 中点_DragDelta(sender As Object, e As Primitives.DragDeltaEventArgs)
        Dim thumb = TryCast(e.Source, UIElement)
        Canvas.SetLeft(thumb, Canvas.GetLeft(thumb) + e.HorizontalChange)
        Canvas.SetTop(thumb, Canvas.GetTop(thumb) + e.VerticalChange)
        图形绘制()
    End Sub

    Private Sub 终点_DragDelta(sender As Object, e As Primitives.DragDeltaEventArgs)
        Dim thumb = TryCast(e.Source, UIElement)
        Canvas.SetLeft(thumb, Canvas.GetLeft(thumb) + e.HorizontalChange)
        Canvas.SetTop(thumb, Canvas.GetTop(thumb) + e.VerticalChange)
        图形绘制()
    End Sub

    ''' <summary>
    ''' Shifts the move handle and all three point handles by the same delta, which moves the shape
    ''' without changing its form.
    ''' </summary>
    Private Sub 锚点_DragDelta(sender As Object, e As Primitives.DragDeltaEventArgs)
        Dim thumb = TryCast(e.Source, UIElement)
        Canvas.SetLeft(thumb, Canvas.GetLeft(thumb) + e.HorizontalChange)
        Canvas.SetTop(thumb, Canvas.GetTop(thumb) + e.VerticalChange)
        Canvas.SetLeft(起点, Canvas.GetLeft(起点) + e.HorizontalChange)
        Canvas.SetTop(起点, Canvas.GetTop(起点) + e.VerticalChange)
        Canvas.SetLeft(中点, Canvas.GetLeft(中点) + e.HorizontalChange)
        Canvas.SetTop(中点, Canvas.GetTop(中点) + e.VerticalChange)
        Canvas.SetLeft(终点, Canvas.GetLeft(终点) + e.HorizontalChange)
        Canvas.SetTop(终点, Canvas.GetTop(终点) + e.VerticalChange)
        ' A 螺旋弧 only updates its start point, rounded to whole units, and redraws its circle from
        ' the stored radius. Every other type goes through 图形绘制.
        Select Case S.类型
            Case RalnoLio.模板.矢量.图形.螺旋弧
                S.点阵.First.起点 = New Point(CInt(Canvas.GetLeft(起点)), CInt(Canvas.GetTop(起点)))

                单点画圆(S.点阵.First.起点, S.半径)
                S.矢量 = S.点阵.First.起点.ToString
            Case Else
                图形绘制()
        End Select
    End Sub

    Private Sub 角度_DragDelta(sender As Object, e As Primitives.DragDeltaEventArgs)

    End Sub
    ''' <summary>
    ''' Rebuilds the shape from the live handle positions. It creates point 0 of S.点阵 if missing,
    ''' reads the three handles into it, runs the type's drawing, rewrites S.矢量 as the
    ''' space-separated points that type uses, and finishes with 设置线形. Any exception is traced and
    ''' skips the remaining steps, styling included.
    ''' </summary>
    Public Sub 图形绘制()
        锚点.Margin = New Thickness(-5)
        文.Visibility = Visibility.Hidden
        If S.点阵.Count <= 0 Then
            S.点阵.Add(New RalnoLio.模板.矢量.三点)
        End If
        Try

            ' CInt rounds each coordinate, so positions stored by this path are whole numbers.
            S.点阵(0).起点 = New Point(CInt(Canvas.GetLeft(起点)), CInt(Canvas.GetTop(起点)))
            S.点阵(0).中点 = New Point(CInt(Canvas.GetLeft(中点)), CInt(Canvas.GetTop(中点)))
            S.点阵(0).终点 = New Point(CInt(Canvas.GetLeft(终点)), CInt(Canvas.GetTop(终点)))
            Trace.WriteLine(Newtonsoft.Json.JsonConvert.SerializeObject(S))
            Select Case S.类型
                Case RalnoLio.模板.矢量.图形.俯仰弧
                    终点.Visibility = Visibility.Visible
                    三点画弧(S.点阵.First.起点, S.点阵(0).中点, S.点阵(0).终点)
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.中点.ToString & " " & S.点阵.First.终点.ToString
                Case RalnoLio.模板.矢量.图形.两点圆
                    终点.Visibility = Visibility.Hidden
                    两点画圆(S.点阵.First.起点, S.点阵.First.中点)
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.中点.ToString
                ' No geometry is drawn here: the 螺旋弧 circle is drawn by 设置线形 at the end, from 起点
                ' and S.半径. All four handles are hidden straight away.
                Case RalnoLio.模板.矢量.图形.螺旋弧
                    终点.Visibility = Visibility.Hidden
                    S.矢量 = S.点阵.First.起点.ToString
                    关键点(False)
                    RaiseEvent 返回指令(S.编号, RalnoLio.模板.矢量.状态.修改, S)
                Case RalnoLio.模板.矢量.图形.两点线
                    中点.Visibility = Visibility.Hidden
                    两点画线(S.点阵.First.起点, S.点阵.First.终点)
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.终点.ToString
                Case RalnoLio.模板.矢量.图形.两点矩
                    中点.Visibility = Visibility.Hidden
                    两点画矩(S.点阵.First.起点, S.点阵.First.终点)
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.终点.ToString
                Case RalnoLio.模板.矢量.图形.点三角
                    三点画角(S.点阵.First.中点, S.点阵.First.起点, S.点阵.First.终点)
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.中点.ToString & " " & S.点阵.First.终点.ToString
                Case RalnoLio.模板.矢量.图形.矢量箭头
                    三点方向(S.点阵.First.中点, S.点阵.First.起点, S.点阵.First.终点)
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.中点.ToString & " " & S.点阵.First.终点.ToString
                Case RalnoLio.模板.矢量.图形.两点箭头
                    两点箭头(S.点阵.First.起点, S.点阵.First.终点)
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.终点.ToString
                ' 终点 is pinned to 中点's height so the tail stays horizontal. The arrow tip is at 起点
                ' and the elbow at 中点. The label goes 18 to the right of whichever of 中点 and 终点
                ' lies further left, and 字号+10 above them; 中点 X 200 and 终点 X 50 put it at X 68.
                ' Its font size of 32 is replaced by S.字号 when 设置线形 runs.
                Case RalnoLio.模板.矢量.图形.三点直线箭头
                    Canvas.SetTop(终点, Canvas.GetTop(中点))
                    角度.FontSize = 32
                    角度.Tag = S.文本
                    FenmetraControls.ControlAttachProperty.SetFenmetraVisibility(角度, Visibility.Hidden)
                    Canvas.SetLeft(角度, IIf(Canvas.GetLeft(中点) > Canvas.GetLeft(终点), Canvas.GetLeft(终点) + 18, Canvas.GetLeft(中点) + 18))
                    Canvas.SetTop(角度, Canvas.GetTop(终点) - S.字号 - 10)
                    三点指示(S.点阵.First.中点, New Point(Canvas.GetLeft(起点), Canvas.GetTop(起点)),
                             New Point(Canvas.GetLeft(终点), Canvas.GetTop(终点)))
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.中点.ToString & " " & S.点阵.First.终点.ToString
                ' The move handle becomes a frame that starts at 起点 and is sized by the absolute
                ' differences to 终点. 文 is laid over the same rectangle through its margin, so both
                ' always extend right and down from 起点.
                Case RalnoLio.模板.矢量.图形.文本
                    中点.Visibility = Visibility.Hidden
                    Canvas.SetLeft(锚点, Canvas.GetLeft(起点))
                    Canvas.SetTop(锚点, Canvas.GetTop(起点))
                    锚点.Width = Math.Abs(Canvas.GetLeft(终点) - Canvas.GetLeft(起点))
                    锚点.Height = Math.Abs(Canvas.GetTop(终点) - Canvas.GetTop(起点))
                    锚点.Margin = New Thickness(0)
                    文.Width = Math.Abs(Canvas.GetLeft(终点) - Canvas.GetLeft(起点))
                    文.Height = Math.Abs(Canvas.GetTop(终点) - Canvas.GetTop(起点))
                    文.Margin = New Thickness(Canvas.GetLeft(起点), Canvas.GetTop(起点), 0, 0)
                    文.Visibility = Visibility.Visible
                    文.FontFamily = S.字体
                    设置文本()
                ' Types without a branch draw nothing and only report 载入.
                Case Else
                    RaiseEvent 返回指令(S.编号, RalnoLio.模板.矢量.状态.载入, S)


            End Select

            设置线形()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Works the reverse way to 图形绘制. It puts the handles where S.点阵(0) says and draws the stored
    ''' points without rounding. It then applies S.可见, reports some types, styles the path and hides
    ''' all four handles. Setting 操作 to 载入 makes both canvas mouse handlers ignore later clicks and
    ''' moves.
    ''' </summary>
    Public Sub 图形载入()
        锚点.Margin = New Thickness(-5)
        文.Visibility = Visibility.Hidden
        If S.点阵.Count <= 0 Then
            S.点阵.Add(New RalnoLio.模板.矢量.三点)
        End If
        操作 = RalnoLio.模板.矢量.状态.载入
        Try
            Canvas.SetLeft(起点, S.点阵.First.起点.X)
            Canvas.SetLeft(中点, S.点阵.First.中点.X)
            Canvas.SetLeft(终点, S.点阵.First.终点.X)
            Canvas.SetTop(起点, S.点阵.First.起点.Y)
            Canvas.SetTop(中点, S.点阵.First.中点.Y)
            Canvas.SetTop(终点, S.点阵.First.终点.Y)

            ' The inner Try keeps a drawing error from skipping the visibility, reporting and
            ' styling steps that follow.
            Try
            Select Case S.类型
                Case RalnoLio.模板.矢量.图形.俯仰弧
                    终点.Visibility = Visibility.Visible
                    三点画弧(S.点阵.First.起点, S.点阵(0).中点, S.点阵(0).终点)
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.中点.ToString & " " & S.点阵.First.终点.ToString
                Case RalnoLio.模板.矢量.图形.两点圆
                    终点.Visibility = Visibility.Hidden
                    两点画圆(S.点阵.First.起点, S.点阵.First.中点)
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.中点.ToString
                ' Unlike in 图形绘制, the circle is drawn right here from 起点 and S.半径.
                Case RalnoLio.模板.矢量.图形.螺旋弧
                    终点.Visibility = Visibility.Hidden
                    单点画圆(S.点阵.First.起点, S.半径)
                    S.矢量 = S.点阵.First.起点.ToString
                Case RalnoLio.模板.矢量.图形.两点线
                    中点.Visibility = Visibility.Hidden
                    两点画线(S.点阵.First.起点, S.点阵.First.终点)
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.终点.ToString
                Case RalnoLio.模板.矢量.图形.两点矩
                    中点.Visibility = Visibility.Hidden
                    两点画矩(S.点阵.First.起点, S.点阵.First.终点)
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.终点.ToString
                Case RalnoLio.模板.矢量.图形.点三角
                    三点画角(S.点阵.First.中点, S.点阵.First.起点, S.点阵.First.终点)
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.中点.ToString & " " & S.点阵.First.终点.ToString
                Case RalnoLio.模板.矢量.图形.矢量箭头
                    三点方向(S.点阵.First.中点, S.点阵.First.起点, S.点阵.First.终点)
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.中点.ToString & " " & S.点阵.First.终点.ToString
                Case RalnoLio.模板.矢量.图形.两点箭头
                    两点箭头(S.点阵.First.起点, S.点阵.First.终点)
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.终点.ToString
                Case RalnoLio.模板.矢量.图形.三点直线箭头
                    Canvas.SetTop(终点, Canvas.GetTop(中点))
                    角度.FontSize = 32
                    角度.Tag = S.文本
                    FenmetraControls.ControlAttachProperty.SetFenmetraVisibility(角度, Visibility.Hidden)
                    Canvas.SetLeft(角度, IIf(Canvas.GetLeft(中点) > Canvas.GetLeft(终点), Canvas.GetLeft(终点) + 18, Canvas.GetLeft(中点) + 18))
                    Canvas.SetTop(角度, Canvas.GetTop(终点) - S.字号 - 10)
                    三点指示(S.点阵.First.中点, New Point(Canvas.GetLeft(起点), Canvas.GetTop(起点)),
                             New Point(Canvas.GetLeft(终点), Canvas.GetTop(终点)))
                    S.矢量 = S.点阵.First.起点.ToString & " " & S.点阵.First.中点.ToString & " " & S.点阵.First.终点.ToString
                Case RalnoLio.模板.矢量.图形.文本
                    中点.Visibility = Visibility.Hidden
                    Canvas.SetLeft(锚点, Canvas.GetLeft(起点))
                    Canvas.SetTop(锚点, Canvas.GetTop(起点))
                    锚点.Width = Math.Abs(Canvas.GetLeft(终点) - Canvas.GetLeft(起点))
                    锚点.Height = Math.Abs(Canvas.GetTop(终点) - Canvas.GetTop(起点))
                    锚点.Margin = New Thickness(0)
                    文.Width = Math.Abs(Canvas.GetLeft(终点) - Canvas.GetLeft(起点))
                    文.Height = Math.Abs(Canvas.GetTop(终点) - Canvas.GetTop(起点))
                    文.Margin = New Thickness(Canvas.GetLeft(起点), Canvas.GetTop(起点), 0, 0)
                    文.Visibility = Visibility.Visible
                    文.FontFamily = S.字体
                    设置文本()


            End Select
            Catch ex As Exception
                Trace.WriteLine(ex.ToString)
            End Try


            Me.Visibility = S.可见
            ' 俯仰弧 and 矢量箭头 report 载入, while 螺旋弧, 点三角 and 三点直线箭头 report 修改. Each of these types
            ' also has 置顶 switched off. 文本 and the other types raise nothing and keep their 置顶
            ' value, although 关键点(False) below still hides their handles.
            Select Case S.类型
                Case RalnoLio.模板.矢量.图形.俯仰弧, RalnoLio.模板.矢量.图形.矢量箭头
                    置顶 = False
                    RaiseEvent 返回指令(S.编号, RalnoLio.模板.矢量.状态.载入, S)
                Case RalnoLio.模板.矢量.图形.螺旋弧, RalnoLio.模板.矢量.图形.点三角
                    置顶 = False
                    RaiseEvent 返回指令(S.编号, RalnoLio.模板.矢量.状态.修改, S)
                Case RalnoLio.模板.矢量.图形.三点直线箭头
                    置顶 = False
                    RaiseEvent 返回指令(S.编号, RalnoLio.模板.矢量.状态.修改, S)
                Case RalnoLio.模板.矢量.图形.文本

            End Select


            设置线形()
            关键点(False)

        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' Pushes S's text settings to whatever shows the text. 文本 fills 文. 三点直线箭头 places and styles
    ''' the 角度 label the same way 图形绘制 does. Every other type only sets the label's Tag. 文's font
    ''' settings are updated in every case.
    ''' </summary>
    Public Sub 设置文本()
        Select Case S.类型
            Case RalnoLio.模板.矢量.图形.文本
                文.Text = S.文本
                角度.Visibility = Visibility.Hidden
            Case RalnoLio.模板.矢量.图形.三点直线箭头
                Canvas.SetLeft(角度, IIf(Canvas.GetLeft(中点) > Canvas.GetLeft(终点), Canvas.GetLeft(终点) + 18, Canvas.GetLeft(中点) + 18))
                Canvas.SetTop(角度, Canvas.GetTop(终点) - S.字号 - 10)
                角度.FontSize = S.字号
                角度.Foreground = S.字色
                角度.FontFamily = S.字体
            Case Else
                角度.Tag = S.文本
        End Select
        文.FontSize = S.字号
        文.FontFamily = S.字体
        文.Foreground = S.字色
    End Sub

    ''' <summary>
    ''' In 建立 the first release switches to 选择. 文本 and the types not listed are finished at once: 置顶
    ''' goes off and 修改 is raised. 俯仰弧, 点三角, 三点直线箭头 and 矢量箭头 stay live, so the next moves can place
    ''' 终点.
    ''' </summary>
    Private Sub Canvas_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Trace.WriteLine("操作=================" & 操作.ToString)
        Select Case 操作
            Case RalnoLio.模板.矢量.状态.建立
                操作 = RalnoLio.模板.矢量.状态.选择

                Select Case S.类型
                    Case RalnoLio.模板.矢量.图形.文本
                        置顶 = False
                        RaiseEvent 返回指令(S.编号, RalnoLio.模板.矢量.状态.修改, S)
                    Case RalnoLio.模板.矢量.图形.俯仰弧
                    Case RalnoLio.模板.矢量.图形.点三角
                    Case RalnoLio.模板.矢量.图形.三点直线箭头
                    Case RalnoLio.模板.矢量.图形.矢量箭头
                    Case Else
                        置顶 = False
                        RaiseEvent 返回指令(S.编号, RalnoLio.模板.矢量.状态.修改, S)
                End Select
                图形绘制()
            ' A release in 选择 finishes the three-point types, turning 置顶 off; 三点直线箭头 does this
            ' without raising 修改. 操作 itself stays 选择.
            Case RalnoLio.模板.矢量.状态.选择
                Select Case S.类型
                    Case RalnoLio.模板.矢量.图形.俯仰弧, RalnoLio.模板.矢量.图形.点三角, RalnoLio.模板.矢量.图形.矢量箭头
                        置顶 = False
                        RaiseEvent 返回指令(S.编号, RalnoLio.模板.矢量.状态.修改, S)
                    Case RalnoLio.模板.矢量.图形.三点直线箭头
                        置顶 = False
                    Case Else

                End Select
                图形绘制()
            Case RalnoLio.模板.矢量.状态.修改

            Case RalnoLio.模板.矢量.状态.放置
                RaiseEvent 返回指令(S.编号, RalnoLio.模板.矢量.状态.载入, S)
                图形绘制()
        End Select
    End Sub

    Private Sub Canvas_PreviewMouseMove(sender As Object, e As MouseEventArgs)
        Dim mousePos = e.GetPosition(Me)
        ' A start handle placed left of -1000 is moved to the cursor on the first mouse move, in
        ' any state.
        If Canvas.GetLeft(起点) < -1000 Then
            Canvas.SetLeft(起点, mousePos.X)
            Canvas.SetTop(起点, mousePos.Y)
        End If
        Select Case 操作
            ' While creating, the three-point types drag 中点 and 终点 together, so 中点 stays where the
            ' first click lands. 两点圆 drags 中点, its second point, and the remaining types drag 终点.
            Case RalnoLio.模板.矢量.状态.建立
                Select Case S.类型
                    Case RalnoLio.模板.矢量.图形.俯仰弧, RalnoLio.模板.矢量.图形.点三角, RalnoLio.模板.矢量.图形.三点直线箭头, RalnoLio.模板.矢量.图形.矢量箭头
                        Canvas.SetLeft(中点, mousePos.X)
                        Canvas.SetTop(中点, mousePos.Y)
                        Canvas.SetLeft(终点, mousePos.X)
                        Canvas.SetTop(终点, mousePos.Y)
                    Case RalnoLio.模板.矢量.图形.两点圆
                        Canvas.SetLeft(中点, mousePos.X)
                        Canvas.SetTop(中点, mousePos.Y)
                    Case Else
                        Canvas.SetLeft(终点, mousePos.X)
                        Canvas.SetTop(终点, mousePos.Y)
                End Select


                图形绘制()

            Case RalnoLio.模板.矢量.状态.修改

            ' In 选择 only 终点 follows the cursor. For 三点直线箭头 it takes just the X, since 图形绘制 pins 终点
            ' to 中点's height.
            Case RalnoLio.模板.矢量.状态.选择

                Select Case S.类型
                    Case RalnoLio.模板.矢量.图形.俯仰弧, RalnoLio.模板.矢量.图形.点三角, RalnoLio.模板.矢量.图形.矢量箭头
                        Canvas.SetLeft(终点, mousePos.X)
                        Canvas.SetTop(终点, mousePos.Y)
                    Case RalnoLio.模板.矢量.图形.三点直线箭头
                        Canvas.SetLeft(终点, mousePos.X)
                End Select
                图形绘制()

        End Select

    End Sub
    ''' <summary>
    ''' Applies S's style to 园 and the texts, rotating 文 by S.角度 about its centre. It also redraws
    ''' the 螺旋弧 circle and re-places the 三点直线箭头 label as 图形绘制 does.
    ''' </summary>
    Public Sub 设置线形()
        Select Case S.类型
            Case RalnoLio.模板.矢量.图形.螺旋弧
                单点画圆(S.点阵.First.起点, S.半径)
                S.矢量 = S.点阵.First.起点.ToString
            Case RalnoLio.模板.矢量.图形.文本
                文.Text = S.文本
                角度.Visibility = Visibility.Hidden
            Case RalnoLio.模板.矢量.图形.三点直线箭头
                Canvas.SetLeft(角度, IIf(Canvas.GetLeft(中点) > Canvas.GetLeft(终点), Canvas.GetLeft(终点) + 18, Canvas.GetLeft(中点) + 18))
                Canvas.SetTop(角度, Canvas.GetTop(终点) - S.字号 - 10)
                角度.Tag = S.文本
                角度.FontSize = S.字号
                角度.Foreground = S.字色
                角度.FontFamily = S.字体
                文.Visibility = Visibility.Hidden
            Case Else
                角度.Tag = S.文本
                文.Visibility = Visibility.Hidden

        End Select
        园.Stroke = S.线色
        园.StrokeThickness = S.线号
        园.StrokeDashArray = Windows.Media.DoubleCollection.Parse(IIf(S.线形 = RalnoLio.模板.矢量.线型.虚线, "5 5",
                                                     IIf(S.线形 = RalnoLio.模板.矢量.线型.点划线, "5 20 5", "")))
        园.Stroke.Opacity = S.线透 / 100

        园.Fill = S.背色
        园.Fill.Opacity = S.背透 / 100
        文.FontSize = S.字号
        文.FontFamily = S.字体
        文.Foreground = S.字色
        文.RenderTransformOrigin = New Point(0.5, 0.5)
        文.RenderTransform = New RotateTransform(S.角度)
    End Sub
    ''' <summary>
    ''' With 可见 True the three point handles are resized for S.比例, but not made visible. Width and
    ''' height become 10/比例 and the border 1/比例. The margin is minus half the width, so each handle
    ''' centres on its point; 比例 2 gives 5-unit handles with a -2.5 margin. With 可见 False all four
    ''' handles are hidden.
    ''' </summary>
    Public Sub 关键点(Optional ByVal 可见 As Boolean = True)
        If 可见 Then

            起点.BorderThickness = New Thickness(1 / S.比例)
            起点.Width = 10 / S.比例
            起点.Height = 10 / S.比例
            起点.Margin = New Thickness(-5 / S.比例)
            FenmetraControls.ControlAttachProperty.SetCornerRadius(起点, New CornerRadius(0))

            中点.BorderThickness = New Thickness(1 / S.比例)
            中点.Width = 10 / S.比例
            中点.Height = 10 / S.比例
            中点.Margin = New Thickness(-5 / S.比例)
            FenmetraControls.ControlAttachProperty.SetCornerRadius(中点, New CornerRadius(0))

            终点.BorderThickness = New Thickness(1 / S.比例)
            终点.Width = 10 / S.比例
            终点.Height = 10 / S.比例
            终点.Margin = New Thickness(-5 / S.比例)
            FenmetraControls.ControlAttachProperty.SetCornerRadius(终点, New CornerRadius(0))
            Select Case S.类型
                ' For 文本 the move handle becomes a black-bordered frame over the rectangle from 起点
                ' to 终点.
                Case RalnoLio.模板.矢量.图形.文本
                    Canvas.SetLeft(锚点, Canvas.GetLeft(起点))
                    Canvas.SetTop(锚点, Canvas.GetTop(起点))
                    锚点.Width = Math.Abs(Canvas.GetLeft(终点) - Canvas.GetLeft(起点))
                    锚点.Height = Math.Abs(Canvas.GetTop(终点) - Canvas.GetTop(起点))
                    锚点.Margin = New Thickness(0)
                    锚点.BorderBrush = CyvoTo.颜色.黑色笔刷
                ' A 螺旋弧 is handled only through the move handle. The point handles are hidden, and
                ' the 20-unit move handle is centred on 起点 by its -10 margins. Its border ends up
                ' in the line colour.
                Case RalnoLio.模板.矢量.图形.螺旋弧
                    中点.Visibility = Visibility.Hidden
                    起点.Visibility = Visibility.Hidden
                    终点.Visibility = Visibility.Hidden
                    锚点.Width = 20
                    锚点.Height = 20
                    锚点.FontSize = 20
                    锚点.Margin = New Thickness(-10, -10, 0, 0)
                    Canvas.SetLeft(锚点, Canvas.GetLeft(起点))
                    Canvas.SetTop(锚点, Canvas.GetTop(起点))
                    锚点.BorderBrush = S.背色
                    锚点.BorderBrush = S.线色
                    FenmetraControls.ControlAttachProperty.SetCornerRadius(锚点, New CornerRadius(0))
            End Select

        Else
            中点.Visibility = Visibility.Hidden
            锚点.Visibility = Visibility.Hidden
            起点.Visibility = Visibility.Hidden
            终点.Visibility = Visibility.Hidden
        End If


    End Sub
End Class
