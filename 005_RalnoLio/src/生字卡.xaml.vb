' Displays and edits one character card: the character and its reading, an animated stroke-order
' grid, radical, structure, example sentence, extra notes and a row of word boxes. A card arrives
' through SetCard or SetCon. When the card has no reading, the character is looked up through
' Dbconn on the thread pool. HzPy_ReHP then merges the result into Info and passes the vector path
' to SvgPath, and Np_ReP returns the processed path to the UI thread through Fill_Path. Info is
' the state all handlers share; edits update it and are reported through ReInfo, or as serialized
' JSON through ReJson.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Newtonsoft.Json


Public Class 生字卡
    Inherits UserControl
    Property Csize As Size = New Size(33, 33)
    Property Col As Int32 = 8
    Property Len As Int32 = 16
    ''' <summary>
    ''' The card being shown. Handlers on the thread pool and on the UI thread mutate its fields in
    ''' place.
    ''' </summary>
    Private Info As New CyvoTo.Card
    Event ReInfo(ByVal i As CyvoTo.Card)
    ''' <summary>
    ''' A card without a reading is reloaded from the database by character. Otherwise its own
    ''' fields and path are shown directly, and Main receives a fresh card carrying only the
    ''' character and reading.
    ''' </summary>
    Sub SetCard(ByVal c As CyvoTo.Card)
        Info = c
        If c.读音 = "" Then
            SetCon(c.汉字)
        Else
            Dim p As New CyvoTo.Card
            p.汉字 = c.汉字
            p.读音 = c.读音
            Dim i As CyvoTo.Card = p
            Main.Val = i
            JieGou.Text = c.结构
            Zaoju.Text = c.造句
            Fujia.Text = c.附加
            YinXu.Text = c.音序
            Fill_Path(c.矢量)
        End If
        Dim zu As List(Of CyvoTo.Card.Zu) = c.组词
        LoadCi(zu)
    End Sub
    ''' <summary>
    ''' Pairs the i-th word with the i-th box; boxes beyond the word count get an empty Zu so that
    ''' stale words are cleared.
    ''' </summary>
    Private Sub LoadCi(ByVal c As List(Of CyvoTo.Card.Zu))
        If c.Count <= 0 Then
            ZuciTip.Visibility = Visibility.Visible
        Else
            ZuciTip.Visibility = Visibility.Hidden
        End If
        ' The boxes are created on demand, so a card can be set before the Loaded event has run.
        If Cli.Count <= 0 Then LoadCli()
        For i As Int32 = 0 To Cli.Count - 1
            Try
                If i < c.Count Then
                    Dim v As CyvoTo.Card.Zu = c(i)
                    ' Id must equal the list index, because Cb_ReCi writes an edited word back at
                    ' Info.组词(c.Id).
                    v.Id = i
                    Cli(i).Ci = v
                    Cli(i).SetCi()
                Else
                    Cli(i).Ci = New CyvoTo.Card.Zu
                    Cli(i).SetCi()
                End If
            Catch ex As Exception
                Trace.WriteLine(ex.ToString)
            End Try
        Next
    End Sub

    Private Sub 生字卡_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        LoadMe()
    End Sub
    ''' <summary>
    ''' Uses the small layout by default: 8 columns by 2 rows of Csize cells, giving 16 stroke
    ''' cells.
    ''' </summary>
    Private Sub LoadMe()
        Try
            bihua.Type = "Card"
            bihua.Weiyi = New Thickness(0, 10, 0, 0)
            bihua.L.列数 = 8
            bihua.L.行数 = 2
            bihua.L.尺寸 = Csize
            bihua.Dige = "田字格"
            LoadCli()
        Catch ex As Exception

        End Try
    End Sub
    Property Con As String = "钻"
    Sub SetCon(ByVal z As String)
        Try
            ' An empty character resets Info and blanks every field and word box instead of
            ' querying the database.
            If z = "" Then
                Main.Con = ""
                Info = New CyvoTo.Card
                Fill_Path("")
                SetCi("")
                Zaoju.Text = " "
                CiKu.Children.Clear()
                Cli.Clear()
                BuShou.Text = ""
                JieGou.Text = " "
                YinXu.Text = ""
                BiShu.Text = ""
                Info.笔顺.笔画 = 0
                Fill_Path("")
                Return
            End If
            Info.汉字 = z
            Main.Fsize = 60
            Main.Con = z
            ' The lookup runs off the UI thread; its result comes back through the ReCA handler
            ' HzPy_ReHP.
            Dim db As New Dbconn
            Dim h As New CyvoTo.Card
            h.汉字 = z
            db.H = h
            AddHandler db.ReCA, AddressOf HzPy_ReHP
            ThreadPool.QueueUserWorkItem(AddressOf db.GetCli)
        Catch ex As Exception
            CyvoTo.Tlog.Msg(ex, "易字帖")
        End Try
    End Sub
    ''' <summary>
    ''' Copies only the lookup fields into Info. ReInfo is raised before the queued path conversion
    ''' finishes, so Info.矢量 is filled in later by Np_ReP.
    ''' </summary>
    Private Sub HzPy_ReHP(ByVal h As CyvoTo.Card, ByVal 状态 As Dbconn.读取状态)
        Dim lu As String = h.矢量
        Dim np As New CyvoTo.SvgPath
        AddHandler np.ReP, AddressOf Np_ReP
        np.Content = lu
        np.Mpoint = New Point(0, -100)
        Info.笔顺.笔画 = h.笔顺.笔画
        Info.部首 = h.部首
        Info.结构 = h.结构
        Info.造句 = h.造句
        Info.附加 = h.附加
        ThreadPool.QueueUserWorkItem(AddressOf np.MPath)
        RaiseEvent ReInfo(Info)
    End Sub
    ''' <summary>
    ''' Called from the SvgPath worker. Dispatcher.Invoke is needed because Fill_Path touches WPF
    ''' controls, which must be updated on the UI thread.
    ''' </summary>
    Private Sub Np_ReP(ByVal p As String)
        Info.矢量 = p
        Dim fi As New FillPath(AddressOf Fill_Path)
        Dispatcher.Invoke(fi, p)
    End Sub
    Delegate Sub FillPath(ByVal z As String)
    ''' <summary>
    ''' Shows the Info fields, then sizes the stroke grid to the stroke count before drawing path p.
    ''' Any exception is swallowed.
    ''' </summary>
    Private Sub Fill_Path(ByVal p As String)
        Try
            BiShu.Text = Info.笔顺.笔画 & "画"
            BuShou.Text = Info.部首
            JieGou.Text = Info.结构
            Zaoju.Text = Info.造句
            YinXu.Text = Info.音序
            Fujia.Text = Info.附加
            ' For example, 12 strokes fit the 8×2 grid of 33-pixel cells (16 cells), while 20
            ' strokes switch to an 11×3 grid of 22-pixel plain cells (33 cells).
            If Int(Info.笔顺.笔画) <= 16 Then
                Csize = New Size(33, 33)
                bihua.B.字号 = 22
                bihua.L.列数 = 8
                bihua.L.行数 = 2
                bihua.L.尺寸 = Csize
                bihua.Dige = "田字格"
                bihua.L.底格透明度 = 100
                bihua.setLen()
            Else
                Csize = New Size(22, 22)
                bihua.B.字号 = 22
                bihua.L.列数 = 11
                bihua.L.行数 = 3
                bihua.L.尺寸 = Csize
                bihua.Dige = "方格"
                bihua.L.底格透明度 = 0
                bihua.setLen()
            End If
            bihua.SetHua(p, 0)
        Catch ex As Exception
        End Try
    End Sub
    Private Cli As New List(Of CiBox)
    ''' <summary>
    ''' Adds seven boxes. List order matches panel order, so Cli(i) is the i-th visible box.
    ''' </summary>
    Private Sub LoadCli()
        For i = 0 To 6
            Dim cb As New CiBox
            AddHandler cb.ReCi, AddressOf Cb_ReCi
            CiKu.Children.Add(cb)
            Cli.Add(cb)
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds Info.组词 from space-separated text. Non-Chinese characters are stripped and repeated
    ''' spaces collapsed, so each word becomes one Zu with one empty pinyin entry per character.
    ''' </summary>
    Sub SetCi(ByVal z As String)
        If z = "" Then
            ZuciTip.Visibility = Visibility.Visible
        Else
            ZuciTip.Visibility = Visibility.Hidden
        End If
        Try
            Info.组词.Clear()
            z = CyvoTo.替换.非汉字(z)
            z = CyvoTo.替换.连续空格(z)
            Dim cx As Array = CyvoTo.替换.生成数组(z, " ")
            For i = 0 To UBound(cx)
                Dim zz As String = cx(i)
                Dim Cizu As New CyvoTo.Card.Zu
                Cizu.Id = i
                Info.组词.Add(Cizu)
                For j = 1 To zz.Length
                    Cizu.Cizu.Add(Mid(zz, j, 1))
                    Cizu.Pinyin.Add("")
                Next
                ' Word i goes to box i, so the word count is bounded by the number of boxes
                ' created by LoadCli.
                Cli(i).Ci = Cizu
                Cli(i).SetCi()
            Next
            RaiseEvent ReInfo(Info)
        Catch ex As Exception

        End Try
    End Sub

    Event ReJson(ByVal s As String)
    ''' <summary>
    ''' Replaces the edited word at its index, then publishes the whole card as JSON.
    ''' </summary>
    Private Sub Cb_ReCi(ByVal c As CyvoTo.Card.Zu)
        Info.组词(c.Id) = c
        Dim js As String = JsonConvert.SerializeObject(Info)
        RaiseEvent ReJson(js)
    End Sub
    Private Sub Label_PreviewMouseLeftButtonUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)

    End Sub
    ''' <summary>
    ''' Derives 音序 from the new reading. If that fails, the old value is kept, but the JSON is still
    ''' raised.
    ''' </summary>
    Private Sub Main_ReHy(ByVal h As CyvoTo.Card)
        Info.读音 = h.读音
        Try
            Dim a As String = CyvoTo.替换.音序(h.读音)
            Info.音序 = a
            YinXu.Text = Info.音序
        Catch ex As Exception

        End Try
        Dim js As String = JsonConvert.SerializeObject(Info)
        RaiseEvent ReJson(js)
    End Sub

    Private Sub Zaoju_LostFocus(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Try
            Dim z As String = Zaoju.Text
            Dim db As New Dbconn
            Dim h As New CyvoTo.Card
            h.汉字 = Info.汉字
            h.造句 = z
            db.H = h
            ' The database update needs both a character and text; Info is updated even when it is
            ' skipped.
            If h.汉字 <> "" And h.造句 <> "" Then
                ThreadPool.QueueUserWorkItem(AddressOf db.UpJu)
            End If
            Info.造句 = z
            RaiseEvent ReInfo(Info)
        Catch ex As Exception
            CyvoTo.Tlog.Msg(ex, "易字帖")
        End Try
    End Sub

    Private Sub JieGou_LostFocus(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Try
            Dim z As String = JieGou.Text
            ' Text without "结构" is ignored entirely, leaving both Info and the database unchanged.
            If InStr(z, "结构") > 0 Then
                Dim db As New Dbconn
                Dim h As New CyvoTo.Card
                h.汉字 = Info.汉字
                h.结构 = z
                db.H = h
                If h.汉字 <> "" And h.结构 <> "" Then
                    ThreadPool.QueueUserWorkItem(AddressOf db.UpGou)
                End If
                Info.结构 = z
                RaiseEvent ReInfo(Info)
            End If
        Catch ex As Exception
            CyvoTo.Tlog.Msg(ex, "易字帖")
        End Try
    End Sub

    ''' <summary>
    ''' Joins the current words as the dialog's starting text, each followed by a space; for
    ''' example, 学习 and 学生 become "学习 学生 ". The edited result comes back through Win_ReInput to
    ''' SetCi.
    ''' </summary>
    Private Sub CiKu_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)
        Dim Win As New FenmetraControls.MessageBoxI
        AddHandler Win.ReInput, AddressOf Win_ReInput
        Win.Title = "输入组词"
        Dim w As String = ""
        For i As Int32 = 0 To Info.组词.Count - 1
            Dim zu As CyvoTo.Card.Zu = Info.组词(i)
            For j As Int32 = 0 To zu.Cizu.Count - 1
                w &= zu.Cizu(j)
            Next
            w &= " "
        Next
        Win.Input = w
        Win.ShowDialog()
    End Sub
    Private Sub Win_ReInput(ByVal s As String)
        SetCi(s)
    End Sub
    ''' <summary>
    ''' Same pattern as the sentence field: the write-back through UpOt runs only when both the
    ''' character and the text are non-empty.
    ''' </summary>
    Private Sub Fujia_LostFocus(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Try
            Dim z As String = Fujia.Text
            Dim db As New Dbconn
            Dim h As New CyvoTo.Card
            h.汉字 = Info.汉字
            h.附加 = z
            db.H = h
            If h.汉字 <> "" And h.附加 <> "" Then
                ThreadPool.QueueUserWorkItem(AddressOf db.UpOt)
            End If
            Info.附加 = z
            RaiseEvent ReInfo(Info)
        Catch ex As Exception
            CyvoTo.Tlog.Msg(ex, "易字帖")
        End Try
    End Sub
End Class
