' Draws a guide overlay scaled to MainBox: a centre cross, a second cross at fractions xP and yP
' of the half-size, a line joining the two crossing points and a circle sized from that line's
' length. SizeChanged recomputes all of it from the box's current size, so the starting field
' values are replaced on the first resize. A Thumb drag handler keeps the dragged thumb inside the
' element g.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

Public Class DragXY
    Dim H0 As Double = 300
    Dim W0 As Double = 300
    Dim H1 As Double = 150
    Dim W1 As Double = 150
    Dim H2 As Double = H1 * yP
    Dim W2 As Double = W1 * xP


    ReadOnly Property Mheight As Double
        Get
            ' Half of MainBox's current height.
            Return MainBox.ActualHeight / 2
        End Get
    End Property

    Property xP As Double = 0.85
    Property yP As Double = 0.4

    Private Sub MainBox_SizeChanged(ByVal sender As Object, ByVal e As System.Windows.SizeChangedEventArgs)



        H0 = MainBox.ActualHeight
        W0 = MainBox.ActualWidth
        H1 = H0 / 2
        W1 = W0 / 2
        H2 = H1 * yP
        W2 = W1 * xP


        ' For a 300×300 box this yields "M0,150L300,150M150,0L150,300", one horizontal and one
        ' vertical line through the centre.
        Dim sz = "M0," & H1 & "L" & W0 & "," & H1 & "M" & W1 & ",0L" & W1 & "," & H0

        ShiZi.Data = Geometry.Parse(sz)


        ' With the default fractions, H2 = 150 × 0.4 = 60 and W2 = 150 × 0.85 = 127.5.
        ZhunXing.Data = Geometry.Parse("M0," & H2 & "L" & W0 & "," & H2 & "M" & W2 & ",0L" & W2 & "," & H0)


        ' Distance from the centre (150,150) to (127.5,60) is √(90² + 22.5²) ≈ 92.8, so the circle
        ' becomes about 185.5 wide and high.
        Dim xL = Math.Sqrt((H1 - H2) * (H1 - H2) + (W1 - W2) * (W1 - W2))

        XiangLiang.Data = Geometry.Parse("M" & W1 & "," & H1 & "L" & W2 & "," & H2)

        XiangYuan.Width = xL * 2
        XiangYuan.Height = xL * 2
    End Sub


    Private Function newPonit(p1 As Point, p2 As Point, len As Double, Optional F As Boolean = True) As Point

        Dim l = p1.Y - p2.Y
        Dim J = p1.X - p2.X


        Dim w = Math.Sqrt(l * l + J * J)


        Dim p3 As New Point With {.X = 0}
        Dim ra = Math.Asin(l / w)


        Return p3
    End Function

    ''' <summary>
    ''' Converts radians to degrees, for example π/4 to 45.
    ''' </summary>
    Private Function RtoA(R As Double) As Double
        Return R / (Math.PI / 180)
    End Function

    ''' <summary>
    ''' Asin yields -90 to 90 degrees, and adding 180 when J is negative spreads results over -90 to
    ''' 270; P1 (0,0) and P2 (1,1) give -45 + 180 = 135, and identical points give NaN.
    ''' </summary>
    Private Function PtoA(P1 As Point, P2 As Point) As Double
        Dim l = P1.Y - P2.Y
        Dim J = P1.X - P2.X
        Dim w = Math.Sqrt(l * l + J * J)
        Dim rR = Math.Asin(l / w)
        Dim A = RtoA(rR)

        Trace.WriteLine("旋转角度：" & A)

        PtoA = If(J >= 0, A, A + 180)

    End Function

    ''' <summary>
    ''' Clamps the new position to 0 through g's size minus the thumb's size; with g 200 wide and a
    ''' 20-wide thumb, left 175 plus a change of 10 stops at 180.
    ''' </summary>
    Private Sub Thumb_DragDelta(ByVal sender As Object, ByVal e As System.Windows.Controls.Primitives.DragDeltaEventArgs)


        Dim dragThumb As Thumb = DirectCast(sender, Thumb)

        Dim newTopValue As Double = Canvas.GetTop(dragThumb) + e.VerticalChange
        Dim newLeftValue As Double = Canvas.GetLeft(dragThumb) + e.HorizontalChange


        If newTopValue <= 0 Then newTopValue = 0
        If (newTopValue >= g.ActualHeight - dragThumb.Height) Then newTopValue = g.ActualHeight - dragThumb.Height


        If (newLeftValue <= 0) Then newLeftValue = 0
        If newLeftValue >= g.ActualWidth - dragThumb.Width Then newLeftValue = g.ActualWidth - dragThumb.Width
        Trace.WriteLine("Nleft=" & newLeftValue & "   Gwidth=" & g.ActualWidth)

        Canvas.SetTop(dragThumb, newTopValue)
        Canvas.SetLeft(dragThumb, newLeftValue)


    End Sub
End Class
