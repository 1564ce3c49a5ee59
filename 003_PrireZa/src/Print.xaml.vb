' Print-options window that reports the user's choice through ReAct as "Print" or "save" plus the
' selected page index. Each activation rebuilds the page picker from Com.Pnum. Closing only hides
' the window, so one instance can be shown repeatedly, and the host can update its Sta text.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents

Public Class Print
    Inherits FenmetraControls.WindowBase

    Public Event ReAct(ByVal str As String, ByVal p As Integer)

    Public Property Sta As String
        Get
            Return ReSta.Text
        End Get
        Set(value As String)
            ReSta.Text = value
        End Set
    End Property

    Private Sub Print_Click(sender As Object, e As RoutedEventArgs)
        ' The index equals the item's ID because the list is built in order from 0; with Pnum 3,
        ' index 0 means all pages and 1 to 3 a single page, while no selection gives -1.
        RaiseEvent ReAct("Print", PrintPn.SelectedIndex)
    End Sub

    Private Sub PrintView_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAct("save", PrintPn.SelectedIndex)
    End Sub

    Private Sub Print_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        MyBase.Hide()
        ' Cancelling the close keeps the window and its handlers alive for the next Show.
        e.Cancel = True
    End Sub

    Private Sub Print_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Rebuilt on every activation so that a changed Com.Pnum is reflected.
        Dim pages As New ObservableCollection(Of CyvoTo.PageNum)
        Dim all As New CyvoTo.PageNum With {.ID = 0, .Info = "全部"}
        pages.Add(all)
        For i As Integer = 1 To Com.Pnum
            Dim pn As New CyvoTo.PageNum With {.ID = i, .Info = "第" & i & "页"}
            pages.Add(pn)
        Next
        PrintPn.ItemsSource = pages
        PrintPn.SelectedValuePath = "ID"
        PrintPn.DisplayMemberPath = "Info"
    End Sub

    Private Delegate Sub DoPrintMethod(ByVal pdlg As PrintDialog, ByVal paginator As DocumentPaginator)
End Class
