' Defines a WPF UserControl whose whole state is eleven dependency properties: opacity, one
' dynamic and two static texts, offsets and scale for the static part, border width and corner
' value, and text and background brushes. Each CLR wrapper only forwards to GetValue or SetValue,
' so bindings, styles and animations work on the same stored values. No code here reads these
' values, so what they change on screen is set by the style the control resolves.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Public Class FixedBox
    Inherits UserControl
    Shared Sub New()
        ' Overriding the default style key makes WPF look up a style keyed by the FixedBox type
        ' rather than the UserControl one. The shared constructor runs once, before the first
        ' instance is created.
        DefaultStyleKeyProperty.OverrideMetadata(GetType(FixedBox), New FrameworkPropertyMetadata(GetType(FixedBox)))

    End Sub
    ''' <summary>
    ''' Default 1.0 is fully opaque. The getter returns GetValue's Object and relies on implicit
    ''' conversion to Double, which holds because Register fixes the property type as Double and
    ''' SetValue refuses values of other types.
    ''' </summary>
    Public Shared ReadOnly OpProperty As DependencyProperty = DependencyProperty.Register("Op", GetType(Double), GetType(FixedBox), New FrameworkPropertyMetadata(1.0))
    ''' <summary>
    ''' 不透明度
    ''' </summary>
    Public Property Op As Double
        Get
            Return GetValue(FixedBox.OpProperty)
        End Get
        Set(value As Double)
            SetValue(FixedBox.OpProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' All three text properties default to a single space, and CStr turns the stored Object back
    ''' into a String.
    ''' </summary>
    Public Shared ReadOnly Path0Property As DependencyProperty = DependencyProperty.Register("Path0", GetType(String), GetType(FixedBox), New FrameworkPropertyMetadata(" "))
    ''' <summary>
    ''' 动态文字
    ''' </summary>
    Public Property Path0 As String
        Get
            Return CStr(GetValue(FixedBox.Path0Property))
        End Get
        Set(value As String)
            SetValue(FixedBox.Path0Property, value)
        End Set
    End Property

    ''' <summary>
    ''' Same registration pattern and single-space default as Path0.
    ''' </summary>
    Public Shared ReadOnly Path1Property As DependencyProperty = DependencyProperty.Register("Path1", GetType(String), GetType(FixedBox), New FrameworkPropertyMetadata(" "))
    ''' <summary>
    ''' 静态文字1
    ''' </summary>
    Public Property Path1 As String
        Get
            Return CStr(GetValue(FixedBox.Path1Property))
        End Get
        Set(value As String)
            SetValue(FixedBox.Path1Property, value)
        End Set
    End Property

    Public Shared ReadOnly Path2Property As DependencyProperty = DependencyProperty.Register("Path2", GetType(String), GetType(FixedBox), New FrameworkPropertyMetadata(" "))
    ''' <summary>
    ''' 静态文字2
    ''' </summary>
    Public Property Path2 As String
        Get
            Return CStr(GetValue(FixedBox.Path2Property))
        End Get
        Set(value As String)
            SetValue(FixedBox.Path2Property, value)
        End Set
    End Property
    ''' <summary>
    ''' Both offsets default to 0.0, so the static text sits unshifted until a caller sets them.
    ''' </summary>
    Public Shared ReadOnly PathRan0Property As DependencyProperty = DependencyProperty.Register("PathRan0", GetType(Double), GetType(FixedBox), New FrameworkPropertyMetadata(0.0))
    ''' <summary>
    ''' 静态文字水平位移
    ''' </summary>
    Public Property PathRan0 As Double
        Get
            Return GetValue(FixedBox.PathRan0Property)
        End Get
        Set(value As Double)
            SetValue(FixedBox.PathRan0Property, value)
        End Set
    End Property

    Public Shared ReadOnly PathRan1Property As DependencyProperty = DependencyProperty.Register("PathRan1", GetType(Double), GetType(FixedBox), New FrameworkPropertyMetadata(0.0))
    ''' <summary>
    ''' 静态文字垂直位移
    ''' </summary>
    Public Property PathRan1 As Double
        Get
            Return GetValue(FixedBox.PathRan1Property)
        End Get
        Set(value As Double)
            SetValue(FixedBox.PathRan1Property, value)
        End Set
    End Property
    ''' <summary>
    ''' Default 1.0 means no scaling.
    ''' </summary>
    Public Shared ReadOnly PathSclProperty As DependencyProperty = DependencyProperty.Register("PathScl", GetType(Double), GetType(FixedBox), New FrameworkPropertyMetadata(1.0))
    ''' <summary>
    ''' 静态位图缩放
    ''' </summary>
    Public Property PathScl As Double
        Get
            Return GetValue(FixedBox.PathSclProperty)
        End Get
        Set(value As Double)
            SetValue(FixedBox.PathSclProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Border width defaults to 1.0.
    ''' </summary>
    Public Shared ReadOnly BorderProperty As DependencyProperty = DependencyProperty.Register("Border", GetType(Double), GetType(FixedBox), New FrameworkPropertyMetadata(1.0))
    ''' <summary>
    ''' 边框宽度
    ''' </summary>
    Public Property Border As Double
        Get
            Return GetValue(FixedBox.BorderProperty)
        End Get
        Set(value As Double)
            SetValue(FixedBox.BorderProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Radius defaults to 0.0.
    ''' </summary>
    Public Shared ReadOnly RadiusProperty As DependencyProperty = DependencyProperty.Register("Radius", GetType(Double), GetType(FixedBox), New FrameworkPropertyMetadata(0.0))
    ''' <summary>
    ''' 边框角度
    ''' </summary>
    Public Property Radius As Double
        Get
            Return GetValue(FixedBox.RadiusProperty)
        End Get
        Set(value As Double)
            SetValue(FixedBox.RadiusProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' The brush built here is the metadata default, so one SolidColorBrush instance, opaque black,
    ''' serves every FixedBox that does not set its own DgColor.
    ''' </summary>
    Public Shared ReadOnly DgColorProperty As DependencyProperty = DependencyProperty.Register("DgColor", GetType(Brush), GetType(FixedBox), New FrameworkPropertyMetadata(New SolidColorBrush(Color.FromRgb(0, 0, 0))))
    ''' <summary>
    ''' 字颜色
    ''' </summary>
    Public Property DgColor As Brush
        Get
            Return GetValue(FixedBox.DgColorProperty)
        End Get
        Set(value As Brush)
            SetValue(FixedBox.DgColorProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Alpha 100 of 255 makes the default background white at about 39% opacity. This single
    ''' instance is likewise shared by every control that leaves BgColor unset.
    ''' </summary>
    Public Shared ReadOnly BgColorProperty As DependencyProperty = DependencyProperty.Register("BgColor", GetType(Brush), GetType(FixedBox), New FrameworkPropertyMetadata(New SolidColorBrush(Color.FromArgb(100, 255, 255, 255))))
    ''' <summary>
    ''' 背景色
    ''' </summary>
    Public Property BgColor As Brush
        Get
            Return GetValue(FixedBox.BgColorProperty)
        End Get
        Set(value As Brush)
            SetValue(FixedBox.BgColorProperty, value)
        End Set
    End Property

End Class
