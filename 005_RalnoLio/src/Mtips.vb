' Declares a WPF control with no drawing code of its own, holding an IsActive flag and a Content
' text as dependency properties. A template found through its default style key binds to these
' properties.
Imports System.Windows
Imports System.Windows.Controls

Public Class Mtips
    Inherits Control

    Public Shared ReadOnly IsActiveProperty As DependencyProperty = DependencyProperty.Register("IsActive", GetType(Boolean), GetType(Mtips), New PropertyMetadata(False))
    Public Shared ReadOnly ContentProperty As DependencyProperty = DependencyProperty.Register("Content", GetType(String), GetType(Mtips), New PropertyMetadata("测试中"))
    Public Property IsActive As Boolean
        Get
            Return GetValue(IsActiveProperty)
        End Get
        Set(value As Boolean)
            SetValue(IsActiveProperty, value)
        End Set
    End Property
    Public Property Content As String
        Get
            Return GetValue(ContentProperty)
        End Get
        Set(value As String)
            SetValue(ContentProperty, value)
        End Set
    End Property

    Shared Sub New()
        ' Sets the default style key to Mtips itself, so WPF looks up a style keyed by this type
        ' in the theme resources instead of falling back to Control's style.
        DefaultStyleKeyProperty.OverrideMetadata(GetType(Mtips), New FrameworkPropertyMetadata(GetType(Mtips)))
    End Sub

End Class
