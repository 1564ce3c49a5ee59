' Code-behind for a status button whose MButton and 取消 click handlers are empty.
Imports System.Windows
Imports System.Windows.Threading
Imports CyvoTo
Imports FenmetraControls

Public Class 状态按钮

    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub 取消_Click(sender As Object, e As RoutedEventArgs)

    End Sub


End Class
