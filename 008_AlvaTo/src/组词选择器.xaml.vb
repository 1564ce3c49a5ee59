' Shows candidate word combinations for a card's character as check boxes and lets the user edit
' the chosen ones as a space-separated list in Input. Assigning 卡 runs SetCi, which fills Input
' from the card's current words and builds one box for each candidate from the database. Clicking
' a box adds its word to Input or removes it. OkBtn_Click parses Input back into the card's 组词
' list and raises ReCard, while closing only hides the window for reuse.
Imports RalnoLio
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class 组词选择器
    Inherits FenmetraControls.WindowBase
    Private _卡 As New CyvoTo.Card
    Public Property 卡 As CyvoTo.Card
        Get
            Return _卡
        End Get
        Set(value As CyvoTo.Card)
            _卡 = value
            ' Every assignment rebuilds the boxes, so the window reflects the new card at once.
            SetCi()
        End Set
    End Property
    Public Event ReCard(C As CyvoTo.Card)
    Public Sub SetCi()
        Rem 更新待选词语的 选择状态和排列
        Mbox.Children.Clear()
        ' Starts with a leading space; selection is tested by whole space-delimited word, so a
        ' candidate contained in a longer chosen word does not show checked.
        Dim Shici As String = ""
        For i = 0 To 卡.组词.Count - 1
            Shici = Shici & " " & 卡.组词(i).ZuCi
        Next
        Me.Input.Text = Shici
        Dim data As New Dbconn
        Dim l As List(Of CyvoTo.Card.Zu) = data.GetCi("组词选择器>>>>>SetCi", 卡.汉字, -1, 0)

        For i = 0 To l.Count - 1
            Dim c As New CheckBox
            AddHandler c.Click, AddressOf TestBtn_Click
            c.Style = TryCast(c.FindResource("RBCheckBox"), System.Windows.Style)
            c.FontFamily = RalnoLio.模板.字体库.正楷

            c.Content = l(i).ZuCi
            c.IsChecked = IIf(InStr(Shici & " ", " " & c.Content & " ") <> 0, True, False)
            ' The width scales with word length, so a two-character word gets 64 units.
            c.Width = 32 * Len(c.Content)
            c.Height = 32
            c.Margin = New Thickness(2)
            c.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
            c.Background = New SolidColorBrush(Color.FromRgb(255, 255, 255))
            Mbox.Children.Add(c)

        Next

    End Sub
    Private Sub TestBtn_Click(sender As Object, e As RoutedEventArgs)
        Rem 单击选择
        Try
            Dim s As CheckBox = sender
            Dim zu As String = CType(s.Content, String)
            ' Click is raised after the box has toggled, so IsChecked already holds the new state
            ' and unchecked means the word must be removed.
            If Not s.IsChecked Then
                ' Replace removes only whole space-delimited occurrences, not ones inside a longer word.
                Input.Text = (" " & Input.Text & " ").Replace(" " & zu & " ", " ")
                Input.Text = CyvoTo.替换.连续空格(Input.Text)
            Else
                Input.Text = Input.Text & " " & zu
                Input.Text = CyvoTo.替换.连续空格(Input.Text)
            End If
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    Private Sub 组词选择器_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.Hide()
        Mbox.Children.Clear()

        e.Cancel = True
    End Sub
    Private Sub 组词选择器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    End Sub
    Private Sub OkBtn_Click(sender As Object, e As RoutedEventArgs)
        Dim z As New List(Of CyvoTo.Card.Zu)
        Dim s As Array = Split(Input.Text, " ")
        Dim a As Integer = 0
        For i = 0 To UBound(s)
            Dim ss As String = s(i)

            ' Tokens of one character or fewer are dropped, including the empty ones left by
            ' leading or doubled spaces, so " 学习 好" yields only 学习 with Id 0, and its Cizu holds 学
            ' and 习.
            If ss.Length > 1 Then

                Dim zu As New CyvoTo.Card.Zu
                zu.Id = a
                For j = 0 To Len(ss) - 1
                    zu.Cizu.Add(CyvoTo.替换.提取(ss, j + 1, 1))
                Next

                a = a + 1
                z.Add(zu)
            End If

        Next

        卡.组词 = z
        ' Only the card's 组词 is replaced, through the getter, so SetCi does not run again before
        ' listeners receive the card.
        RaiseEvent ReCard(卡)

        Me.Hide()
        Mbox.Children.Clear()
    End Sub
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Me.Visibility = Windows.Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub
End Class
