Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes

''' <summary>
''' The character layer of a cell. With IsPath the character is drawn from stroke paths on a 1024-unit
''' square: Data is the under-layer (strokes shown in Dizi at Dopc while DataShow is Visible) and Bihua
''' the strokes drawn in Foreground at Wopc, outlined with Stroke at KLine. Without IsPath Text is written
''' in the font. ScaleY -1 flips the paths, and Pianyi shifts them (in the 1024 units).
''' </summary>
Public Class Wbox
    Inherits UserControl

    Private ReadOnly 框 As New Border
    Private ReadOnly 底层 As New Path
    Private ReadOnly 笔层 As New Path
    Private ReadOnly 画布 As New Grid With {.Width = 1024, .Height = 1024, .RenderTransformOrigin = New Point(0.5, 0.5)}
    Private ReadOnly 翻转 As New ScaleTransform
    Private ReadOnly 路径区 As New Viewbox With {.Stretch = Stretch.Fill}
    Private ReadOnly 文字 As New TextBlock With {.HorizontalAlignment = HorizontalAlignment.Center, .VerticalAlignment = VerticalAlignment.Center}

    Public Sub New()
        画布.RenderTransform = 翻转
        画布.Children.Add(底层)
        画布.Children.Add(笔层)
        路径区.Child = 画布
        Dim G As New Grid
        G.Children.Add(框)
        G.Children.Add(路径区)
        G.Children.Add(文字)
        Content = G
        IsPath = False
        Dizi = Brushes.Red
    End Sub

    Private Shared Function 图形(s As String) As Geometry
        If String.IsNullOrWhiteSpace(s) Then Return Nothing
        Try
            Return Geometry.Parse(s)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Property Text As String
        Get
            Return 文字.Text
        End Get
        Set(value As String)
            文字.Text = value
        End Set
    End Property
    Public Property IsPath As Boolean
        Get
            Return 路径区.Visibility = Visibility.Visible
        End Get
        Set(value As Boolean)
            路径区.Visibility = If(value, Visibility.Visible, Visibility.Collapsed)
            文字.Visibility = If(value, Visibility.Collapsed, Visibility.Visible)
        End Set
    End Property
    Public Property Data As String
        Get
            Return _Data
        End Get
        Set(value As String)
            _Data = value
            底层.Data = 图形(value)
        End Set
    End Property
    Private _Data As String = ""
    Public Property Bihua As String
        Get
            Return _Bihua
        End Get
        Set(value As String)
            _Bihua = value
            笔层.Data = 图形(value)
        End Set
    End Property
    Private _Bihua As String = ""
    Public Property DataShow As Visibility
        Get
            Return 底层.Visibility
        End Get
        Set(value As Visibility)
            底层.Visibility = value
        End Set
    End Property
    Public Property Dizi As Brush
        Get
            Return 底层.Fill
        End Get
        Set(value As Brush)
            底层.Fill = value
        End Set
    End Property
    Public Property Dopc As Double
        Get
            Return 底层.Opacity
        End Get
        Set(value As Double)
            底层.Opacity = value
        End Set
    End Property
    Public Property Wopc As Double
        Get
            Return 文字.Opacity
        End Get
        Set(value As Double)
            文字.Opacity = value
            笔层.Opacity = value
        End Set
    End Property
    Public Property Stroke As Brush
        Get
            Return 笔层.Stroke
        End Get
        Set(value As Brush)
            笔层.Stroke = value
        End Set
    End Property
    ''' <summary>Outline width in pixels; the 1024-unit layer is scaled to the cell.</summary>
    Public Property KLine As Double
        Get
            Return _KLine
        End Get
        Set(value As Double)
            _KLine = value
            定线宽()
        End Set
    End Property
    Private _KLine As Double = 0

    ''' <summary>The layer is 1024 units across whatever the cell's width, so the outline is scaled back.</summary>
    Private Sub 定线宽() Handles Me.SizeChanged
        Dim 宽 As Double = If(ActualWidth > 0, ActualWidth, If(Double.IsNaN(Width) OrElse Width <= 0, 1024, Width))
        笔层.StrokeThickness = _KLine * 1024 / 宽
    End Sub
    Public Property Fill As Brush
        Get
            Return 笔层.Fill
        End Get
        Set(value As Brush)
            笔层.Fill = value
        End Set
    End Property
    Public Property ScaleY As Double
        Get
            Return 翻转.ScaleY
        End Get
        Set(value As Double)
            翻转.ScaleY = value
        End Set
    End Property
    Public Property Pianyi As Thickness
        Get
            Return 画布.Margin
        End Get
        Set(value As Thickness)
            画布.Margin = value
        End Set
    End Property
    ''' <summary>Opacity of the frame.</summary>
    Public Property Bopc As Double
        Get
            Return 框.Opacity
        End Get
        Set(value As Double)
            框.Opacity = value
        End Set
    End Property

    ''' <summary>The strokes take the text colour unless a Fill is set.</summary>
    Protected Overrides Sub OnPropertyChanged(e As DependencyPropertyChangedEventArgs)
        MyBase.OnPropertyChanged(e)
        If e.Property Is ForegroundProperty Then
            文字.Foreground = Foreground
            笔层.Fill = Foreground
        ElseIf e.Property Is BorderBrushProperty Then
            框.BorderBrush = BorderBrush
        ElseIf e.Property Is BorderThicknessProperty Then
            框.BorderThickness = BorderThickness
        End If
    End Sub
End Class
