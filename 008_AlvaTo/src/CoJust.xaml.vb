' Code-behind that turns a mouse-leave on the panel and clicks on two color buttons into string
' codes raised through ReAction, so whichever host subscribes does the work.
Imports System.Windows
Imports System.Windows.Controls
Imports MoluControls
Public Class CoJust
 Public Shadows Event ReAction(Act As String)
    Private Sub StackPanel_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        RaiseEvent ReAction("HideCj")
    End Sub

    Private Sub DigeColor_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("CoG")
    End Sub

    Private Sub TextColor_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("CoT")
    End Sub
End Class
