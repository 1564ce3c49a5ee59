' A WPF user control whose visual content is built from its XAML by InitializeComponent. It
' exposes seven dependency properties that the markup and outside callers can bind or style. Each
' CLR wrapper only forwards to GetValue or SetValue. No property has a change callback, so setting
' one never alters another.
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Charbox.xaml 的交互逻辑
''' </summary>
Public Class CharBox : Inherits UserControl
    ''' <summary>
    ''' Dige and WenziOp default to 1.0 and Kongxin to 0.5, the same defaults as Cbox's DigOpc,
    ''' WinOpc and KLine.
    ''' </summary>
    Public Shared ReadOnly DigeProperty As DependencyProperty = DependencyProperty.Register("Dige", GetType(Double), GetType(CharBox), New FrameworkPropertyMetadata(1.0))
    ''' <summary>
    ''' Mige and Tiange default to Hidden, which still reserves layout space, unlike Cbox's Visible
    ''' defaults for its Visibility properties.
    ''' </summary>
    Public Shared ReadOnly MigeProperty As DependencyProperty = DependencyProperty.Register("Mige", GetType(Visibility), GetType(CharBox), New FrameworkPropertyMetadata(Visibility.Hidden))
    Public Shared ReadOnly TiangeProperty As DependencyProperty = DependencyProperty.Register("Tiange", GetType(Visibility), GetType(CharBox), New FrameworkPropertyMetadata(Visibility.Hidden))
    Public Shared ReadOnly WeiyiProperty As DependencyProperty = DependencyProperty.Register("Weiyi", GetType(Thickness), GetType(CharBox), New FrameworkPropertyMetadata(New Windows.Thickness(0, 0, 0, 0)))
    Public Shared ReadOnly KongxinProperty As DependencyProperty = DependencyProperty.Register("Kongxin", GetType(Double), GetType(CharBox), New FrameworkPropertyMetadata(0.5))
    Public Shared ReadOnly WenziOpProperty As DependencyProperty = DependencyProperty.Register("WenziOp", GetType(Double), GetType(CharBox), New FrameworkPropertyMetadata(1.0))
    ''' <summary>
    ''' Registered under the name InPut, with a single space as its default.
    ''' </summary>
    Public Shared ReadOnly InputProperty As DependencyProperty = DependencyProperty.Register("InPut", GetType(String), GetType(CharBox), New FrameworkPropertyMetadata(" "))
    ''' <summary>
    ''' InitializeComponent loads the XAML content and wires its named elements, so any code added
    ''' here that touches those elements must follow this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property Dige As Double
        Get
            Return GetValue(DigeProperty)
        End Get
        Set(ByVal Value As Double)
            SetValue(DigeProperty, Value)
        End Set
    End Property
    Public Property Mige As Visibility
        Get
            Return GetValue(MigeProperty)
        End Get
        Set(ByVal Value As Visibility)
            SetValue(MigeProperty, Value)
        End Set
    End Property
    Public Property Tiange As Visibility
        Get
            Return GetValue(TiangeProperty)
        End Get
        Set(ByVal Value As Visibility)
            SetValue(TiangeProperty, Value)
        End Set
    End Property

    Public Property Weiyi As Thickness
        Get
            Dim Value = GetValue(WeiyiProperty)
            ' GetValue on a Thickness property returns a boxed Thickness, which CType unboxes.
            If Value Is Nothing Then Return Nothing
            Return CType(Value, Thickness)
        End Get
        Set(ByVal Value As Thickness)
            SetValue(WeiyiProperty, Value)
        End Set
    End Property
    Public Property Kongxin As Double
        Get
            Return GetValue(KongxinProperty)
        End Get
        Set(ByVal Value As Double)
            SetValue(KongxinProperty, Value)
        End Set
    End Property
    Public Property WenziOp As Double
        Get
            Return GetValue(WenziOpProperty)
        End Get
        Set(ByVal Value As Double)
            SetValue(WenziOpProperty, Value)
        End Set
    End Property
    Public Property Input As String
        Get
            ' String is a reference type, so Nothing can be stored and is returned unchanged,
            ' unlike the value-type properties above.
            Return GetValue(InputProperty)
        End Get
        Set(ByVal Value As String)
            SetValue(InputProperty, Value)
        End Set
    End Property
End Class
