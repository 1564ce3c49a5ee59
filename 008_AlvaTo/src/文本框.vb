' A text box that can be moved and resized on a canvas, with its geometry held in the first 三点
' entry of S.点阵. 载入 places the box from that entry. A left press away from the bottom-right corner
' starts a drag, and mouse moves then reposition the box. Dragging SizeC resizes it. Each change
' rewrites the entry's start and end points and raises 返回指令 with 位移, and a press that starts a
' drag raises 激活 first. Hovering shows the Border outline and makes SizeC opaque.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports RalnoLio
Imports RalnoLio.模板.矢量.三点
Public Class 文本框
    ''' <summary>
    ''' Reports this box's 编号, the kind of change and the whole 矢量 to the host whenever geometry
    ''' changes or the box is activated.
    ''' </summary>
    Public Event 返回指令(ByVal 编号 As Long, ByVal 命令 As RalnoLio.模板.矢量.状态, ByVal S As RalnoLio.模板.矢量)
    Public Property S As 模板.矢量 = New 模板.矢量
    ''' <summary>
    ''' The value lives in S. Turning it off also disables hit testing, so the box then ignores the
    ''' mouse.
    ''' </summary>
    Public Property 置顶 As Boolean
        Get
            Return S.置顶
        End Get
        Set(value As Boolean)
            S.置顶 = value
            If value Then
                Me.IsHitTestVisible = True
            Else
                Me.IsHitTestVisible = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' If 点阵 is empty, the default 0,0 to 500,45 entry is appended to it; otherwise the first entry
    ''' is used. For example, 起点 (10,20) and 终点 (510,65) give a 500 by 45 box at left 10, top 20,
    ''' with SizeC at (485,30).
    ''' </summary>
    Public Sub 载入()
        Dim Rs As New RalnoLio.模板.矢量.三点 With {.起点 = New Windows.Point(0, 0), .终点 = New Windows.Point(500, 45)}
        If S.点阵.Count > 0 Then Rs = S.点阵(0) Else S.点阵.Add(Rs)
        Dim R = New Rect(Rs.起点, New Windows.Size(Rs.终点.X - Rs.起点.X, Rs.终点.Y - Rs.起点.Y))
        TT.FontSize = S.字号
        TT.Text = S.文本
        TT.FontFamily = S.字体
        Me.VerticalAlignment = VerticalAlignment.Top
        Me.HorizontalAlignment = HorizontalAlignment.Left
        Canvas.SetLeft(Me, R.X)
        Canvas.SetTop(Me, R.Y)
        Me.Width = R.Width
        Me.Height = R.Height
        Canvas.SetLeft(SizeC, R.Width - 15)
        Canvas.SetTop(SizeC, R.Height - 15)

        ' Sends the loaded geometry to the host right away, as a move.
        RaiseEvent 返回指令(S.编号, 模板.矢量.状态.位移, S)
    End Sub
    ''' <summary>
    ''' Press position relative to this control. The drag subtracts it from the pointer position so
    ''' the grabbed point stays under the cursor.
    ''' </summary>
    Private 起点 As System.Windows.Point = New Windows.Point(0, 0)
#Region "文本设置=========================================提示文本"

#End Region
    Private 拖动 As Boolean = False

#Region "文本和样式"
    ''' <summary>
    ''' Unlike 载入, this also applies the text colour and rotates the box by S.角度 about its centre.
    ''' </summary>
    Public Sub 设置文本()
        TT.Text = S.文本
        TT.FontSize = S.字号
        TT.FontFamily = S.字体
        TT.Foreground = S.字色
        Me.RenderTransformOrigin = New Point(0.5, 0.5)
        Me.RenderTransform = New RotateTransform(S.角度)
    End Sub
    Private Sub DG_ReDv(V As RalnoLio.ED_Drag.Dvalue, 提示 As String)  '主体内部属性更改指令
    End Sub
    Private Sub DG_返回位移(P As Windows.Point)
    End Sub
