' Animation helpers. DA runs a 100 ms number animation on any property path through a fresh
' Storyboard, and GridLen animates a grid row's height.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Namespace CyvoTo
Public Class 动画
    ''' <summary>
    ''' P names the animated property on O, for example PPATH.Height; From and To are absolute
    ''' values.
    ''' </summary>
    Shared Sub DA(O As DependencyObject, F As Double, T As Double, P As PropertyPath)

        Dim Sb As New Storyboard
        Dim D As New DoubleAnimation
        D.From = F
        D.To = T
        D.Duration = New Duration(TimeSpan.FromMilliseconds(100))
        Storyboard.SetTarget(D, O)
        Storyboard.SetTargetProperty(D, P)
        Sb.Children.Add(D)
        Sb.Begin()
    End Sub

    Class PPATH
        Public Shared Height As PropertyPath = New PropertyPath("Height")
    End Class

    ''' <summary>
    ''' Both ends are star lengths, so the row's share of the grid changes rather than its pixel
    ''' height. 耗时 is in seconds (default 1), and BeginAnimation replaces any animation already
    ''' running on that row's height.
    ''' </summary>
    Public Shared Sub GridLen(区域 As RowDefinition, From As Single, [To] As Single, Optional 耗时 As Single = 1)
        Dim anima As GridLengthAnimation = New GridLengthAnimation()

        anima.From = New GridLength(From, GridUnitType.Star)

        anima.To = New GridLength([To], GridUnitType.Star)

        anima.Duration = New Duration(TimeSpan.FromSeconds(耗时))

        区域.BeginAnimation(RowDefinition.HeightProperty, anima)
    End Sub
End Class
End Namespace
