''' <summary>
''' Converts each button click, and the pointer leaving the panel, into a fixed string code raised
''' through ReAction, so the host handles every action in one handler.
''' </summary>
Public Class Adjust
    Public Event ReAction(Act As String)
    Private Sub AdjustC_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("AjC")
    End Sub
    Private Sub DigeColor_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("CoG")
    End Sub
    Private Sub TextColor_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("CoT")
    End Sub
    ''' <summary>
    ''' Passes on any code it receives unchanged, so the host cannot tell it apart from this
    ''' control's own codes.
    ''' </summary>
    Private Sub UpDown_ReAction(A As String)
        RaiseEvent ReAction(A)
    End Sub
    Private Sub AdjustG_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("AjG")
    End Sub
    Private Sub AdjustL_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("AjL")
    End Sub
    Private Sub StackPanel_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        RaiseEvent ReAction("HideAj")
    End Sub
End Class
