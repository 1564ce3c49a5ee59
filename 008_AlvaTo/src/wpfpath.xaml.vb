' Window that stays topmost while its Visibility is Visible, and re-raises a command string
' received from a 指令面板 handler as its own 返回指令 event.
Imports System.Windows

Partial Public Class WpfPath
    Public Event 返回指令(m As String)
    Private Sub 指令面板_Loaded(sender As Object, e As Windows.RoutedEventArgs)
    End Sub
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Me.Visibility = Windows.Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub
    ''' <summary>
    ''' Passes the string on unchanged, so the owner of this window receives exactly what the panel
    ''' sent.
    ''' </summary>
    Private Sub 指令面板_返回指令(m As String)
        RaiseEvent 返回指令(m)
    End Sub
End Class