#End Region
#Region "拉伸指针"
    Private Sub SizeC_MouseEnter(sender As Object, e As Windows.Input.MouseEventArgs) '鼠标进入指针
        Canvas.SetTop(Border, Canvas.GetTop(Me))
        Canvas.SetLeft(Border, Canvas.GetLeft(Me))
        Border.Width = Me.Width
        Border.Height = Me.Height
        Border.Visibility = Visibility.Visible
        SizeC.Opacity = 1
    End Sub

    Private Sub SizeC_MouseLeave(sender As Object, e As Windows.Input.MouseEventArgs)
        Border.Visibility = Visibility.Hidden
        SizeC.Opacity = 0.01
    End Sub

    Private Sub SizeC_PreviewMouseLeftButtonUp(sender As Object, e As Windows.Input.MouseButtonEventArgs)
    End Sub

    ''' <summary>
    ''' Moves SizeC by the drag change and derives the size from its new offset. For example, SizeC
    ''' at (485,30) dragged by (+10,+5) gives (495,35) and a 510 by 50 box.
    ''' </summary>
    Private Sub SizeC_DragDelta(sender As Object, e As DragDeltaEventArgs)
        '拉伸指针
        Try
            Trace.WriteLine("SizeC_DragDelta")
            Dim X = e.HorizontalChange
            Dim Y = e.VerticalChange
            Canvas.SetLeft(Me.SizeC, Canvas.GetLeft(SizeC) + X)
            Canvas.SetTop(Me.SizeC, Canvas.GetTop(SizeC) + Y)
            ' Size follows the handle's offset, so the handle stays 15 in from the bottom-right corner.
            Me.Width = Canvas.GetLeft(SizeC) + 15
            Me.Height = Canvas.GetTop(SizeC) + 15
            S.点阵.First.起点 = New System.Windows.Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))
            ' The end point is the box's bottom-right corner, 15 past the handle offset.
            S.点阵.First.终点 = New System.Windows.Point(Canvas.GetLeft(Me) + Canvas.GetLeft(SizeC) + 15, Canvas.GetTop(Me) + Canvas.GetTop(SizeC) + 15)
            RaiseEvent 返回指令(S.编号, 模板.矢量.状态.位移, S)
        Catch ex As Exception
            ' On any failure, falls back to a 21 by 21 box with SizeC at 6 = 21 - 15.
            Canvas.SetLeft(Me.SizeC, 21 - 15)
            Canvas.SetTop(Me.SizeC, 21 - 15)
            Me.Width = 21
            Me.Height = 21
        End Try
        ' Keeps the Border outline matched to the new size, whether or not the resize succeeded.
        Try
            Canvas.SetTop(Border, Canvas.GetTop(Me))
            Canvas.SetLeft(Border, Canvas.GetLeft(Me))
            Border.Width = Me.Width
            Border.Height = Me.Height
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
#End Region
#Region "文本"
    Private Sub 文本框_PreviewMouseMove(sender As Object, e As Windows.Input.MouseEventArgs) Handles Me.PreviewMouseMove
        ' Moves only while the left button is held and the press started a drag.
        If e.LeftButton = Windows.Input.MouseButtonState.Pressed And 拖动 Then
            Dim Pa = RalnoLio.属性.父容器(Of Grid)(Me)
            Dim C = e.GetPosition(Pa)
            ' The new left edge is the pointer position in the parent Grid minus the grab offset.
            Dim X = C.X - 起点.X
            Dim Y = C.Y - 起点.Y
            Canvas.SetTop(Me, Y)
            Canvas.SetLeft(Me, X)
            S.点阵.First.起点 = New System.Windows.Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))
            S.点阵.First.终点 = New System.Windows.Point(Canvas.GetLeft(Me) + Canvas.GetLeft(SizeC) + 15, Canvas.GetTop(Me) + Canvas.GetTop(SizeC) + 15)
            RaiseEvent 返回指令(S.编号, 模板.矢量.状态.位移, S)
        End If
    End Sub

    Private Sub 文本框_PreviewMouseLeftButtonDown(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles Me.PreviewMouseLeftButtonDown
        起点 = e.GetPosition(sender)
        ' Presses within 20 of the right or bottom edge leave the drag off. On a 500 by 45 box, a
        ' press at (490,10) fails the X test because 490 is not below 480.
        If 起点.X < Me.Width - 20 And 起点.Y < Me.Height - 20 Then
            拖动 = True
            RaiseEvent 返回指令(S.编号, 模板.矢量.状态.激活, S)
        Else
            拖动 = False
        End If
    End Sub

    Private Sub 文本框_MouseEnter(sender As Object, e As Windows.Input.MouseEventArgs) Handles Me.MouseEnter
        Canvas.SetTop(Border, Canvas.GetTop(Me))
        Canvas.SetLeft(Border, Canvas.GetLeft(Me))
        Border.Width = Me.Width
        Border.Height = Me.Height
        Border.Visibility = Visibility.Visible
        SizeC.Opacity = 1
    End Sub

    ''' <summary>
    ''' SizeC is dimmed to 0.01 instead of being hidden.
    ''' </summary>
    Private Sub 文本框_MouseLeave(sender As Object, e As Windows.Input.MouseEventArgs) Handles Me.MouseLeave
        Border.Visibility = Visibility.Hidden
        SizeC.Opacity = 0.01
    End Sub
#End Region
End Class
