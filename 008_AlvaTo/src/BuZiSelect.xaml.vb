' Lets the user pick radicals and then characters for the chosen radical, keeping a list of cards
' in step and reporting it upward. Loading builds one checkbox per radical. Clicking a radical
' finds or creates its card, makes it the current card, raises 返回指令 with the whole list as JSON,
' and then fills the character pool. Character checkboxes and the text box both edit the current
' card's 附加 text, and each text change raises the serialized list again.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Newtonsoft.Json
Imports RalnoLio.模板
Public Class BuZiSelect
    Public Property 页码 As Integer = 0

    ''' <summary>
    ''' Every card created here is kept in this list, and the whole list is what gets serialized
    ''' into each 返回指令 event.
    ''' </summary>
    Private Cli As New CyvoTo.CardLI
    ''' <summary>
    ''' Card being edited; it must be set before SetBuZi runs, because writing the text box there
    ''' copies its text into this card.
    ''' </summary>
    Private NowK As New CyvoTo.Card
    Public Event 返回指令(ByVal 指令 As 单元事件, 内容 As 事件内容)

    ''' <summary>
    ''' Pool of character checkboxes reused across radicals; it only grows, and surplus boxes are
    ''' collapsed.
    ''' </summary>
    Private Zlist As New List(Of CheckBox)
    Public Delegate Sub BushouHandler(ByVal s As String)

    Private Sub GetBushou()
        SetBushou(文字库.部首)
    End Sub

    Private Sub A_ReStr(s As String)

        Dim aa As New BushouHandler(AddressOf SetBushou)
        Dispatcher.Invoke(aa, s)
    End Sub

    Private Sub SetBushou(s As Object)
        ' Mid is 1-based, hence i + 1; a five-character string yields five checkboxes.
        For i = 0 To Len(s) - 1
            Dim A As New CheckBox()
            AddHandler A.Click, AddressOf TestBtn_Click
            A.Style = TryCast(A.FindResource("RBCheckBox"), Style)
            A.Width = 32
            A.Height = 32
            A.Margin = New Thickness(2)

            A.Content = Mid(s, i + 1, 1)

            A.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
            A.Background = New SolidColorBrush(Color.FromRgb(255, 255, 255))
            BuBox.Children.Add(A)
        Next
    End Sub

    Private Sub BuZiSelect_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        GetBushou()

    End Sub

    Private Sub TestBtn_Click(sender As Object, e As RoutedEventArgs)

        Try
            Dim i = CType(sender, CheckBox)
            Dim s = CType(i.Content, String)

            Dim K = Cli.LI.Find(Function(x) x.部首 = s)
            Dim Ki = Cli.LI.FindIndex(Function(x) x.部首 = s)
            ' A new card gets 编号 equal to the current count and uses the radical as both 汉字 and
            ' 部首, so GetZi can later find it by 汉字.
            If K Is Nothing Then
                K = New CyvoTo.Card
                K.编号 = Cli.LI.Count
                K.汉字 = s
                K.部首 = s
                K.页码 = 页码
                Cli.Add(K)
            End If

            ' Unchecking hides the card rather than removing it, so its 附加 text survives a later
            ' re-check.
            If Not i.IsChecked Then
                K.可见 = Visibility.Collapsed
            Else
                K.可见 = Visibility.Visible
            End If

            NowK = K
            Dim C = New 事件内容(0)

            C.信息 = JsonConvert.SerializeObject(Cli)
            RaiseEvent 返回指令(单元事件.一览全部, C)


            SetBuZi(K.部首)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub SetBuZi(ByVal key As String)
        Dim s = New RalnoLio.Dbconn().字(key)
        Try
            ' Grows the pool when this radical has more characters than any earlier one; existing
            ' boxes are reused, not recreated.
            For i = Zlist.Count To Len(s)
                Dim A As New CheckBox()
                AddHandler A.Click, AddressOf CheckBox_Checked
                A.Style = TryCast(A.FindResource("RBCheckBox"), Style)
                A.FontFamily = 字体库.楷体
                A.Width = 32
                A.Height = 32
                A.Margin = New Thickness(2)

                A.Foreground = CyvoTo.颜色.黑色笔刷
                A.Background = CyvoTo.颜色.白色笔刷
                Zlist.Add(A)

                ZiBox.Children.Add(A)
            Next
            ' After the boxes are filled, setting 输入区.Text fires 输入区_TextChanged, which writes the
            ' saved text back into NowK and raises the list event.
            Dim Sv = GetZi(key)
            For i = 0 To Len(s) - 1
                Zlist(i).Visibility = Visibility.Visible
                Dim T = CyvoTo.替换.提取(s, i + 1, 1)
                Zlist(i).Content = T
                ' A character that appears anywhere in the card's saved text starts checked.
                Zlist(i).IsChecked = IIf(InStr(Sv, T) <> 0, True, False)
            Next
            输入区.Text = Sv
            ' Example: with a pool of 10 boxes and 4 characters in s, boxes 0 to 3 were filled
            ' above and boxes 4 to 9 are hidden here.
            For i = Len(s) To Zlist.Count - 1
                Zlist(i).Visibility = Visibility.Collapsed
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub
    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        Try
            Dim s = CStr(CType(sender, CheckBox).Content)
            Dim K = NowK.部首
            Dim V = s

            ' IIf picks 增加 for a checked box and 删除 for an unchecked one.
            BuliPut(K, V, IIf(CType(sender, CheckBox).IsChecked, 操作类型.增加, 操作类型.删除))

        Catch ex As Exception
            CyvoTo.Tlog.WriteEX(ex)
        End Try

    End Sub


    Private Sub BuliPut(k As String, v As String, Optional A As 操作类型 = 操作类型.增加)
        Try

            If A = 操作类型.增加 Then
                NowK.附加 += v
            Else
                ' Removal deletes every occurrence, so 附加 "ABA" with v "A" becomes "B"; adding
                ' appends even if v is already present.
                NowK.附加 = Replace(NowK.附加, v, "")
            End If

            输入区.Text = NowK.附加
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Returns "" when no card has this 汉字 or the lookup throws.
    ''' </summary>
    Private Function GetZi(k As String) As String
        Try
            Dim V = ""
            Dim B = Cli.LI.Find(Function(x) x.汉字 = k)
            If Not B Is Nothing Then V = B.附加
            Return V
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Fires for typing and for the assignments in SetBuZi and BuliPut, so every edit path ends
    ''' here.
    ''' </summary>
    Private Sub 输入区_TextChanged(sender As Object, e As TextChangedEventArgs) Handles 输入区.TextChanged
        NowK.附加 = 输入区.Text
        Dim X As New 事件内容(0)
        X.信息 = JsonConvert.SerializeObject(Cli)
        RaiseEvent 返回指令(单元事件.一览全部, X)
    End Sub
End Class
