' Defines a Button subclass whose extra styling values are stored as WPF dependency properties: a
' flag, a background image, pressed and hover brushes, an icon glyph with its size and margin, an
' animation switch, a corner radius and text decorations. The class holds no logic; each property
' only stores a value for a style or template to bind to. The static constructor points WPF at the
' default style keyed by IBtn.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Public Class IBtn
    Inherits Button
    ''' <summary>
    ''' Each Register call names the property with the same string as its wrapper property. XAML and
    ''' bindings find it by that string, so renaming one without the other breaks them.
    ''' </summary>
    Public Shared ReadOnly FlashLightProperty As DependencyProperty = DependencyProperty.Register("FlashLight", GetType(Boolean), GetType(IBtn), New PropertyMetadata(False))
    ''' <summary>
    ''' XAML, bindings and styles set dependency properties through SetValue directly and skip these
    ''' wrappers, so code added to a setter would not run for them.
    ''' </summary>
    Public Property FlashLight As Boolean
       
        Get
            ' GetValue returns Object, and this Return relies on VB's implicit conversion. That
            ' works because SetValue refuses values that are not of the registered type.
            Return GetValue(FlashLightProperty)
        End Get

        Set(ByVal value As Boolean)
            SetValue(FlashLightProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Registered without metadata, so ImageBg is Nothing until it is set.
    ''' </summary>
    Public Shared ReadOnly ImageBgProperty As DependencyProperty = DependencyProperty.Register("ImageBg", GetType(ImageSource), GetType(IBtn))
    Public Property ImageBg As ImageSource
        Get
            Return GetValue(ImageBgProperty)
        End Get
        Set(ByVal value As ImageSource)
            SetValue(ImageBgProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Pressed state defaults to white on dark blue and hover to white on royal blue, for every
    ''' instance that sets no value of its own.
    ''' </summary>
    Public Shared ReadOnly PressedBackgroundProperty As DependencyProperty = DependencyProperty.Register("PressedBackground", GetType(Brush), GetType(IBtn), New PropertyMetadata(Brushes.DarkBlue))
    Public Property PressedBackground As Brush

        Get
            Return GetValue(PressedBackgroundProperty)
        End Get

        Set(ByVal value As Brush)
            SetValue(PressedBackgroundProperty, value)
        End Set
    End Property

    Public Shared ReadOnly PressedForegroundProperty As DependencyProperty = DependencyProperty.Register("PressedForeground", GetType(Brush), GetType(IBtn), New PropertyMetadata(Brushes.White))
    Public Property PressedForeground As Brush

       Get
            Return GetValue(PressedForegroundProperty)
        End Get

        Set(ByVal value As Brush)
            SetValue(PressedForegroundProperty, value)
        End Set
    End Property
    Public Shared ReadOnly MouseOverBackgroundProperty As DependencyProperty = DependencyProperty.Register("MouseOverBackground", GetType(Brush), GetType(IBtn), New PropertyMetadata(Brushes.RoyalBlue))
    Public Property MouseOverBackground As Brush

       Get
            Return GetValue(MouseOverBackgroundProperty)
        End Get

        Set(ByVal value As Brush)
            SetValue(MouseOverBackgroundProperty, value)
        End Set
    End Property
    Public Shared ReadOnly MouseOverForegroundProperty As DependencyProperty = DependencyProperty.Register("MouseOverForeground", GetType(Brush), GetType(IBtn), New PropertyMetadata(Brushes.White))
    Public Property MouseOverForeground As Brush

     Get
            Return GetValue(MouseOverForegroundProperty)
        End Get

        Set(ByVal value As Brush)
            SetValue(MouseOverForegroundProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' The default icon is the single character at code point &amp;HF019, which lies in Unicode's
    ''' private-use range. It shows as a glyph only in a font that maps it.
    ''' </summary>
    Public Shared ReadOnly MIconProperty As DependencyProperty = DependencyProperty.Register("MIcon", GetType(String), GetType(IBtn), New PropertyMetadata(CStr(ChrW(&HF019))))
    Public Property MIcon As String
        Get
            Return GetValue(MIconProperty)
        End Get

        Set(ByVal value As String)
            SetValue(MIconProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' The default must be an Integer to match the registered type; a Double such as 20.0 would
    ''' make Register throw.
    ''' </summary>
    Public Shared ReadOnly FIconSizeProperty As DependencyProperty = DependencyProperty.Register("FIconSize", GetType(Integer), GetType(IBtn), New PropertyMetadata(20))
    Public Property FIconSize As Integer

        Get
            Return GetValue(FIconSizeProperty)
        End Get

        Set(ByVal value As Integer)
            SetValue(FIconSizeProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Thickness takes left, top, right, bottom, so the default is 0 left, 1 top, 3 right and 1
    ''' bottom.
    ''' </summary>
    Public Shared ReadOnly FIconMarginProperty As DependencyProperty = DependencyProperty.Register("FIconMargin", GetType(Thickness), GetType(IBtn), New PropertyMetadata(New Thickness(0, 1, 3, 1)))
    Public Property FIconMargin As Thickness

      Get
            Return GetValue(FIconMarginProperty)
        End Get

        Set(ByVal value As Thickness)
            SetValue(FIconMarginProperty, value)
        End Set
    End Property

    Public Shared ReadOnly AllowsAnimationProperty As DependencyProperty = DependencyProperty.Register("AllowsAnimation", GetType(Boolean), GetType(IBtn), New PropertyMetadata(True))
    Public Property AllowsAnimation As Boolean

       Get
            Return GetValue(AllowsAnimationProperty)
        End Get

        Set(ByVal value As Boolean)
            SetValue(AllowsAnimationProperty, value)
        End Set
    End Property

    Public Shared ReadOnly CornerRadiusProperty As DependencyProperty = DependencyProperty.Register("CornerRadius", GetType(CornerRadius), GetType(IBtn), New PropertyMetadata(New CornerRadius(2)))
    Public Property CornerRadius As CornerRadius

     Get
            Return GetValue(CornerRadiusProperty)
        End Get

        Set(ByVal value As CornerRadius)
            SetValue(CornerRadiusProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ContentDecorationsProperty As DependencyProperty = DependencyProperty.Register("ContentDecorations", GetType(TextDecorationCollection), GetType(IBtn), New PropertyMetadata(Nothing))
    Public Property ContentDecorations As TextDecorationCollection

        Get
            Return GetValue(ContentDecorationsProperty)
        End Get

        Set(value As TextDecorationCollection)
            SetValue(ContentDecorationsProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Runs once before IBtn is first used. Overriding DefaultStyleKey makes WPF look for the
    ''' default style keyed by the IBtn type instead of Button's; without it the control takes
    ''' Button's default style.
    ''' </summary>
    Shared Sub New()
        Button.DefaultStyleKeyProperty.OverrideMetadata(GetType(IBtn), New FrameworkPropertyMetadata(GetType(IBtn)))
    End Sub
End Class
