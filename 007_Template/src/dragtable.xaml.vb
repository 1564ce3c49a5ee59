' Rebuilds a grid of Pbox cells whenever the control resizes. The number of cells comes from the
' Tbody area divided by Csize, and plist is kept in step with the tr panel's children.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Markup
Imports RalnoLio

Public Class DragTable
    Private plist As New List(Of Pbox)
    Public Property Csize As New Size(50, 50)

    Private Sub DragTable_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        Dim cw As Double = Me.Tbody.ActualWidth
        Dim ch As Double = Me.Tbody.ActualHeight

        ' CInt rounds to the nearest even integer, so 275 px / 50 = 5.5 gives 6 columns, and the
        ' cells may overflow the area.
        Dim W As Integer = CInt(cw / Csize.Width)
        Dim H As Integer = CInt(ch / Csize.Height)
        Dim C As Integer = W * H
        ' Both collections are cleared first so each resize replaces the cells rather than
        ' appending to them.
        plist.Clear()
        Me.tr.Children.Clear()
        For n = 0 To C - 1
            Dim t As New Pbox
            Me.tr.Children.Add(t)
            plist.Add(t)
        Next


    End Sub
End Class
