Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

Public Class 图片预览器
    Public Property 图片 As ImageSource
        Get
            Return Box.Source
        End Get
        Set(v As ImageSource)
            Box.Source = v
        End Set
    End Property
    ''' <summary>
    ''' Starts as a detached Image. Setting 图片 before Loaded writes to this instance, whose
    ''' image Loaded carries over when it swaps in the templated one.
    ''' </summary>
    Dim Box As New Image
    Private Sub Logo_DragDelta(sender As Object, e As DragDeltaEventArgs)
        Dim Level_DragThumb As UIElement = TryCast(e.Source, UIElement)
        ' e.Source is the Thumb. GetLeft needs a set value, which the XAML gives as
        ' Canvas.Left/Top 0.
        Canvas.SetLeft(Level_DragThumb, Canvas.GetLeft(Level_DragThumb) + e.HorizontalChange)
        Canvas.SetTop(Level_DragThumb, Canvas.GetTop(Level_DragThumb) + e.VerticalChange)
    End Sub

    Private Sub 图片预览器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim pending As ImageSource = Box.Source
        Box = Logo.Template.FindName("TestPBOX", Logo)
        If pending IsNot Nothing Then Box.Source = pending
    End Sub
    Public Sub 赋值(i As ImageSource)
        Test.Source = i
    End Sub
    Private Sub NewIMG(i As ImageSource)
        Try
            ' Sizes the Thumb to the image. A null image throws here and is only traced.
            Logo.Width = i.Width
            Logo.Height = i.Height
            Box.Source = i
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub
End Class
