Imports System.Windows

''' <summary>
''' The main window: the text panel (FormBox) beside the pages (ScrollBox). "Bulid" puts the text on
''' the pages; "Save" and "Print" open the print window, whose choice the pages carry out.
''' </summary>
Class MainWindow
    Private WithEvents Pwin As New PrintWindow

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' This edition has no templates: the grid decides how many characters a sheet holds (Auto).
        Pages.AddGp(New Template.MainPanel With {.Ptype = "Auto", .底格 = Pages.Dige, .书写 = Pages.Shuxie, .可调 = "-1", .Pdpi = 200}, 1)
        Pages.ModiPageSize()
        Pages.ModiTool()
    End Sub

    Private Sub InBox_ReAction(A As String) Handles InBox.ReAction
        Select Case A
            Case "Bulid"
                Pages.Content = InBox.InputStr
                AppGlobals.PageCount = Math.Max(1, Math.Ceiling(Len(Pages.Content) / AppGlobals.NewP.Snum))
                Pages.ModiPcount(AppGlobals.PageCount)
                Pages.ModiCon(0)
            Case "Save", "Print"
                Pwin.Show()
        End Select
    End Sub

    Private Sub Pwin_ReAct(a As String, p As Integer) Handles Pwin.ReAct
        Select Case a
            Case "Print"
                Pages.PrintPanel(p, Pages.Orientation = "横向")
            Case "save"
                Pages.SavePanel(p)
        End Select
    End Sub

    ''' <summary>
    ''' The loading events come from ScrollBox's poller thread, so the overlay is set on the UI thread.
    ''' </summary>
    Private Sub Pages_ReAction(Act As String, msg As String) Handles Pages.ReAction
        Select Case Act
            Case "ShowLoading", "HideLoading"
                Dispatcher.BeginInvoke(Sub()
                                           Wait.Text = msg
                                           Wait.Visibility = If(Act = "ShowLoading", Visibility.Visible, Visibility.Hidden)
                                       End Sub)
            Case "Over"
                Pwin.Hide()
        End Select
    End Sub

    Private Sub Pages_RePrint(typ As String, str As String) Handles Pages.RePrint
        If typ = "Over" Then Pwin.Hide()
    End Sub

    ''' <summary>
    ''' The poller and the hidden print window would keep the process alive, so closing ends it.
    ''' </summary>
    Private Sub MainWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        End
    End Sub
End Class
