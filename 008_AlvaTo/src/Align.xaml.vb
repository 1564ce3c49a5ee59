' Relays offset changes from the two child controls, MoveTxt and MoveGrid, to the owner as MoveVal
' tagged "TXT" or "GRID". The two properties push offsets set by the owner down into the matching
' control. Closing only hides the window, so the same instance can be shown again.
Imports System.ComponentModel
Imports System.Windows
Imports MoluControls

Public Class Align
    Inherits WindowBase
    '向上层传递原点偏移的事件
    Public Event MoveVal(ByVal typ As String, ByVal xy As Point)
    Private _DFXY_TXT As Point = New Point(0, 0)
    Private _DFXY_GRID As Point = New Point(0, 0)

    Public Property DFXY_TXT As Point
        Get
            Return _DFXY_TXT
        End Get
        Set(value As Point)
            _DFXY_TXT = value
            ' The getter returns the stored field, not the control's DFXY, so both are updated
            ' together here.
            MoveTxt.DFXY = value
        End Set
    End Property

    Public Property DFXY_GRID As Point
        Get
            Return _DFXY_GRID
        End Get
        Set(value As Point)
            _DFXY_GRID = value
            MoveGrid.DFXY = value
        End Set
    End Property

    Private Sub MoveTxt_ReMove(XY As String, Val As Point) Handles MoveTxt.ReMove
        ' The control's XY string is dropped; only the point and the fixed tag reach listeners.
        RaiseEvent MoveVal("TXT", Val)
    End Sub
    Private Sub MoveGrid_ReMove(XY As String, Val As Point) Handles MoveGrid.ReMove
        RaiseEvent MoveVal("GRID", Val)
    End Sub

    Private Sub Align_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
    End Sub
    Private Sub Align_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        Me.Hide()
        ' Cancelling the close keeps the window usable after Hide.
        e.Cancel = True
    End Sub
End Class
