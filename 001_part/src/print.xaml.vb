' Forwards print and save requests, with the selected page index, to the owner through ReAct, and
' exposes the status label's text. Closing hides the window instead of destroying it. Each
' activation rebuilds the page list from the shared PageCount.
Imports CyvoTo
Imports RalnoLio
Imports FenmetraControls.WindowBase
Imports System.Printing
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Linq.Enumerable
Imports System.Windows.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Interop
Partial Public Class PrintWindow
  Public Event ReAct(a As String, p As Int32)
#Region "打印"

    Public Property StatusText As String
        Get
            Return StatusLabel.Text
        End Get
        Set(ByVal value As String)
            StatusLabel.Text = value
        End Set
    End Property
#End Region

    Private Sub Print_Click(sender As Object, e As RoutedEventArgs)
        ' Index 0 is the "全部" (all) entry and index n is page n, because Print_Activated adds the
        ' items in that order.
        RaiseEvent ReAct("Print", PrintPn.SelectedIndex)
    End Sub

    Private Sub PrintView_Click(sender As Object, e As RoutedEventArgs)
        ' This sends lowercase "save", unlike FormBox's "Save".
        RaiseEvent ReAct("save", PrintPn.SelectedIndex)
    End Sub

    Private Sub Print_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.Hide()
        ' Cancelling the close keeps this instance alive, so it can be shown again.
        e.Cancel = True
    End Sub

    Private Sub Print_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' The list is rebuilt on every activation so a changed PageCount appears; for example,
        ' PageCount 3 gives 全部, 第1页, 第2页, 第3页.
        Dim PList As New ObjectModel.ObservableCollection(Of PageNum)
        Dim Pn As New PageNum With {.ID = 0, .Info = "全部"}
        PList.Add(Pn)
        For i = 1 To PageCount
            Dim p As New PageNum With {.ID = i, .Info = "第" & i & "页"}
            PList.Add(p)
        Next
        PrintPn.ItemsSource = PList
        PrintPn.SelectedValuePath = "ID"
        PrintPn.DisplayMemberPath = "Info"
    End Sub

    Private Delegate Sub DoPrintMethod(pdlg As PrintDialog, paginator As Documents.DocumentPaginator)
End Class
