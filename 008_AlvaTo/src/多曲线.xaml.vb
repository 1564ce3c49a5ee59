' Holds a chain of curved segments as a list of three-point entries in S.点阵 and lets the user draw
' and reshape them on a Canvas. Left clicks add points, mouse moves preview the next one, and a
' right click ends drawing, turns off the handles and raises 返回指令 with state 载入. 关键点 builds drag
' handles whose names encode handle kind and segment index, and 点_DragDelta decodes those names to
' update the points. 绘制 and 载入 turn the segments into path markup stored in S.矢量 and shown in 园,
' and 矢量转点阵 parses that markup back into existing segments.
Option Strict Off
Option Explicit On

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media
Imports CyvoTo
Imports RalnoLio
Imports FenmetraControls
Partial Public Class 多曲线
    '事件
    Public Event 返回指令(ByVal 编号 As Long, ByVal 命令 As 模板.矢量.状态, ByVal 数据 As 模板.矢量) '返回指令
    ''' <summary>
    ''' Drawing state: 画笔 until the first segment gets its end point, then 画笔2 for later segments;
    ''' 保存 blocks all mouse editing, and a right click sets 载入.
    ''' </summary>
    Property 操作 As 模板.矢量.状态 = 模板.矢量.状态.画笔
    Property S As New 模板.矢量
    ''' <summary>
    ''' Stored on S. Setting it rebuilds or clears the handles, and toggles the anchor and hit
    ''' testing, so editing is possible only while it is True.
    ''' </summary>
    Public Property 置顶 As Boolean
        Get
            Return S.置顶
        End Get
        Set(ByVal vNewValue As Boolean)
            S.置顶 = vNewValue
            If vNewValue Then '置顶
                关键点(True)
                锚点.Visibility = Visibility.Visible
                IsHitTestVisible = True
            Else
                关键点(False)
                锚点.Visibility = Visibility.Collapsed
                IsHitTestVisible = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds a zero-length segment with all three points at the given point.
    ''' </summary>
    Sub 新建(ByVal 点 As Point)
        S.点阵.Add(New 模板.矢量.三点 With {.起点 = 点, .中点 = 点, .终点 = 点})
    End Sub
    '------------鼠标绘制动作-----------------------------
    Private Sub 节点_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Dim P = e.GetPosition(Me)
        If 操作 = 模板.矢量.状态.保存 Then Exit Sub '已牢靠则退出
        ' The first click seeds a degenerate segment, and the next click gives it a real end
        ' point.
        If S.点阵.Count <= 0 Then
            S.点阵.Add(New 模板.矢量.三点 With {.起点 = P, .中点 = P, .终点 = P})
        Else
            ' Only the first segment is finished in place. Its 中点 is the straight midpoint, e.g.
            ' start (0,0) and click (10,20) give (5,10).
            If 操作 = 模板.矢量.状态.画笔 Then
                S.点阵(0).终点 = P
                S.点阵(0).中点 = New Point((S.点阵(0).起点.X + S.点阵(0).终点.X) / 2, (S.点阵(0).起点.Y + S.点阵(0).终点.Y) / 2)
                操作 = 模板.矢量.状态.画笔2
            Else
                ' Later clicks chain a new segment from the last end point, so the joints stay
                ' shared.
                Dim 尾 = S.点阵.Last '生成多段点阵
                Dim 段 = New 模板.矢量.三点 With {.起点 = 尾.终点, .中点 = New Point((P.X + 尾.终点.X) / 2, (P.Y + 尾.终点.Y) / 2), .终点 = P}
                S.点阵.Add(段)
            End If
        End If
        绘制()
    End Sub
    '实时记录鼠标位置 
    Private Sub 节点_PreviewMouseMove(sender As Object, e As MouseEventArgs)
        ' Builds the same markup as 绘制, with a straight "L" line to the pointer as a live preview;
        ' nothing is saved to S.矢量.
        If 操作 = 模板.矢量.状态.保存 Then Exit Sub '已牢靠则退出
        Dim P = e.GetPosition(Me)
        If S.点阵.Count <= 0 Then
            S.点阵.Add(New 模板.矢量.三点 With {.起点 = P, .中点 = P, .终点 = P})
        End If '没有点则添加
        Dim 矢量 = ""
        For i = 0 To S.点阵.Count - 1
            If i = 0 Then
                矢量 = "M" & S.点阵(i).起点.ToString & "C " & S.点阵(i).ToString
            Else
                矢量 += "  " & S.点阵(i).ToString
            End If
        Next
        If S.点阵.Count > 0 Then 矢量 += "L" & P.ToString
        园.Data = Geometry.Parse(矢量)
    End Sub
    ''' <summary>
    ''' Finishes drawing: handles are hidden through 置顶 and the host gets the final S with state 载入.
    ''' </summary>
    Private Sub 节点_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)
        操作 = 模板.矢量.状态.载入
        置顶 = False
        绘制()
        关键点(False)
        RaiseEvent 返回指令(S.编号, 模板.矢量.状态.载入, S)
    End Sub
    '添加关键点
    Dim 控集 As New List(Of Thumb)
    Enum 点控
        端点
        锚点
    End Enum
    ''' <summary>
    ''' Clears and rebuilds every handle from S.点阵. A start handle "Q" is made only for segment 0,
    ''' and each segment gets a curvature handle "M" and an end handle "Z".
    ''' </summary>
    Sub 关键点(Optional 绘制 As Boolean = True)
        节点.Children.Clear()
        控集.Clear()
        If 绘制 Then
            For i = 0 To S.点阵.Count - 1
                If i = 0 Then '起始点q
                    Dim H As New Thumb
                    H.Name = "Q" & i
                    '事件-----------------------------------------------------------------------
                    AddHandler H.DragDelta, AddressOf 点_DragDelta
                    H.Style = FindResource("端点")
                    H.Width = 20
                    H.Height = 20
                    ' A negative margin of half the 20-pixel size centers the handle on its Canvas
                    ' coordinate.
                    H.Margin = New Thickness(-10)
                    H.FontSize = 20
                    ControlAttachProperty.SetCornerRadius(H, New CornerRadius(0))
                    节点.Children.Add(H)
                    Canvas.SetLeft(H, S.点阵(i).起点.X)
                    Canvas.SetTop(H, S.点阵(i).起点.Y)
                End If
                '曲率点----------------------------------------------------------------------
                Dim N As New Thumb
                ' 控集 holds only these curvature handles, in segment order, so 控集(段) is the handle
                ' of segment 段.
                N.Name = "M" & i
                AddHandler N.DragDelta, AddressOf 点_DragDelta
                N.Style = FindResource("曲率")
                N.Width = 20
                N.Height = 20
                N.Margin = New Thickness(-10)
                N.FontSize = 18
                控集.Add(N)
                ' The radius shrinks as S.比例 grows, e.g. 比例 2 gives 2.5.
                ControlAttachProperty.SetCornerRadius(N, New CornerRadius(5 / S.比例))
                节点.Children.Add(N)
                ' The handle sits on the curve at parameter 0.5 rather than on the stored 中点.
                Dim 某点 = 贝塞尔.某点(0.5, S.点阵(i).起点, S.点阵(i).终点, S.点阵(i).中点)
                Canvas.SetLeft(N, 某点.X)
                Canvas.SetTop(N, 某点.Y)
                '终点
                Dim Z As New Thumb
                Z.Name = "Z" & i
                '事件-----------------------------------------------------------------------
                AddHandler Z.DragDelta, AddressOf 点_DragDelta
                Z.Style = FindResource("端点")
                Z.Width = 20
                Z.Height = 20
                Z.Margin = New Thickness(-10)
                Z.FontSize = 20
                ControlAttachProperty.SetCornerRadius(Z, New CornerRadius(0))
                节点.Children.Add(Z)
                Canvas.SetLeft(Z, S.点阵(i).终点.X)
                Canvas.SetTop(Z, S.点阵(i).终点.Y)
            Next

        End If
    End Sub
    Private Sub 点_DragDelta(sender As Object, e As DragDeltaEventArgs)
        Dim 控 = TryCast(e.Source, UIElement)
        ' Moves the dragged handle first, and the new x, y then feed into the point update.
        Dim x = Canvas.GetLeft(控) + e.HorizontalChange ':x截取已经定义的控件的左侧位置，位置是以控件的左上角为起始点
        Dim y = Canvas.GetTop(控) + e.VerticalChange '取得控件的顶端位置
        Canvas.SetLeft(控, x) '设置控件的左侧位置
        Canvas.SetTop(控, y) '设置控件的顶端位置
        Try
            Dim 控名 = CType(sender, Thumb).Name '获取控件名
            ' The name is one kind letter plus the segment index, e.g. "Z12" gives kind "Z" and
            ' segment 12.
            Dim 号 = Right(控名, Len(控名) - 1) '获取控件的顺序号
            Dim 段 As Integer = CInt(号)
            Dim 属 = Left(控名, 1)   '获取控件的属性
            Select Case 属
                Case "Q"
                    ' For a later segment, its start is also the previous segment's end, so both
                    ' are moved to keep the chain joined.
                    If 段 = 0 Then
                        S.点阵(段).起点 = New Point(x, y)
                    Else
                        S.点阵(段).起点 = New Point(x, y)
                        S.点阵(段 - 1).终点 = New Point(x, y)
                    End If
                    Dim 某点 = 贝塞尔.某点(0.5, S.点阵(段).起点, S.点阵(段).终点, S.点阵(段).中点)
                    Canvas.SetLeft(控集(段), 某点.X)
                    Canvas.SetTop(控集(段), 某点.Y)
                Case "Z"
                    ' Moving an inner end also moves the next segment's start, so the curvature
                    ' handles of both segments are placed again below.
                    If 段 = S.点阵.Count - 1 Then
                        S.点阵(段).终点 = New Point(x, y)
                    Else
                        S.点阵(段 + 1).起点 = New Point(x, y)
                        S.点阵(段).终点 = New Point(x, y)
                    End If
                    Dim 某点 = 贝塞尔.某点(0.5, S.点阵(段).起点, S.点阵(段).终点, S.点阵(段).中点)
                    Canvas.SetLeft(控集(段), 某点.X)
                    Canvas.SetTop(控集(段), 某点.Y)
                    If 段 < S.点阵.Count - 1 Then
                        Dim j = 贝塞尔.某点(0.5, S.点阵(段 + 1).起点, S.点阵(段 + 1).终点, S.点阵(段 + 1).中点)
                        Canvas.SetLeft(控集(段 + 1), j.X)
                        Canvas.SetTop(控集(段 + 1), j.Y)
                    End If
                Case Else '曲率
                    ' The dragged point is a point on the curve, so 贝塞尔.控制点 turns it back into the
                    ' stored 中点.
                    S.点阵(段).中点 = 贝塞尔.控制点(New Point(x, y), S.点阵(段).起点, S.点阵(段).终点)
            End Select
            绘制()

        Catch ex As Exception
            Trace.WriteLine(ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 定位 is False while the anchor itself is being dragged, so the anchor is not pulled back to
    ''' the computed center during the drag.
    ''' </summary>
    Sub 绘制(Optional 定位 As Boolean = True)
        Dim 矢量 = ""
        For i = 0 To S.点阵.Count - 1
            If i = 0 Then
                矢量 = "M" & S.点阵(i).起点.ToString & "C " & S.点阵(i).ToString
            Else
                矢量 += " " & S.点阵(i).ToString
            End If
        Next
        S.矢量 = 矢量
        If 定位 Then 定位锚点(S.坐标库)
        园.Data = Geometry.Parse(矢量)
        RaiseEvent 返回指令(S.编号, 模板.矢量.状态.画笔2, S)
    End Sub
    '********************************************************************************************************************************************
    Sub 载入()
        ' Same markup as 绘制, but it also applies the stored line style and reports state 载入
        ' instead of 画笔2.
        Dim 矢量 = ""
        For i = 0 To S.点阵.Count - 1
            If i = 0 Then
                矢量 = "M" & S.点阵(i).起点.ToString & "C " & S.点阵(i).ToString
            Else
                矢量 += "  " & S.点阵(i).ToString
            End If
        Next
        S.矢量 = 矢量
        园.Data = Geometry.Parse(矢量)
        园.Stroke = S.线色
        园.StrokeThickness = S.线号
        园.StrokeDashArray = Windows.Media.DoubleCollection.Parse(IIf(S.线形 = 1, "5 5", IIf(S.线形 = 模板.矢量.线型.点划线, "5 20 5", "")))
        园.Stroke.Opacity = S.线透 / 100
        园.Fill = S.背色
        园.Fill.Opacity = S.背透 / 100
        定位锚点(S.坐标库) '可伸缩放大图元，定位锚点
        RaiseEvent 返回指令(S.编号, 模板.矢量.状态.载入, S)
    End Sub
    '!------------------------------------------------------------------------------------------------
    Sub 矢量转点阵()
        ' Any parse or index error is only traced, so entries already updated keep their new
        ' values.
        Try
            ' Spaces are collapsed before splitting. Token 0 holds the "M" start text and is
            ' skipped, and each later group of three tokens fills one segment.
            Dim 段 = 替换.字符串转列表(替换.连续空格(S.矢量), " ")
            For i = 1 To 段.Count - 1
                ' E.g. token 5 gives segment Int(4/3) = 1 and 4 Mod 3 = 1, so that segment's 中点.
                ' Only existing entries are overwritten and no segments are added.
                Dim n As Integer = CInt(Int((i - 1) / 3))
                Select Case Int(i - 1) Mod 3
                    Case 0
                        S.点阵(n).起点 = 数据.坐标.转坐标(段(i))
                    Case 1
                        S.点阵(n).中点 = 数据.坐标.转坐标(段(i))
                    Case 2
                        S.点阵(n).终点 = 数据.坐标.转坐标(段(i))

                End Select
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Builds a 10×10 round, almost transparent border, centered by a -5 margin.
    ''' </summary>
    Private Function GetControlTemplate() As ControlTemplate
        Return TryCast(XamlReader.Parse("<ControlTemplate> <Border BorderBrush=""#33000000"" BorderThickness=""1"" Width=""10"" Height=""10""  CornerRadius=""5""  Background=""#02FFFFFF"" Margin=""-5""/></ControlTemplate>"), ControlTemplate)
    End Function
    Sub 隐藏锚点()
        锚点.Visibility = Visibility.Collapsed
    End Sub
    Sub 设置线形()
        园.Stroke = S.线色
        园.StrokeThickness = S.线号
        园.StrokeDashArray = Windows.Media.DoubleCollection.Parse(IIf(S.线形 = 1, "5 5", IIf(S.线形 = 模板.矢量.线型.点划线, "5 20 5", "")))
        园.Stroke.Opacity = S.线透 / 100
        园.Fill = S.背色
        园.Fill.Opacity = S.背透 / 100
    End Sub
    ''' <summary>
    ''' Places the anchor at the plain average of S.坐标库. With an empty list, 0/0 gives NaN
    ''' coordinates.
    ''' </summary>
    Private Sub 定位锚点(P As List(Of Point))
        '将平面点列表的中心点作为锚点
        Dim x As Single = 0
        Dim y As Single = 0
        For Each T In P
            x += T.X
            y += T.Y
        Next
        Dim n As Integer = P.Count
        Dim 中点 As Point = New Point(x / n, y / n)
        Canvas.SetLeft(锚点, 中点.X)
        Canvas.SetTop(锚点, 中点.Y)
    End Sub
    Private Sub 锚点_DragDelta(sender As Object, e As DragDeltaEventArgs)
        Dim 控 = TryCast(e.Source, UIElement)
        Dim 左 = Canvas.GetLeft(控) + e.HorizontalChange
        Dim 顶 = Canvas.GetTop(控) + e.VerticalChange
        Canvas.SetLeft(控, 左)
        Canvas.SetTop(控, 顶)
        ' The points follow the anchor by the same delta, and then the handles are rebuilt from
        ' the moved points.
        S.移动(New Point(e.HorizontalChange, e.VerticalChange))
        绘制(False)
        关键点(True)
    End Sub

End Class
