' Lets the user place, drag and remove the control points of a stroke gesture on a WPF canvas, and
' renders the resulting stroke as dots or a dashed line with key dots and an arrowhead. Left and
' right clicks on Grid append or pop points in BS.Points. A parallel list of 16×16 Thumb anchors
' in 控制区 mirrors those points, and each anchor's Tag holds its point index. Every change calls
' 连线绘制, which hands the points to CyvoTo.贝塞尔.综合 and gets sampled points or path text back through
' its events. The handlers thin the samples, size each dot with 尺寸, build path markup for 点阵 and
' 重点, and finish in 绘制箭头, while 描点连线 redraws the straight control polygon in 连线. BS.Points, MLst
' and 控制区.Children have to stay in step, index for index.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports CyvoTo

Public Class 笔势
    Public Enum 着色方式
        轻重轻
        重轻重
    End Enum
    Public Enum 排序方式
        大小大
        小大小
    End Enum
#Region "属性"
    ''' <summary>
    ''' BS.Points is the only store of point positions; the anchors, the control polygon and every
    ''' redraw read from it.
    ''' </summary>
    Public Property BS As New CyvoTo.笔势字.笔势
    ''' <summary>
    ''' 起始点的位置
    ''' </summary>
    Private bgpt As New Point

#End Region

#Region "存储锚点"

    ''' <summary>
    ''' 存储锚点以删除
    ''' </summary>
    Dim MLst As New List(Of Primitives.Thumb)

#End Region

#Region "事件"
    Public Event 返回新建(P As Point)
#End Region

