Imports System.Windows

''' <summary>
''' Tip control whose look comes only from its default style. IsActive defaults to False, and
''' neither property has a callback.
''' </summary>
Public Class Mtips
    Inherits System.Windows.Controls.Control

    Public Shared ReadOnly IsActiveProperty As DependencyProperty
    Public Shared ReadOnly ContentProperty As DependencyProperty

    Shared Sub New()
        IsActiveProperty = DependencyProperty.Register("IsActive", GetType(Boolean), GetType(Mtips), New PropertyMetadata(False))
        ContentProperty = DependencyProperty.Register("Content", GetType(String), GetType(Mtips), New PropertyMetadata("测试中"))

        'This OverrideMetadata call tells the system that this element wants to provide a style that is different than its base class.
        'This style is defined in themes\generic.xaml
        DefaultStyleKeyProperty.OverrideMetadata(GetType(Mtips), New FrameworkPropertyMetadata(GetType(Mtips)))
    End Sub

    Public Property IsActive() As Boolean
        Get
            Return CType(GetValue(IsActiveProperty), Boolean)
        End Get
        Set(ByVal value As Boolean)
            SetValue(IsActiveProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Content is typed String, so only text can be shown.
    ''' </summary>
    Public Property Content() As String
        Get
            Return CType(GetValue(ContentProperty), String)
        End Get
        Set(ByVal value As String)
            SetValue(ContentProperty, value)
        End Set
    End Property

End Class
