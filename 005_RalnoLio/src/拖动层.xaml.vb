' A user control that shows a movable rectangle, RectBox, on a canvas. The rectangle is hidden on
' load, when the mouse leaves it and when the mouse is released, and is shown and placed again by
' SetRect. Dragging moves it by each delta and reports its offset corner through RePoint.
' Releasing the mouse reports its position through ReAction with "Add". Dimg reads and writes the
' image held inside RectBox's template.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class 拖动层
    Inherits System.Windows.Controls.UserControl
    Public Event RePoint(P As Point)
    Public Event ReAction(A As String, x As Double, y As Double)
    ''' <summary>
    ''' Offset added to the reported drag point; SetRect overwrites it on each call.
    ''' </summary>
    Dim Marg As Double = 5
    Property DzType As Int32 = 2 '拖动类型变量:1,不响应坐标变化,2,响应坐标变化
    Public Property Dimg As ImageSource
        Get
            Try
                ' If the template lookup or the cast fails, the getter returns Nothing and the
                ' setter does nothing.
                Return CType(RectBox.Template.FindName("DragImg", RectBox), Controls.Image).Source
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(value As ImageSource)
            Try
                CType(RectBox.Template.FindName("DragImg", RectBox), Controls.Image).Source = value
            Catch ex As Exception
            End Try
        End Set

    End Property
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()
    End Sub

    Private Sub 拖动层_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        HideMe()
    End Sub

    Private Sub RectBox_DragDelta(sender As Object, e As Primitives.DragDeltaEventArgs)
        Try
            Dim X As Double = e.HorizontalChange
            Dim Y As Double = e.VerticalChange
            Canvas.SetLeft(RectBox, Canvas.GetLeft(RectBox) + X)
            Canvas.SetTop(RectBox, Canvas.GetTop(RectBox) + Y)
            ' The point is shifted inward by Marg, so a box at left 100, top 40 with Marg 5
            ' reports (105, 45).
            RaiseEvent RePoint(New Point(Canvas.GetLeft(RectBox) + Marg, Canvas.GetTop(RectBox) + Marg))
        Catch ex As Exception
        End Try
    End Sub
    Public Sub SetRect(r As Rect, Optional M As Double = 5, Optional A As Double = 0, Optional L As Boolean = True)
        Marg = M
        ShowMe()
        Dim RB As Shapes.Rectangle = RectBox.Template.FindName("RectBorder", RectBox)
        RB.RenderTransformOrigin = New Point(0.5, 0.5)
        ' Only the template's border is rotated, about its centre; the box's canvas position and
        ' size stay unrotated.
        RB.RenderTransform = New RotateTransform(A)
        Canvas.SetTop(RectBox, r.Y)
        Canvas.SetLeft(RectBox, r.X)
        RectBox.Width = r.Width
        RectBox.Height = r.Height
        Trace.WriteLine("Rect.RenderTransform :" & A)
    End Sub
    Public Sub HideMe()
        RectBox.Visibility = Visibility.Hidden
        Trace.WriteLine("Hide")
    End Sub
    Public Sub ShowMe()
        Trace.WriteLine("Show")
        RectBox.Visibility = Visibility.Visible
    End Sub
    Private Sub RectBox_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        Trace.WriteLine(" RectBox_MouseLeave")
        HideMe()
    End Sub

    ''' <summary>
    ''' The box is hidden first, but its canvas coordinates still hold the last drag position, so
    ''' ReAction reports where it was dropped.
    ''' </summary>
    Private Sub RectBox_MouseUp(sender As Object, e As Input.MouseButtonEventArgs) Handles RectBox.PreviewMouseUp
        HideMe()
        RaiseEvent ReAction("Add", Canvas.GetLeft(RectBox), Canvas.GetTop(RectBox))
    End Sub
    Public Event ReMouse(A As String)
    Private Sub RectBox_MouseEnter(sender As Object, e As Input.MouseEventArgs)
        RaiseEvent ReMouse("MouseEnter")
    End Sub
End Class
