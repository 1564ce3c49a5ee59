Imports System.Windows
Imports System.Windows.Media.Animation

Namespace CyvoTo
''' <summary>
''' Animates a GridLength (a row or column size) from From to To; star values stay star values.
''' </summary>
Public Class GridLengthAnimation
    Inherits AnimationTimeline
    Public Shared ReadOnly FromProperty As DependencyProperty = DependencyProperty.Register("From", GetType(GridLength), GetType(GridLengthAnimation))
    Public Shared ReadOnly ToProperty As DependencyProperty = DependencyProperty.Register("To", GetType(GridLength), GetType(GridLengthAnimation))
    Public Property From As GridLength
        Get
            Return GetValue(FromProperty)
        End Get
        Set(value As GridLength)
            SetValue(FromProperty, value)
        End Set
    End Property
    Public Property [To] As GridLength
        Get
            Return GetValue(ToProperty)
        End Get
        Set(value As GridLength)
            SetValue(ToProperty, value)
        End Set
    End Property
    Public Overrides ReadOnly Property TargetPropertyType As Type
        Get
            Return GetType(GridLength)
        End Get
    End Property
    Protected Overrides Function CreateInstanceCore() As Freezable
        Return New GridLengthAnimation
    End Function
    Public Overrides Function GetCurrentValue(defaultOriginValue As Object, defaultDestinationValue As Object, animationClock As AnimationClock) As Object
        Dim a = From.Value, b = [To].Value
        Dim t = animationClock.CurrentProgress.GetValueOrDefault
        Return New GridLength(a + (b - a) * t, If([To].IsStar, GridUnitType.Star, GridUnitType.Pixel))
    End Function
End Class
End Namespace