#Region "操作区域"
    Private Sub Grid_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs)
    End Sub

    ''' <summary>
    ''' Appends a point and its anchor without redrawing. Tag = MLst.Count ties the anchor to the
    ''' point just added only if MLst and BS.Points had equal length beforehand.
    ''' </summary>
    Public Sub 添加起点(P As Point)
        BS.Points.Add(P)
        Dim Lpt As New Primitives.Thumb
        Lpt.Background = CyvoTo.颜色.微透笔刷
        Lpt.BorderBrush = CyvoTo.颜色.黑色笔刷
        Lpt.BorderThickness = New Thickness(1)
        AddHandler Lpt.DragDelta, AddressOf 锚点_DragDelta
        Lpt.Style = TryCast(FindResource("锚"), Style)
        Lpt.Tag = MLst.Count
        MLst.Add(Lpt)
        Lpt.Width = 16
        Lpt.Height = 16
        ' The anchor is 16 wide, so offsetting by 8 centres it on the point; the drag handler adds
        ' the 8 back.
        Canvas.SetLeft(Lpt, P.X - 8)
        Canvas.SetTop(Lpt, P.Y - 8)
        控制区.Children.Add(Lpt)
    End Sub

    Public Sub 隐藏锚点(隐藏 As Boolean)
        ' Clearing the background first means the grid catches clicks only when the branch below
        ' gives it a Transparent brush. WPF does not hit-test a null background, so with fewer
        ' than four points clicks still reach Grid_MouseDown to add more.
        Grid.Background = Nothing
        If 隐藏 Then
            控制区.Visibility = Windows.Visibility.Collapsed
        Else
            If Me.BS.Points.Count < 4 Then
                Grid.Background = New SolidColorBrush(Colors.Transparent)
            End If
            控制区.Visibility = Windows.Visibility.Visible

            描点连线()
        End If
    End Sub

    Private Sub Grid_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' Holding left Shift suppresses both adding and removing points.
        If System.Windows.Input.Keyboard.IsKeyDown(Key.LeftShift) Then Exit Sub
        Dim gpt = e.GetPosition(Grid)
        If e.LeftButton = MouseButtonState.Pressed Then
            Me.bgpt = gpt
            BS.Points.Add(gpt)
            Dim Lpt As New Primitives.Thumb
            Lpt.Background = CyvoTo.颜色.微透笔刷
            Lpt.BorderBrush = CyvoTo.颜色.黑色笔刷
            Lpt.Opacity = 0.5
            Lpt.BorderThickness = New Thickness(1)
            AddHandler Lpt.DragDelta, AddressOf 锚点_DragDelta
            Lpt.Style = TryCast(FindResource("锚"), Style)
            Lpt.Tag = MLst.Count
            MLst.Add(Lpt)
            Lpt.Width = 16
            Lpt.Height = 16
            Canvas.SetLeft(Lpt, gpt.X - 8)
            Canvas.SetTop(Lpt, gpt.Y - 8)
            控制区.Children.Add(Lpt)

            连线绘制()
        End If
        If e.RightButton = MouseButtonState.Pressed Then
            ' The first point is never removed. Removing the last child of 控制区 relies on that
            ' child being the newest anchor.
            If Me.BS.Points.Count > 1 Then
                BS.Points.RemoveAt(BS.Points.Count - 1)
                MLst.RemoveAt(MLst.Count - 1)
                控制区.Children.RemoveAt(控制区.Children.Count - 1)
                连线绘制()
            End If
        End If
        描点连线()
    End Sub
    ''' <summary>
    ''' 调整
    ''' </summary>
    Public Sub 调整()
        连线绘制()
    End Sub
    ''' <summary>
    ''' 用于将笔势扩展后编辑
    ''' </summary>
    Public Sub 绘制()
        ' Tags start at the current MLst.Count, so they equal point indices only when MLst is
        ' empty on entry.
        For ii = 0 To BS.Points.Count - 1
            Dim Lpt As New Primitives.Thumb
            Lpt.Background = CyvoTo.颜色.微透笔刷
            Lpt.BorderBrush = CyvoTo.颜色.黑色笔刷
            Lpt.BorderThickness = New Thickness(1)
            Lpt.Opacity = 0.5
            AddHandler Lpt.DragDelta, AddressOf 锚点_DragDelta
            Lpt.Style = TryCast(FindResource("锚"), Style)
            Lpt.Tag = MLst.Count
            MLst.Add(Lpt)
            Lpt.Width = 16
            Lpt.Height = 16
            Canvas.SetLeft(Lpt, BS.Points(ii).X - 8)
            Canvas.SetTop(Lpt, BS.Points(ii).Y - 8)
            控制区.Children.Add(Lpt)
        Next
        连线绘制()
    End Sub
    ''' <summary>
    ''' 锚点拖动，进行重新绘制
    ''' </summary>
    Private Sub 锚点_DragDelta(sender As Object, e As System.Windows.Controls.Primitives.DragDeltaEventArgs)
        Try
            Dim LPt As Primitives.Thumb = TryCast(sender, Primitives.Thumb)

            ' The Tag is the index into BS.Points that this anchor controls.
            Dim zt As Integer = Int(LPt.Tag)

            Canvas.SetLeft(LPt, Canvas.GetLeft(LPt) + e.HorizontalChange)
            Canvas.SetTop(LPt, (Canvas.GetTop(LPt) + e.VerticalChange))
            ' Writes the anchor centre back into the point. The surrounding Try swallows failures
            ' such as a non-Thumb sender or an index that no longer exists.
            BS.Points(zt) = New Point(Canvas.GetLeft(LPt) + 8, (Canvas.GetTop(LPt) + 8))

            连线绘制()
            描点连线()
        Catch ex As Exception

        End Try

    End Sub


#End Region

#Region "点阵着色"
    ''' <summary>
    ''' Does the same thinning and dot building as MZ_返回点集. For the 曲线 style it then replaces the
    ''' dots with one cubic Bezier through the first four control points, drawn dashed, and it
    ''' orients the arrow itself from Points(2) to Points(3). It needs a non-empty PLI and at least
    ''' four points.
    ''' </summary>
    Private Sub M3_返回点集(PLI As System.Collections.Generic.List(Of System.Windows.Point))
        点集 = PLI
        Dim 密度 As Integer = 0
        If BS.圆心等距 Then 密度 = BS.密度
        ' 密度 ends as the largest of BS.密度 (only when 圆心等距 is on) and every gap between consecutive
        ' samples, rounded to Integer. For example, gaps of 3.2 and 4.6 with 圆心等距 off give 5.
        For ii = 0 To 点集.Count - 2
            Dim mt = 点集(ii) - 点集(ii + 1)
            密度 = Math.Max(密度, mt.Length)
        Next
        Dim PL As New List(Of Point)
        PL.Add(点集(0))
        For ii = 0 To 点集.Count - 2
            Try
                ' A sample is kept only when it lies farther than 密度 from the last kept sample.
                If (PL.Last - 点集(ii + 1)).Length > 密度 Then
                    PL.Add(点集(ii + 1))
                End If
            Catch ex As Exception

            End Try

        Next
        ' 计数 is the index where dots reach their peak size; for example, 20 kept points with 重心
        ' 0.25 give 5.
        Dim 计数 As Integer = PL.Count * BS.重心
        Dim LL As New List(Of Rect)
        LL.Add(New Rect(点集(0), New Size(BS.重点, BS.重点)))
        ' The "F1" prefix selects the nonzero fill rule in path markup, so overlapping circles
        ' fill solid.
        Dim Pz As String = "F1"
        Dim CC As Single = 0
        Dim PL2 As New List(Of String)
        Dim PZZ As String = "F1"
        For ii = 0 To PL.Count - 1
            CC = 尺寸(BS.重点, BS.端点, ii, 计数, PL.Count)
            Dim Ptzx As Point = PL(ii)
            Dim sc As String = ""
            If BS.圆心等距 Then
                ' Draws a near-complete circle of radius CC centred on the point. It starts at the
                ' rightmost point and takes the large arc to a spot 0.01 above the start, then Z
                ' closes it; an arc ending exactly at its start would draw nothing.
                sc = "M" & Ptzx.X + CC & "," & Ptzx.Y & " A" & CC & " " & CC & " 0 1 1 " & Ptzx.X + CC & "," & Ptzx.Y - 0.01 & " Z"
                PL2.Add(sc)
            Else
                Dim tz = Ptzx - LL.Last.Location
                ' In uneven mode a dot is placed only when its distance from the last placed dot,
                ' minus that dot's width and the new radius, is at least BS.密度. Skipped samples
                ' leave sc empty, so Pz is unchanged.
                If tz.Length - LL.Last.Width - CC >= BS.密度 Then
                    LL.Add(New Rect(PL(ii), New Size(CC, CC)))
                    sc = "M" & Ptzx.X + CC & "," & Ptzx.Y & " A" & CC & " " & CC & " 0 1 1 " & Ptzx.X + CC & "," & Ptzx.Y - 0.01 & " Z"
                    PL2.Add(sc)
                End If
            End If

            Pz += sc
        Next
        ' PZZ collects copies of the start, peak-position and end dots for 重点, depending on what
        ' BS.关键 is matched against.
        If CyvoTo.替换.包含字符串(BS.关键, "起点") Then PZZ += PL2.First
        If CyvoTo.替换.包含字符串(BS.关键, "重心") Then PZZ += PL2(PL2.Count * BS.重心)
        If CyvoTo.替换.包含字符串(BS.关键, "终点") Then PZZ += PL2.Last
        If Me.BS.点样 = 笔势字.点类型.曲线 Then
            Pz = "M" & BS.Points(0).X & " " & BS.Points(0).Y & " C" & BS.Points(1).X & " " & BS.Points(1).Y & " " & BS.Points(2).X & " " & BS.Points(2).Y & " " & BS.Points(3).X & " " & BS.Points(3).Y
            点阵.Fill = Nothing
            点阵.StrokeDashArray = Media.DoubleCollection.Parse(BS.密度 & " " & BS.重点)
            点阵.Stroke = BS.颜色
            点阵.StrokeThickness = BS.端点
            重点.Fill = BS.颜色

        Else
            点阵.Fill = BS.颜色
            点阵.StrokeThickness = 0
            重点.Fill = BS.颜色
        End If
        Dim V1 As System.Windows.Vector = BS.Points(3) - BS.Points(2)
        Dim p2 As Point = New Point(BS.Points(2).X + 100, BS.Points(2).Y)
        Dim V2 As System.Windows.Vector = p2 - BS.Points(2)
        Dim RS As Single = CC * BS.缩放
        ' AngleBetween gives the signed angle from the final segment to +X. Negating it turns the
        ' right-pointing triangle onto the segment's direction.
        Dim b As Double = System.Windows.Vector.AngleBetween(V1, V2)
        箭头.RenderTransform = New Media.RotateTransform(-b)
        箭头.Data = Media.Geometry.Parse("M0,0" & "l" & RS * 3 & "," & RS & "l" & -RS * 3 & "," & RS & "Z")
        箭头.Width = RS * 3
        箭头.Height = RS * 2
        Canvas.SetLeft(箭头, BS.Points.Last.X)
        ' Top is Y−RS, so the middle of the base sits level with the last point.
        Canvas.SetTop(箭头, BS.Points.Last.Y - RS)
        点阵.Data = Media.Geometry.Parse(Pz)
        重点.Data = Media.Geometry.Parse(PZZ)
        箭头.Fill = BS.颜色
        点阵.Opacity = BS.透明
        箭头.Opacity = BS.透明
        箭头.Visibility = IIf(BS.箭头, Visibility.Visible, Visibility.Collapsed)
        重点.Visibility = IIf(BS.锁定, Visibility.Visible, Visibility.Collapsed)
    End Sub
    ''' <summary>
    ''' A linear ramp. At ii=0 it returns 重心, at ii=极 it returns 端点, and it falls back toward 重心 as
    ''' ii nears 总. Callers pass BS.重点 as 端点 and BS.端点 as 重心, so dots grow to BS.重点 at 计数 and then
    ''' shrink. Example with 端点 10, 重心 2, 极 5 and 总 10: ii 0 gives 2, ii 5 gives 10, ii 7 gives 6.8.
    ''' When 极 is 0 it returns 端点 directly, which avoids a division by zero.
    ''' </summary>
    Private Function 尺寸(端点 As Single, 重心 As Single, ii As Integer, 极 As Integer, 总 As Integer) As Single
        Dim xc As Single = 端点
        If ii <= 极 Then
            xc = If(极 = 0, 端点, (端点 - 重心) / 极 * ii + 重心)
        Else
            xc = (端点 - 重心) / (总 - 极) * (总 - ii) + 重心
        End If
        Return xc
    End Function
    ''' <summary>
    ''' 计算尺寸
    ''' </summary>
    ''' <param name="小">小值</param>
    ''' <param name="大">大值</param>
    ''' <param name="ii">第几个</param>
    ''' <param name="极">极值，即最大时的序号</param>
    ''' <param name="总">总数</param>
    ''' <param name="递增">递增：即最小时是小值，最大时是大值；反之亦然</param>
    Private Function 尺寸(小 As Single, 大 As Single, ii As Integer, 极 As Integer, 总 As Integer, Optional 递增 As Boolean = True) As Single
        ' With 递增 off the ramp is mirrored: the value starts at 大 and falls until 极.
        Dim xc As Single = 小
        If ii <= 极 Then
            If 递增 Then
                xc = CyvoTo.数据.整数.正整数(大 - 小) / 极 * ii + 小
            Else
                xc = 大 - CyvoTo.数据.整数.正整数(大 - 小) / 极 * ii
            End If
        Else
            ' This guard keeps the falling branch from dividing by 总−极 when it is zero.
            If 总 = 极 Then
                If 递增 Then
                    xc = 大
                Else
                    xc = 小
                End If
            Else
                If 递增 Then
                    xc = CyvoTo.数据.整数.正整数(大 - 小) / (总 - 极) * (总 - ii) + 小
                Else
                    xc = 大 - CyvoTo.数据.整数.正整数(大 - 小) / (总 - 极) * (总 - ii)
                End If
            End If
        End If
        Return xc
    End Function
    ''' <summary>
    ''' 贝塞尔生成点集
    ''' </summary>
    Private Sub 连线绘制()
        ' Each call builds a fresh 综合 and subscribes to it; results come back only through its
        ' 返回点集 and 返回全部 events.
        Dim MLQ As New CyvoTo.贝塞尔.综合(BS.Points)
        AddHandler MLQ.返回点集, AddressOf MZ_返回点集
        AddHandler MLQ.返回全部, AddressOf MZ_返回全部
        MLQ.贝塞尔(BS.点样)
    End Sub
    ''' <summary>
    ''' Uses PPP as 点阵's path, stroked with dash and gap both set to BS.密度. It builds only the key
    ''' dots, not one dot per sample. The arrow is sized by BS.端点 and oriented by the last two
    ''' control points.
    ''' </summary>
    Private Sub MZ_返回全部(PLI As System.Collections.Generic.List(Of System.Windows.Point), PPP As String)
        点集 = PLI
        Dim 密度 As Integer = 0
        If BS.圆心等距 Then 密度 = BS.密度
        Dim 计数 As Integer = 0
        Dim PL As New List(Of Point)
        ' A Count of 0 leaves PL empty, so no dots are made; a Count of 1 keeps that single point
        ' without thinning.
        Select Case 点集.Count
            Case 0
            Case 1
                PL.Add(点集(0))
            Case Else
                For ii = 0 To 点集.Count - 2
                    Dim mt = 点集(ii) - 点集(ii + 1)
                    密度 = Math.Max(密度, mt.Length)
                Next
                PL.Add(点集(0))
                For ii = 0 To 点集.Count - 2
                    Try
                        If (PL.Last - 点集(ii + 1)).Length > 密度 Then
                            PL.Add(点集(ii + 1))
                        End If
                    Catch ex As Exception

                    End Try

                Next
                计数 = PL.Count * BS.重心
        End Select

        Dim Cc As Single = 0
        Dim PL2 As New List(Of String)
        Dim Pz As String = "F1"
        For ii = 0 To PL.Count - 1
            Cc = 尺寸(BS.重点, BS.端点, ii, 计数, PL.Count)
            Dim Ptzx As Point = PL(ii)
            Dim sc As String = ""
            sc = "M" & Ptzx.X + Cc & "," & Ptzx.Y & " A" & Cc & " " & Cc & " 0 1 1 " & Ptzx.X + Cc & "," & Ptzx.Y - 0.01 & " Z"
            PL2.Add(sc)
        Next
        If CyvoTo.替换.包含字符串(BS.关键, "起点") Then Pz += PL2.First
        ' The index is clamped to the last dot, so a 重心 of 1 cannot overrun PL2.
        If CyvoTo.替换.包含字符串(BS.关键, "重心") Then Pz += PL2(Math.Min(PL2.Count - 1, CInt(PL2.Count * BS.重心)))
        If CyvoTo.替换.包含字符串(BS.关键, "终点") Then Pz += PL2.Last
        点阵.Fill = Nothing
        点阵.StrokeDashArray = Media.DoubleCollection.Parse(BS.密度 & " " & BS.密度)
        点阵.Stroke = BS.颜色
        点阵.StrokeThickness = BS.端点
        重点.Fill = BS.颜色
        绘制箭头(BS.端点, PPP, Pz, BS.Points)
    End Sub

    ''' <summary>
    ''' Applies the same stroke styling as the 曲线 branch, with dash BS.密度 and gap BS.重点, and uses P
    ''' as 点阵's path.
    ''' </summary>
    Private Sub MZ_返回曲线(P As String)
        点阵.Fill = Nothing
        点阵.StrokeDashArray = Media.DoubleCollection.Parse(BS.密度 & " " & BS.重点)
        点阵.Stroke = BS.颜色
        点阵.StrokeThickness = BS.端点
        重点.Fill = BS.颜色
        绘制箭头(BS.端点, P, "", BS.Points)
    End Sub

    ''' <summary>
    ''' Fills the dot circles instead of stroking them. The arrow is sized by the last CC, which is
    ''' the radius of the final kept sample, and is oriented by the last two thinned points.
    ''' </summary>
    Private Sub MZ_返回点集(PLI As System.Collections.Generic.List(Of System.Windows.Point))
        点集 = PLI
        Dim 密度 As Integer = 0
        If BS.圆心等距 Then 密度 = BS.密度
        Dim 计数 As Integer = 0
        Dim PL As New List(Of Point)
        Select Case 点集.Count
            Case 0
            Case 1
                PL.Add(点集(0))
            Case Else
                For ii = 0 To 点集.Count - 2
                    Dim mt = 点集(ii) - 点集(ii + 1)
                    密度 = Math.Max(密度, mt.Length)
                Next
                PL.Add(点集(0))
                For ii = 0 To 点集.Count - 2
                    Try
                        If (PL.Last - 点集(ii + 1)).Length > 密度 Then
                            PL.Add(点集(ii + 1))
                        End If
                    Catch ex As Exception

                    End Try

                Next
                计数 = PL.Count * BS.重心
        End Select
        Dim LL As New List(Of Rect)
        Dim Pz As String = "F1"
        Dim CC As Single = 0
        Dim PZZ As String = "F1"
        ' An empty 点集 skips all dot building, so Pz and PZZ stay at "F1".
        If 点集.Count > 0 Then
            LL.Add(New Rect(点集(0), New Size(BS.重点, BS.重点)))
            Dim PL2 As New List(Of String)
            For ii = 0 To PL.Count - 1
                CC = 尺寸(BS.重点, BS.端点, ii, 计数, PL.Count)
                Dim Ptzx As Point = PL(ii)
                Dim sc As String = ""
                If BS.圆心等距 Then
                    sc = "M" & Ptzx.X + CC & "," & Ptzx.Y & " A" & CC & " " & CC & " 0 1 1 " & Ptzx.X + CC & "," & Ptzx.Y - 0.01 & " Z"
                    PL2.Add(sc)
                Else
                    Dim tz = Ptzx - LL.Last.Location
                    If tz.Length - LL.Last.Width - CC >= BS.密度 Then
                        LL.Add(New Rect(PL(ii), New Size(CC, CC)))
                        sc = "M" & Ptzx.X + CC & "," & Ptzx.Y & " A" & CC & " " & CC & " 0 1 1 " & Ptzx.X + CC & "," & Ptzx.Y - 0.01 & " Z"
                        PL2.Add(sc)
                    End If
                End If

                Pz += sc
            Next
            If PL2.Count > 0 Then
                If CyvoTo.替换.包含字符串(BS.关键, "起点") Then PZZ += PL2.First
                If CyvoTo.替换.包含字符串(BS.关键, "重心") Then PZZ += PL2(Math.Min(PL2.Count - 1, CInt(PL2.Count * BS.重心)))
                If CyvoTo.替换.包含字符串(BS.关键, "终点") Then PZZ += PL2.Last
            End If
        End If
        点阵.Fill = BS.颜色
        点阵.StrokeThickness = 0
        重点.Fill = BS.颜色
        Me.绘制箭头(CC, Pz, PZZ, PL)
    End Sub
    ''' <summary>
    ''' Takes the arrow's direction from the last two entries of DJ but always places it at
    ''' BS.Points.Last. With fewer than two entries, only the path data is updated. Any exception,
    ''' including a parse error, is swallowed, so geometry not yet assigned keeps its previous
    ''' value.
    ''' </summary>
    Private Sub 绘制箭头(大小 As Single, PD As String, PZ As String, DJ As List(Of Point))
        Try
            If DJ.Count > 1 Then
                Dim V1 As System.Windows.Vector = DJ.Last - DJ(DJ.Count - 2)
                Dim p2 As Point = New Point(DJ(DJ.Count - 2).X + 100, DJ(DJ.Count - 2).Y)
                Dim V2 As System.Windows.Vector = p2 - DJ(DJ.Count - 2)
                Dim RS As Single = 大小 * BS.缩放
                Dim b As Double = System.Windows.Vector.AngleBetween(V1, V2)
                箭头.RenderTransform = New Media.RotateTransform(-b)
                箭头.Data = Media.Geometry.Parse("M0,0" & "l" & RS * 3 & "," & RS & "l" & -RS * 3 & "," & RS & "Z")
                箭头.Width = RS * 3
                箭头.Height = RS * 2
                Canvas.SetLeft(箭头, BS.Points.Last.X)
                Canvas.SetTop(箭头, BS.Points.Last.Y - RS)
                箭头.Fill = BS.颜色
                点阵.Opacity = BS.透明
                箭头.Opacity = BS.透明
                箭头.Visibility = IIf(BS.箭头, Visibility.Visible, Visibility.Collapsed)
            End If
            点阵.Data = Media.Geometry.Parse(PD)
            重点.Data = Media.Geometry.Parse(PZ)
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "操作连接线"
    ''' <summary>
    ''' 描点连线以进行编辑
    ''' </summary>
    Private Sub 描点连线()
        Try
            ' Builds polyline markup "Mx0,y0Lx1,y1…" through the control points in order.
            Dim LInPath As String = "M"
            For ii = 0 To BS.Points.Count - 1
                LInPath &= IIf(ii = 0, "", "L") & BS.Points(ii).X & "," & BS.Points(ii).Y
            Next
            连线.Data = Media.Geometry.Parse(LInPath)
        Catch ex As Exception

        End Try

    End Sub
#End Region
    ''' <summary>
    ''' Holds the most recent sample list delivered by a drawing callback.
    ''' </summary>
    Dim 点集 As New List(Of Point)
End Class
