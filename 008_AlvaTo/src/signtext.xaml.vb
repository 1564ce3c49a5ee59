' When the control loads, fills the SpStr panel with one 38 by 38 button for each character of a
' fixed symbol string.
Imports System.Windows
Imports System.Windows.Controls

Public Class SignText
    Private Sstr As String
    Private Sub SignText_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Loaded can run again when the control is reattached, so old buttons are cleared first to
        ' avoid duplicates.
        SpStr.Children.Clear()
        Dim I = Sstr.Length
        ' Mid is 1-based, so the loop runs from 1 to the length, taking one character per button.
        For i2 = 1 To I
            Dim C As String = Mid(Sstr, i2, 1)
            Dim Bu = New Button
            Bu.Width = 38
            Bu.Height = 38
            Bu.FontSize = 32
            Bu.Content = C
            Bu.Margin = New Thickness(3)
            SpStr.Children.Add(Bu)
        Next

    End Sub

    Public Sub New()
        ' 此调用是设计器所必需的。
        Sstr = "•‐―—〈〉〖〗［］《》〔〕{}「」【】«»『』﹃﹄︵︶︷︸︿﹀︹︺︽︾﹁﹂︻︼◈▣☐☒✓✗㊫㊔㊞㊟✐✎✏✑✒☜☞✆✉☎☏❖✻✼❈❉❊※巜"
        InitializeComponent()
    End Sub

    Private Sub InputText_TextChanged(sender As Object, e As TextChangedEventArgs)

    End Sub

    Private Sub FontF_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

    End Sub

    Private Sub FontS_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

    End Sub

    Private Sub FangX_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

    End Sub
End Class
