' Partial code-behind for a user control; its Loaded handler does no work.
Imports System.Windows.Controls
Imports CyvoTo

Partial Public Class A4Page
    Inherits UserControl
    Private Sub A4Page_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded

    End Sub

End Class
