''' <summary>
''' Mouse-preview handler class whose move and left-button-down handlers currently do nothing.
''' </summary>
Public Class CVBox
    Private Sub Cp_014_PreviewMouseMove(sender As Object, e As Windows.Input.MouseEventArgs)

    End Sub

    Private Sub Cp_014_PreviewMouseLeftButtonDown(sender As Object, e As Windows.Input.MouseButtonEventArgs)

    End Sub
End Class
