' Lists a card's candidate pronunciations as radio buttons and reports the one the user picks.
' SetCard must run first: it fills the panel and stores the card that RadioButton_Click edits and
' hands back through ReCard.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports FenmetraControls
Imports RalnoLio
Imports RalnoLio.模板
Imports System.Windows.Media.Animation
Imports System.Windows.Media
Imports CyvoTo
Public Class 拼音选择器
    Inherits WindowBase
    Dim CD As New Card
    Public Event ReCard(c As Card)
    ''' <summary>
    ''' Cancelling the close and hiding instead keeps this instance alive, so the owner can call
    ''' SetCard and show it again.
    ''' </summary>
    Private Sub 拼音选择器_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        Hide()
        e.Cancel = True
    End Sub

    Public Sub SetCard(c As Card)
        CD = c
        ' Clearing first makes each SetCard call replace the previous card's buttons instead of
        ' adding to them.
        Main.Children.Clear()
        For i = 0 To c.音库.Count - 1
            Dim rb = New RadioButton
            AddHandler rb.Click, AddressOf RadioButton_Click
            rb.FontFamily = 模板.字库.拼音
            rb.Width = 100
            rb.Height = 50
            rb.FontSize = 32
            rb.Margin = New Thickness(5)
            rb.Content = c.音库.Item(i)
            ' Pre-selects the button whose text equals the card's current reading. If nothing
            ' matches, no button starts checked.
            If rb.Content = c.读音 Then rb.IsChecked = True
            rb.Style = TryCast(rb.FindResource("PinyinRadioButton"), Style) '设置单选按钮样式为RadioButton
            Main.Children.Add(rb) '将单选按钮添加到窗体中
        Next
    End Sub
    Private Sub RadioButton_Click(sender As Object, e As RoutedEventArgs)

        Dim selectedValue As String = DirectCast(sender, RadioButton).Content.ToString()
        ' Changes the stored card itself, then passes that same object back to listeners.
        CD.读音 = selectedValue
        RaiseEvent ReCard(CD)
    End Sub

    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Visibility = Visibility.Visible Then
            Topmost = True
        Else
            Topmost = False
        End If
    End Sub
End Class
