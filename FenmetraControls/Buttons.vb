' Written for this project from its callers: the maker's FenmetraControls library can't be had.
' Templates are in Themes/Generic.xaml.

''' <summary>Registers dependency properties of the buttons in one line each.</summary>
Friend Module Dp
    Function Reg(name As String, t As Type, owner As Type, def As Object, Optional changed As PropertyChangedCallback = Nothing) As DependencyProperty
        Return DependencyProperty.Register(name, t, owner, New FrameworkPropertyMetadata(def, changed))
    End Function
End Module

''' <summary>A button with an icon-font glyph (MIcon, a code in hex or the character), an image (ContentF),
''' a caption under it (MText), round corners and a click effect.</summary>
Public Class MButton
    Inherits Button

    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(GetType(MButton), New FrameworkPropertyMetadata(GetType(MButton)))
    End Sub

    Public Shared ReadOnly MIconProperty As DependencyProperty = Reg("MIcon", GetType(String), GetType(MButton), "")
    Public Shared ReadOnly FIconSizeProperty As DependencyProperty = Reg("FIconSize", GetType(Double), GetType(MButton), 16.0)
    Public Shared ReadOnly ContentFProperty As DependencyProperty = Reg("ContentF", GetType(ImageSource), GetType(MButton), Nothing)
    Public Shared ReadOnly CornerRadiusProperty As DependencyProperty = Reg("CornerRadius", GetType(CornerRadius), GetType(MButton), New CornerRadius(0))
    Public Shared ReadOnly MClickEffectProperty As DependencyProperty = Reg("MClickEffect", GetType(Boolean), GetType(MButton), False)
    Public Shared ReadOnly MTextProperty As DependencyProperty = Reg("MText", GetType(String), GetType(MButton), "")
    Public Shared ReadOnly MSideHTypeProperty As DependencyProperty = Reg("MSideHType", GetType(String), GetType(MButton), "T")
    Public Shared ReadOnly MToolTipProperty As DependencyProperty = Reg("MToolTip", GetType(String), GetType(MButton), "",
        Sub(d, e) CType(d, FrameworkElement).ToolTip = If(String.IsNullOrEmpty(e.NewValue), Nothing, e.NewValue))

    ''' <summary>Icon: a code in hex ("F13F") or the glyph itself.</summary>
    Public Property MIcon As String
        Get
            Return GetValue(MIconProperty)
        End Get
        Set(value As String)
            SetValue(MIconProperty, value)
        End Set
    End Property
    Public Property FIconSize As Double
        Get
            Return GetValue(FIconSizeProperty)
        End Get
        Set(value As Double)
            SetValue(FIconSizeProperty, value)
        End Set
    End Property
    ''' <summary>Image shown before the content.</summary>
    Public Property ContentF As ImageSource
        Get
            Return GetValue(ContentFProperty)
        End Get
        Set(value As ImageSource)
            SetValue(ContentFProperty, value)
        End Set
    End Property
    Public Property CornerRadius As CornerRadius
        Get
            Return GetValue(CornerRadiusProperty)
        End Get
        Set(value As CornerRadius)
            SetValue(CornerRadiusProperty, value)
        End Set
    End Property
    ''' <summary>Whether the button shrinks a little while pressed.</summary>
    Public Property MClickEffect As Boolean
        Get
            Return GetValue(MClickEffectProperty)
        End Get
        Set(value As Boolean)
            SetValue(MClickEffectProperty, value)
        End Set
    End Property
    ''' <summary>Caption under the icon.</summary>
    Public Property MText As String
        Get
            Return GetValue(MTextProperty)
        End Get
        Set(value As String)
            SetValue(MTextProperty, value)
        End Set
    End Property
    ''' <summary>Side of the icon: "L" left, "R" right, "B" bottom, else top.</summary>
    Public Property MSideHType As String
        Get
            Return GetValue(MSideHTypeProperty)
        End Get
        Set(value As String)
            SetValue(MSideHTypeProperty, value)
        End Set
    End Property
    Public Property MToolTip As String
        Get
            Return GetValue(MToolTipProperty)
        End Get
        Set(value As String)
            SetValue(MToolTipProperty, value)
        End Set
    End Property
    Public Property MMaxWidth As Double
        Get
            Return MaxWidth
        End Get
        Set(value As Double)
            MaxWidth = value
        End Set
    End Property
    Public Property MMinWidth As Double
        Get
            Return MinWidth
        End Get
        Set(value As Double)
            MinWidth = value
        End Set
    End Property
    Public Property MMaxHeight As Double
        Get
            Return MaxHeight
        End Get
        Set(value As Double)
            MaxHeight = value
        End Set
    End Property
    Public Property MMinHeight As Double
        Get
            Return MinHeight
        End Get
        Set(value As Double)
            MinHeight = value
        End Set
    End Property
End Class

''' <summary>A flat button with an icon-font glyph before its content and its own hover foreground.</summary>
Public Class FButton
    Inherits Button

    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(GetType(FButton), New FrameworkPropertyMetadata(GetType(FButton)))
    End Sub

    Public Shared ReadOnly FIconProperty As DependencyProperty = Reg("FIcon", GetType(String), GetType(FButton), "")
    Public Shared ReadOnly FIconMarginProperty As DependencyProperty = Reg("FIconMargin", GetType(Thickness), GetType(FButton), New Thickness(0, 0, 4, 0))
    Public Shared ReadOnly ContentFProperty As DependencyProperty = Reg("ContentF", GetType(ImageSource), GetType(FButton), Nothing)
    Public Shared ReadOnly MouseOverForegroundProperty As DependencyProperty = Reg("MouseOverForeground", GetType(Brush), GetType(FButton), Nothing)

    ''' <summary>Icon: a code in hex or the glyph itself.</summary>
    Public Property FIcon As String
        Get
            Return GetValue(FIconProperty)
        End Get
        Set(value As String)
            SetValue(FIconProperty, value)
        End Set
    End Property
    Public Property FIconMargin As Thickness
        Get
            Return GetValue(FIconMarginProperty)
        End Get
        Set(value As Thickness)
            SetValue(FIconMarginProperty, value)
        End Set
    End Property
    ''' <summary>Image shown before the content.</summary>
    Public Property ContentF As ImageSource
        Get
            Return GetValue(ContentFProperty)
        End Get
        Set(value As ImageSource)
            SetValue(ContentFProperty, value)
        End Set
    End Property
    Public Property MouseOverForeground As Brush
        Get
            Return GetValue(MouseOverForegroundProperty)
        End Get
        Set(value As Brush)
            SetValue(MouseOverForegroundProperty, value)
        End Set
    End Property
End Class

''' <summary>An image button: shows ImageBg filling it, and carries an Id.</summary>
Public Class IButton
    Inherits Button

    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(GetType(IButton), New FrameworkPropertyMetadata(GetType(IButton)))
    End Sub

    Public Shared ReadOnly ImageBgProperty As DependencyProperty = Reg("ImageBg", GetType(ImageSource), GetType(IButton), Nothing)
    Public Property Id As Integer
    Public Property ImageBg As ImageSource
        Get
            Return GetValue(ImageBgProperty)
        End Get
        Set(value As ImageSource)
            SetValue(ImageBgProperty, value)
        End Set
    End Property
End Class

''' <summary>Turns an icon code in hex into its glyph (see Main.图标输入).</summary>
Public Class IconConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        Return Main.图标输入(TryCast(value, String))
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
