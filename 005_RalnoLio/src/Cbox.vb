' Defines a lookless WPF control whose only code is a set of dependency properties for a template
' to bind to: three Visibility flags, a Size, two Booleans, two opacities, a line value, a text
' string and a Thickness. Each CLR property forwards to GetValue or SetValue, so XAML, styles,
' bindings and code all read and write the same stored values. The one link between properties is
' that changing ShiTi drives KLine to 0.5 or 0.0. The shared constructor points the default style
' key at this type, so the control's look comes from a style keyed by Cbox.
Imports System.Windows
Imports System.Windows.Controls

Friend Class Cbox : Inherits Control
    ''' <summary>
    ''' Registered without metadata, so each of these three Visibility properties defaults to the
    ''' enum's zero value, Visible.
    ''' </summary>
    Public Shared ReadOnly HuixianProperty As DependencyProperty = DependencyProperty.Register("Hixian", GetType(Visibility), GetType(Cbox))
    Public Shared ReadOnly MixianProperty As DependencyProperty = DependencyProperty.Register("Mixian", GetType(Visibility), GetType(Cbox))
    Public Shared ReadOnly TianxianProperty As DependencyProperty = DependencyProperty.Register("Tixian", GetType(Visibility), GetType(Cbox))
    ''' <summary>
    ''' With no metadata, Hui defaults to a zero-width, zero-height Size.
    ''' </summary>
    Public Shared ReadOnly HuiProperty As DependencyProperty = DependencyProperty.Register("Hui", GetType(Size), GetType(Cbox))


    ''' <summary>
    ''' The dependency property system rejects values of other types at SetValue, so the implicit
    ''' Object-to-Visibility conversion in each getter always receives a Visibility.
    ''' </summary>
    Public Property Hixian As Visibility
        Get
            Return GetValue(HuixianProperty)
        End Get
        Set(ByVal value As Visibility)
            SetValue(HuixianProperty, value)
        End Set
    End Property
    Public Property Mixian As Visibility
        Get
            Return GetValue(MixianProperty)
        End Get
        Set(ByVal value As Visibility)
            SetValue(MixianProperty, value)
        End Set
    End Property
    Public Property Tixian As Visibility
        Get
            Return GetValue(TianxianProperty)
        End Get
        Set(ByVal value As Visibility)
            SetValue(TianxianProperty, value)
        End Set
    End Property
    Public Property Hui As Size
        Get
            Dim Value = GetValue(HuiProperty)
            If Value Is Nothing Then Return Nothing
            Return CType(Value, Size)
        End Get
        Set(ByVal Value As Size)
            SetValue(HuiProperty, Value)
        End Set
    End Property

    ''' <summary>
    ''' Enable and Show both default to True, so the control starts enabled and shown unless a
    ''' style, binding or caller changes them.
    ''' </summary>
    Public Shared ReadOnly EnableProperty As DependencyProperty = DependencyProperty.Register("Enable", GetType(Boolean), GetType(Cbox), New FrameworkPropertyMetadata(True))
    Public Property Enable As Boolean
        Get
            Return GetValue(EnableProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(EnableProperty, value)
        End Set
    End Property
    Public Shared ReadOnly ShowProperty As DependencyProperty = DependencyProperty.Register("Show", GetType(Boolean), GetType(Cbox), New FrameworkPropertyMetadata(True))
    Public Property Show As Boolean
        Get
            Return GetValue(ShowProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(ShowProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The default True matches KLine's default of 0.5, and the changed callback does not run for a
    ''' default value, so the two start consistent.
    ''' </summary>
    Public Shared ReadOnly ShiTiProperty As DependencyProperty = DependencyProperty.Register("ShiTi", GetType(Boolean), GetType(Cbox), New FrameworkPropertyMetadata(True, AddressOf OnShiTiChanged))
    Private Shared Sub OnShiTiChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' The callback runs only when the effective value changes: True to False sets KLine to
        ' 0.0, and False to True sets it to 0.5.
        CType(d, Cbox).KLine = If(CBool(e.NewValue), 0.5, 0.0)
    End Sub
    Public Property ShiTi As Boolean
        Get
            Return GetValue(ShiTiProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(ShiTiProperty, value)
            ' KLine follows ShiTi through this CLR setter. Setting ShiTiProperty through
            ' SetValue, styles or bindings updates KLine through the property-changed callback.
            If value Then
                ' Because this write happens on every setter call, it also covers an unchanged
                ' value. For example, if KLine was set directly to 0.2 and ShiTi = True is
                ' assigned again, the callback does not fire but this line restores 0.5.
                KLine = 0.5
            Else
                KLine = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' A value written straight to KLine lasts only until ShiTi next changes or its CLR setter is
    ''' called.
    ''' </summary>
    Public Shared ReadOnly KLineProperty As DependencyProperty = DependencyProperty.Register("KLine", GetType(Double), GetType(Cbox), New FrameworkPropertyMetadata(0.5))
    Public Property KLine As Double
        Get
            Return GetValue(KLineProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(KLineProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Both opacity properties default to 1.0, which is fully opaque.
    ''' </summary>
    Public Shared ReadOnly DigOpcProperty As DependencyProperty = DependencyProperty.Register("DigOpc", GetType(Double), GetType(Cbox), New FrameworkPropertyMetadata(1.0))
    Public Property DigOpc As Double
        Get
            Return GetValue(DigOpcProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(DigOpcProperty, value)
        End Set
    End Property
    Public Shared ReadOnly WenOpcProperty As DependencyProperty = DependencyProperty.Register("WinOpc", GetType(Double), GetType(Cbox), New FrameworkPropertyMetadata(1.0))
    Public Property WinOpc As Double
        Get
            Return GetValue(WenOpcProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(WenOpcProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Str defaults to a single space, not an empty string. A caller may still store Nothing, since
    ''' String is a reference type.
    ''' </summary>
    Public Shared ReadOnly StrProperty As DependencyProperty = DependencyProperty.Register("Str", GetType(String), GetType(Cbox), New FrameworkPropertyMetadata(" "))
    Public Property Str As String
        Get
            Return CStr(GetValue(StrProperty))
        End Get
        Set(ByVal value As String)
            SetValue(StrProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' The default Thickness is zero on all four sides.
    ''' </summary>
    Public Shared ReadOnly WeiyiProperty As DependencyProperty = DependencyProperty.Register("Weiyi", GetType(Thickness), GetType(Cbox), New FrameworkPropertyMetadata(New Windows.Thickness(0, 0, 0, 0)))
    Public Property Weiyi As Thickness
        Get
            Dim Value = GetValue(WeiyiProperty)
            If Value Is Nothing Then Return Nothing
            Return CType(Value, Thickness)
        End Get
        Set(ByVal Value As Thickness)
            SetValue(WeiyiProperty, Value)
        End Set
    End Property

    ''' <summary>
    ''' Runs once, before this type is first used. Overriding DefaultStyleKey makes WPF look up the
    ''' implicit style keyed by GetType(Cbox) instead of Control's, so visuals and any use of these
    ''' properties come from that style's template.
    ''' </summary>
    Shared Sub New()
        FrameworkElement.DefaultStyleKeyProperty.OverrideMetadata(GetType(Cbox), New FrameworkPropertyMetadata(GetType(Cbox)))
    End Sub
End Class
