''' <summary>
''' A window whose two mouse-move handlers have empty bodies, so moving the mouse over those
''' elements changes nothing.
''' </summary>
Public Class NewAlign
    Inherits FenmetraControls.WindowBase
    Private Sub WarpColor_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)

    End Sub

    Private Sub Cbox_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs)

    End Sub
End Class
