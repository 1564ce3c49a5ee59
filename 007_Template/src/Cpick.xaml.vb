' Wraps Cp in a window that the user can drag. A left press inside Cp's bounds starts DragMove,
' the action "Close" closes the window, and each colour Cp_ReColor gets is raised again as
' ReColor. SelColor reads and writes Cp.SelColor directly, so the window stores no colour itself.
Imports System.Windows, System.Windows.Media, System.Windows.Controls, System.Windows.Shapes, System.Windows.Input, System.Windows.Media.Animation
Imports System.ComponentModel, System.Reflection, System.Text.RegularExpressions, System.Xml

Partial Public Class Copick
    Inherits MoluControls.WindowBase

    Public Property SelColor As CyvoTo.颜色.色彩
        Get
            Return Cp.SelColor
        End Get
        Set(ByVal i As CyvoTo.颜色.色彩)
            Cp.SelColor = i
        End Set
    End Property
    Private Sub Cpick_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        MyBase.OnMouseLeftButtonDown(e)
        Dim pos As Point = e.GetPosition(Cp)
        ' The bounds use Cp's own coordinates, so a press at (-1, 5) or exactly at ActualWidth is
        ' outside and does not drag.
        If e.LeftButton = MouseButtonState.Pressed AndAlso pos.X >= 0 AndAlso pos.X < Cp.ActualWidth AndAlso pos.Y >= 0 AndAlso pos.Y < Cp.ActualHeight Then
            MyBase.DragMove()
        End If
    End Sub

    Private Sub Cp_ReAction(A As String)
        Select Case A
            Case "Close"
                MyBase.Close()
        End Select
    End Sub
    Public Event ReColor(CS As CyvoTo.颜色.色彩)
    Private Sub Cp_ReColor(CS As CyvoTo.颜色.色彩)
        RaiseEvent ReColor(CS)
    End Sub

End Class
