' Copies its text input into InputStr and reports each button click to listeners through the
' single ReAction event, which carries a command name.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation

Partial Public Class FormBox
  Public Property InputStr As String = ""
    Public Event ReAction(A As String)

    Private Sub Bulid_Click(sender As Object, e As RoutedEventArgs) Handles Bulid.Click
        RaiseEvent ReAction("Bulid")
    End Sub
    Private Sub Input_TextChanged(sender As Object, e As TextChangedEventArgs) Handles Input.TextChanged
        InputStr = Input.Text
    End Sub

    ''' <summary>
    ''' This has no Handles clause, so it runs only if the XAML wires it up.
    ''' </summary>
    Private Sub Save_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("Save")
    End Sub

    Private Sub Print_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("Print")
    End Sub
End Class
