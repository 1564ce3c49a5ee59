' Window that turns Topmost on when its Visibility is Visible and off for any other visibility
' change.
Imports System.Windows

Partial Public Class 扫码加微信
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Me.Visibility = Windows.Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub
End Class
