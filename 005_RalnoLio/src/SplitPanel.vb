' A panel that gives each child an equal-width, full-height column, left to right. It also holds a
' small settings class for stroke and foreground brushes and a module-level shared value.
Imports System.Windows
Imports System.Windows.Media
Imports Microsoft.VisualBasic
Imports System.Linq
Imports System.Windows.Media.Effects
Imports System.Windows.Controls
Public Class SplitPanel
    Inherits Panel

    '测量时，按最大允许空间测量所有子元素。
    Protected Overrides Function MeasureOverride(availableSize As Size) As Size
        ' Each child gets the whole available size, not its own column width.
        For Each child As UIElement In InternalChildren
            child.Measure(availableSize)
        Next
        Return MyBase.MeasureOverride(availableSize)
    End Function

    ' Overrides the ArrangeOverride method
    Protected Overrides Function ArrangeOverride(finalSize As Size) As Size
        ' Column widths come from dividing finalSize, so an unbounded width or height is rejected.
        If Double.IsInfinity(finalSize.Height) OrElse Double.IsInfinity(finalSize.Width) Then
            Throw New InvalidOperationException("容器的宽和高必须是确定值")
        End If
        If Children.Count > 0 Then
            ' Example: three children in a width of 300 get columns 100 wide at x = 0, 100 and
            ' 200.
            Dim w As Double = finalSize.Width / Children.Count
            '循环布置每个子元素
            For i As Integer = 0 To InternalChildren.Count - 1
                Dim rc As New Rect(i * w, 0, w, finalSize.Height)
                InternalChildren(i).Arrange(rc)
            Next
        End If
        Return MyBase.ArrangeOverride(finalSize)
    End Function
End Class
Public Class StrKongxin
    Public Property KxLine As Double = 0
    Public Property Stoke As SolidColorBrush = New SolidColorBrush(Color.FromArgb(0, 0, 0, 0))
    Public Property Foreground As SolidColorBrush = New SolidColorBrush(Color.FromArgb(255, 0, 0, 0))
End Class
Module PubStr
    Public DoEStr As Object = ""
End Module
