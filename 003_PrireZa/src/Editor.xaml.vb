' Edits text in which whitespace shows as a visible "□" marker, and hands it back with the markers
' turned into spaces. Typing, pasting, loading a file and the punctuation button all produce "□"
' instead of whitespace. When the Crun box is checked, every edit is pushed live to
' Com.NewP.Content and raised through ReCon. The confirm button pushes the text once more and
' closes the window. Closing only hides the window, so the same instance keeps its state for the
' next use.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports System.Windows.Input
Public Class Editor
    Inherits MoluControls.WindowBase
    ''' <summary>
    ''' Last converted text sent out, shared by the live-update handler and the confirm button.
    ''' </summary>
    Dim str As String = ""
    ''' <summary>
    ''' Gates live updates, mirrored from the Crun checkbox.
    ''' </summary>
    Dim ChRun As Boolean = False

    Public Event ReCon(s As String)

    Private Sub TxtCon_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            If ChRun = True Then
                ' Markers become spaces again, so "a□b" is sent as "a b".
                str = TxtCon.Text.Replace("□", " ")
                ' An empty box is sent as a single space, so Content never receives an empty
                ' string.
                If str = "" Then
                    str = " "
                End If
                Com.NewP.Content = str
                RaiseEvent ReCon(str)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.Handled = True
        ' Clipboard text has each whitespace character (space, tab, line break) turned into "□",
        ' so "a b\n" is inserted as "a□b□".
        Dim txt As String = System.Windows.Forms.Clipboard.GetText
        Dim reg As New System.Text.RegularExpressions.Regex("\s")
        Dim clearTxt As String = reg.Replace(txt, "□")
        TxtCon.SelectedText = clearTxt
        ' After SelectedText is set the selection spans the inserted text, so this step plus zero
        ' length puts the caret just after it.
        TxtCon.SelectionStart += Len(clearTxt)
        TxtCon.SelectionLength = 0
    End Sub
    Private Sub CommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim txt As String = System.Windows.Forms.Clipboard.GetText
        Dim reg As New System.Text.RegularExpressions.Regex("\s")
        Dim clearTxt As String = reg.Replace(txt, "□")
        TxtCon.SelectedText = clearTxt
        TxtCon.SelectionStart += Len(clearTxt)
        TxtCon.SelectionLength = 0
        e.Handled = True
    End Sub

    Private Sub TxtCon_PreviewKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TxtCon.PreviewKeyDown
        ' Space is swallowed and replaced by a marker, which keeps typed text consistent with
        ' pasted text.
        If e.Key = Key.Space Then
            e.Handled = True
            TxtCon.SelectedText = "□"
            TxtCon.SelectionStart += 1
            TxtCon.SelectionLength = 0
        End If
    End Sub
    Private Sub LoadTxt_Click(sender As Object, e As RoutedEventArgs)
        Dim p As String = New CyvoTo.Ford().GetAs("txt files (*.txt)|*.txt|All files (*.*)|*.*")
        Dim v = New CyvoTo.Text().GetTxt(p)
        Dim reg As New System.Text.RegularExpressions.Regex("\s")
        ' Whitespace in the loaded file is marked the same way before it is appended to the
        ' existing text.
        v = reg.Replace(v, "□")
        TxtCon.Text = TxtCon.Text & v
    End Sub
    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)
        ' Each Unicode punctuation character or "*" becomes a marker, so "a,b*" becomes "a□b□".
        TxtCon.Text = System.Text.RegularExpressions.Regex.Replace(TxtCon.Text, "[\p{P}*]", "□")
    End Sub
    Private Sub MButton_Click_1(sender As Object, e As RoutedEventArgs)
        ' Removing the markers joins the pieces, so "a□b" becomes "ab".
        TxtCon.Text = System.Text.RegularExpressions.Regex.Replace(TxtCon.Text, "□", "")
    End Sub
    Private Sub MButton_Click_2(sender As Object, e As RoutedEventArgs)
        TxtCon.Text = ""
    End Sub
    Private Sub MButton_Click_3(sender As Object, e As RoutedEventArgs)
        ' Same conversion as the live path, but it runs whether or not Crun is checked.
        str = TxtCon.Text.Replace("□", " ")
        If str = "" Then
            str = " "
        End If
        Com.NewP.Content = str
        RaiseEvent ReCon(str)
        Me.Close()
    End Sub

    Private Sub Editor_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The current content is shown as it stands, without converting its spaces to markers.
        TxtCon.Text = Com.NewP.Content
    End Sub

    Private Sub Editor_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' The close is cancelled and the window is hidden instead, so later calls can show it
        ' again.
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub Crun_Click(sender As Object, e As RoutedEventArgs) Handles Crun.Click
        ' IsChecked is a nullable Boolean, and .Value reads it.
        ChRun = Crun.IsChecked.Value
    End Sub
End Class
