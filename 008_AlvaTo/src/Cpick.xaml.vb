' Hosts the color control Cp in a window that can be dragged by pressing inside Cp. SelColor reads
' and writes Cp's value directly, and Cp's ReColor is raised again to listeners. A "Close" request
' from Cp goes through Close, which the Closing handler turns into hiding.
Imports System.Windows
Imports System.Windows.Input
Imports MoluControls
Partial Public Class Cpick
    Inherits MoluControls.WindowBase

    Public Event ReColor(CS As CyvoTo.颜色.色彩)

    Public Property SelColor As CyvoTo.颜色.色彩
        Set(value As CyvoTo.颜色.色彩)
            Cp.SelColor = value
        End Set
        Get
            Return Cp.SelColor
        End Get
    End Property

    Private Sub Cpick_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        MyBase.OnMouseLeftButtonDown(e)
        Dim relativePosition As Point = e.GetPosition(Cp)


        ' 检查按下位置是否在子元素内
        If e.LeftButton = MouseButtonState.Pressed AndAlso relativePosition.X >= 0 AndAlso relativePosition.X < Cp.ActualWidth AndAlso relativePosition.Y >= 0 AndAlso relativePosition.Y < Cp.ActualHeight Then
            Me.DragMove()
        End If

    End Sub

    ''' <summary>
    ''' Only "Close" is acted on, and it goes through Cpick_Closing, so the window is hidden and can
    ''' be shown again.
    ''' </summary>
    Private Sub Cp_ReAction(A As String)
        Select Case A
            Case "Close"
                Me.Close()
        End Select
    End Sub

    Private Sub Cpick_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Hidden, not closed, so the main window can show it again.
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub Cp_ReColor(CS As CyvoTo.颜色.色彩)
        RaiseEvent ReColor(CS)
    End Sub

    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        ' Keeps the window topmost only while it is visible.
        If Visibility = Visibility.Visible = True Then
            Topmost = True
            Return

        Else

            Topmost = False
        End If
    End Sub

End Class
