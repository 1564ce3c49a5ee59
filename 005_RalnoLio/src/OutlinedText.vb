Imports System.Globalization
Imports System.Windows
Imports System.Windows.Media

''' <summary>
''' One piece of text drawn as an outline: the glyphs of Text in Font at FontSize (bold when Bold),
''' filled with Fill and stroked with Stroke at StrokeThickness, so a white fill with a coloured stroke
''' gives a hollow character. It asks for the size of the text.
''' </summary>
Public Class OutlinedText
    Inherits FrameworkElement

    Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register("Text", GetType(String), GetType(OutlinedText), New FrameworkPropertyMetadata("", FrameworkPropertyMetadataOptions.AffectsMeasure Or FrameworkPropertyMetadataOptions.AffectsRender))
    Public Shared ReadOnly FontProperty As DependencyProperty = DependencyProperty.Register("Font", GetType(FontFamily), GetType(OutlinedText), New FrameworkPropertyMetadata(New FontFamily("KaiTi"), FrameworkPropertyMetadataOptions.AffectsMeasure Or FrameworkPropertyMetadataOptions.AffectsRender))
    Public Shared ReadOnly FontSizeProperty As DependencyProperty = DependencyProperty.Register("FontSize", GetType(Double), GetType(OutlinedText), New FrameworkPropertyMetadata(24.0, FrameworkPropertyMetadataOptions.AffectsMeasure Or FrameworkPropertyMetadataOptions.AffectsRender))
    Public Shared ReadOnly BoldProperty As DependencyProperty = DependencyProperty.Register("Bold", GetType(Boolean), GetType(OutlinedText), New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.AffectsMeasure Or FrameworkPropertyMetadataOptions.AffectsRender))
    Public Shared ReadOnly FillProperty As DependencyProperty = DependencyProperty.Register("Fill", GetType(Brush), GetType(OutlinedText), New FrameworkPropertyMetadata(Brushes.Black, FrameworkPropertyMetadataOptions.AffectsRender))
    Public Shared ReadOnly StrokeProperty As DependencyProperty = DependencyProperty.Register("Stroke", GetType(Brush), GetType(OutlinedText), New FrameworkPropertyMetadata(Brushes.Transparent, FrameworkPropertyMetadataOptions.AffectsRender))
    Public Shared ReadOnly StrokeThicknessProperty As DependencyProperty = DependencyProperty.Register("StrokeThickness", GetType(Double), GetType(OutlinedText), New FrameworkPropertyMetadata(0.0, FrameworkPropertyMetadataOptions.AffectsRender))

    Public Property Text As String
        Get
            Return CStr(GetValue(TextProperty))
        End Get
        Set(value As String)
            SetValue(TextProperty, value)
        End Set
    End Property
    Public Property Font As FontFamily
        Get
            Return CType(GetValue(FontProperty), FontFamily)
        End Get
        Set(value As FontFamily)
            SetValue(FontProperty, value)
        End Set
    End Property
    Public Property FontSize As Double
        Get
            Return CDbl(GetValue(FontSizeProperty))
        End Get
        Set(value As Double)
            SetValue(FontSizeProperty, value)
        End Set
    End Property
    Public Property Bold As Boolean
        Get
            Return CBool(GetValue(BoldProperty))
        End Get
        Set(value As Boolean)
            SetValue(BoldProperty, value)
        End Set
    End Property
    Public Property Fill As Brush
        Get
            Return CType(GetValue(FillProperty), Brush)
        End Get
        Set(value As Brush)
            SetValue(FillProperty, value)
        End Set
    End Property
    Public Property Stroke As Brush
        Get
            Return CType(GetValue(StrokeProperty), Brush)
        End Get
        Set(value As Brush)
            SetValue(StrokeProperty, value)
        End Set
    End Property
    Public Property StrokeThickness As Double
        Get
            Return CDbl(GetValue(StrokeThicknessProperty))
        End Get
        Set(value As Double)
            SetValue(StrokeThicknessProperty, value)
        End Set
    End Property

    Private Function 排版() As FormattedText
        Dim 字形 As New Typeface(If(Font, New FontFamily("KaiTi")), FontStyles.Normal, If(Bold, FontWeights.Bold, FontWeights.Normal), FontStretches.Normal)
        Return New FormattedText(If(Text, ""), CultureInfo.CurrentUICulture, FlowDirection.LeftToRight, 字形, Math.Max(FontSize, 1), Brushes.Black)
    End Function

    Protected Overrides Function MeasureOverride(availableSize As Size) As Size
        Dim F = 排版()
        Return New Size(F.WidthIncludingTrailingWhitespace, F.Height)
    End Function

    ''' <summary>The text is centred in the space the element is given.</summary>
    Protected Overrides Sub OnRender(dc As DrawingContext)
        Dim F = 排版()
        Dim 原点 As New Point((RenderSize.Width - F.WidthIncludingTrailingWhitespace) / 2, (RenderSize.Height - F.Height) / 2)
        Dim 笔 = If(StrokeThickness > 0 AndAlso Stroke IsNot Nothing, New Pen(Stroke, StrokeThickness), Nothing)
        dc.DrawGeometry(Fill, 笔, F.BuildGeometry(原点))
    End Sub
End Class
