' Lets a Canvas element be moved by one thumb and resized by the SizeC handle, whose offset from
' the element sets its width and height.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Public Class Logo
    Private Sub Thumb_DragDelta(sender As Object, e As DragDeltaEventArgs)
        Dim item As UIElement = TryCast(e.Source, UIElement)
        Canvas.SetLeft(item, Canvas.GetLeft(item) + e.HorizontalChange)
        Canvas.SetTop(item, Canvas.GetTop(item) + e.VerticalChange)
        ' Keeps SizeC 5 pixels inside the moved element's bottom-right corner.
        Canvas.SetTop(SizeC, Canvas.GetTop(item) + Logo.Height - 5)
        Canvas.SetLeft(SizeC, Canvas.GetLeft(item) + Logo.Width - 5)
    End Sub

    Private Sub SizeC_DragDelta(sender As Object, e As DragDeltaEventArgs)
        Try
            Dim H As Double = e.HorizontalChange
            Dim V As Double = e.VerticalChange
            ' Within 20 pixels the step is forced to +1, so the size only grows; an offset of 20
            ' dragged by -8 becomes 21.
            If (Canvas.GetLeft(SizeC) - Canvas.GetLeft(Logo)) <= 20 Then H = 1
            If (Canvas.GetTop(SizeC) - Canvas.GetTop(Logo)) <= 20 Then V = 1
            Canvas.SetLeft(SizeC, Canvas.GetLeft(SizeC) + H)
            Canvas.SetTop(SizeC, Canvas.GetTop(SizeC) + V)
            Logo.Width = Canvas.GetLeft(SizeC) - Canvas.GetLeft(Logo)
            Logo.Height = Canvas.GetTop(SizeC) - Canvas.GetTop(Logo)
        Catch ex As Exception
            ' Any exception resets handle and size to 21 by 21.
            Canvas.SetLeft(SizeC, Canvas.GetLeft(Logo) + 21)
            Canvas.SetTop(SizeC, Canvas.GetTop(Logo) + 21)
            Logo.Width = 21
            Logo.Height = 21
        End Try
    End Sub

End Class
