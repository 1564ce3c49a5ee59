' A WPF card control that shows one character (ConStr), its reading (Pinyin), labels for 部首, 结构
' and 组词, and child boxes in LiZi and BiHua, all driven by the shared CardVal. Loaded draws the
' grids and pushes fonts, sizes, style and colour to the children, but does not fill the card;
' callers must call SetCard. When CardVal.附加 is empty, SetCard starts a lookup: Dbconn.GetCli runs
' on the thread pool, HzPy_ReHP copies the result and queues SvgPath.MPath, and Np_ReP sets 附加 to
' "1" and marshals Fill_Path to the UI thread, which calls SetCard again to fill the controls.
' Double-click dialogs edit fields through Win_ReAction, which raises ReCard.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Threading
Imports CyvoTo
Imports FenmetraControls

Public Class Cp_001
    Inherits UserControl
    ''' <summary>
    ''' Raised with the whole CardVal after a dialog edit and inside SetCi, so listeners can store
    ''' the changed card.
    ''' </summary>
    Public Event ReCard(c As Card)
    Public Property CardVal As New Card With {.汉字 = "石", .读音 = "fa"}
    Public Property PySize As New Size(120, 36)
    Public Property Csize As Size
        Get
            ' Inverse of the setter: a ConStr of 241 by 240 gives 120 by 120.
            Return New Size((ConStr.Width - 1) / 2, (ConStr.Height) / 2)
        End Get
        Set(value As Size)
            ' Doubling plus one matches the getter, so setting 120 by 120 gives 241 by 240 and
            ' reads back as 120 by 120.
            ConStr.Width = (value.Width * 2) + 1
            ConStr.Height = value.Height * 2
        End Set
    End Property
    Dim _Dige As New PathDige With {.Bsize = New Size(60, 60)}
    Public Property Dige As String
        Get
            Return _Dige.Name
        End Get
        Set(value As String)
            _Dige.Name = value
            ' The grid is sized from ConStr's current size, so setting Csize later does not redraw
            ' a grid set earlier.
            _Dige.Bsize = New Size(ConStr.Width, ConStr.Height)
            Dim za As New XArr
            za = _Dige.Li
            ConStr.Dige = za.Shi
            ConStr.Xuge = za.Xu
        End Set
    End Property
    Public Property Fsize As Double = 45
    Public Property FontF As FontFamily
        Get
            Return ConStr.FontFamily
        End Get
        Set(value As FontFamily)
            ' On failure only ConStr falls back to 楷体; LiZi children updated before the exception
            ' keep the new family.
            Try
                ConStr.FontFamily = value
                For a = 0 To LiZi.Children.Count - 1
                    CType(LiZi.Children(a), PY_Pbox).FontF = value
                Next
            Catch ex As Exception
                ConStr.FontFamily = 模板.字体库.楷体
            End Try
        End Set
    End Property
    Public Property Tcolor As SolidColorBrush = New SolidColorBrush(Color.FromRgb(0, 0, 0))
    Public Property Shiti As 模板.实心字样 = 模板.实心字样.实心字
    Public Property Wop As Integer = 100
    Public Property Dop As Integer = 100
    Public Property BColor As SolidColorBrush = New SolidColorBrush(Color.FromRgb(0, 0, 0))
    ''' <summary>
    ''' Wop is a percentage; children get it as a fraction, so 100 becomes 1.0.
    ''' </summary>
    Public Sub SetWop()
        For a = 0 To LiZi.Children.Count - 1
            CType(LiZi.Children(a), PY_Pbox).Wop = Wop / 100
        Next
        For a = 0 To BiHua.Children.Count - 1
            CType(BiHua.Children(a), Id_Pbox).Wop = Wop / 100
        Next
    End Sub
    Public Sub SetDop()
        Try
            ' Alpha is Dop scaled to a byte: 100 gives 255 and 50 gives 127.5, which VB rounds to
            ' 128. A Dop above 100 overflows the byte and lands in the catch, leaving the borders
            ' unchanged.
            Dim nc As New SolidColorBrush(Color.FromArgb(Dop / 100 * 255, BColor.Color.R, BColor.Color.G, BColor.Color.B))
            Pinyin.BorderBrush = nc
            Jiegou.BorderBrush = nc
            Bushou.BorderBrush = nc
            CiZu.BorderBrush = nc
            ChaiJie.BorderBrush = nc
            ConStr.DigOpc = Dop / 100
            For a = 0 To LiZi.Children.Count - 1
                CType(LiZi.Children(a), PY_Pbox).Dop = Dop / 100
            Next
            For a = 0 To BiHua.Children.Count - 1
                CType(BiHua.Children(a), Id_Pbox).Dop = Dop / 100
            Next
        Catch ex As Exception
            Tlog.输出(ex)
        End Try
    End Sub
    Public Sub SetBColor()
        Try
            ' Border alpha comes from Dop, while ConStr and the children get BColor at full
            ' opacity.
            Dim nc As New SolidColorBrush(Color.FromArgb(Dop / 100 * 255, BColor.Color.R, BColor.Color.G, BColor.Color.B))
            Pinyin.BorderBrush = nc
            Jiegou.BorderBrush = nc
            Bushou.BorderBrush = nc
            CiZu.BorderBrush = nc
            ChaiJie.BorderBrush = nc
            ConStr.BorderBrush = BColor
            For a = 0 To LiZi.Children.Count - 1
                CType(LiZi.Children(a), PY_Pbox).Bcolor = BColor
            Next
            For a = 0 To BiHua.Children.Count - 1
                CType(BiHua.Children(a), Id_Pbox).Bcolor = BColor
            Next
        Catch ex As Exception
            Tlog.输出(ex)
        End Try
    End Sub
    Public Sub SetTColor()
        Try
            For a = 0 To LiZi.Children.Count - 1
                CType(LiZi.Children(a), PY_Pbox).卡.文字颜色 = Tcolor
            Next
            For a = 0 To BiHua.Children.Count - 1
                CType(BiHua.Children(a), Id_Pbox).Tcolor = Tcolor
            Next
        Catch ex As Exception
            Tlog.输出(ex)
        End Try
    End Sub
    Private Sub PyDG()
        ' The pinyin grid uses PySize, 120 by 36 by default, not the size of Pinyin itself.
        Dim py As New PathDige(New Size(PySize.Width, PySize.Height))
        py.Name = "DL_两线三_Ge"
        Dim za As XArr = py.Li
        Pinyin.Dige = za.Shi
        Pinyin.Xuge = za.Xu
    End Sub
    ''' <summary>
    ''' Dige runs first because its setter sizes the grid from ConStr; SetCard is not called here.
    ''' </summary>
    Private Sub Cp_001_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dige = "米字格"
        PyDG()
        SetPyF()
        SetFsize()
        SetShiTi()
        SetTColor()
    End Sub
    Public Sub SetCard()
        ' An empty 附加 means the card has not been loaded yet, so the character is fetched in the
        ' background and this method runs again from Fill_Path once 附加 is "1".
        If CardVal.附加 = "" Then
            Con = CardVal.汉字
            SetCon()
            Return
        End If
        ConStr.Str = CardVal.汉字
        Pinyin.Str = CardVal.读音
        Bushou.Content = "部首：" & CardVal.部首
        Jiegou.Content = "结构：" & CardVal.结构
        Zuci.Text = "组词：" & Ci2Str()
        SetLizi()
        SetHua()
    End Sub
    ''' <summary>
    ''' Joins each 组词 entry's characters and adds a space after each word, so two words give "AB CD
    ''' " with a trailing space.
    ''' </summary>
    Private Function Ci2Str()
        Dim str As String = ""
        For a = 0 To CardVal.组词.Count - 1
            Dim ab = CardVal.组词(a)
            For b = 0 To ab.Cizu.Count - 1
                str &= ab.Cizu(b)
            Next
            str &= " "
        Next
        Return str
    End Function
    Private Sub SetPyF()
        Try
            Pinyin.FontFamily = 模板.字库.拼音
        Catch ex As Exception
            Pinyin.FontFamily = 模板.字体库.楷体
        End Try
    End Sub
    Private Sub SetLizi()
        ' Only the first half of LiZi receives the character and reading; with six children,
        ' indices 0 to 2 are updated.
        For a = 0 To LiZi.Children.Count / 2 - 1
            Dim p As PY_Pbox = LiZi.Children(a)
            p.卡.卡片.汉字 = CardVal.汉字
            p.卡.卡片.读音 = CardVal.读音
        Next
    End Sub
    Private Sub SetFsize()
        ConStr.Fsize = Fsize * 2
        ' Pinyin text is two thirds of the control's height, so a height of 36 gives 24.
        Pinyin.Fsize = Pinyin.Height / 3 * 2
        For a = 0 To LiZi.Children.Count - 1
            CType(LiZi.Children(a), PY_Pbox).Fsize = Fsize
        Next
    End Sub
    Private Sub SetShiTi()
        ConStr.ShiTi = True
        Pinyin.ShiTi = True
        ConStr.KLine = 0
        Pinyin.KLine = 0
        For a = 0 To LiZi.Children.Count - 1
            CType(LiZi.Children(a), PY_Pbox).卡.字样 = Shiti
        Next
    End Sub
    Private Sub SetHua()
        For a = 0 To BiHua.Children.Count - 1
            Dim br As Id_Pbox = BiHua.Children(a)
            ' Each Id_Pbox gets its own index together with the full stroke data, so box a can
            ' show the stroke at position a.
            br.SetIdHua(a, CardVal.笔顺.全笔)
        Next
    End Sub
    Private Sub Bushou_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Dim nt As New MessageBoxI With {.Action = "BuShou"}
        AddHandler nt.ReAction, AddressOf Win_ReAction
        nt.Tit = "输入部首"
        nt.Input = CardVal.部首
        nt.ShowDialog()
    End Sub
    ''' <summary>
    ''' The action string is the tag set when the dialog was created and selects which CardVal field
    ''' receives s.
    ''' </summary>
    Private Sub Win_ReAction(a As String, s As String)
        Select Case a
            Case "BuShou"
                Bushou.Content = "部首：" & s
                CardVal.部首 = s
            Case "JieGou"
                Jiegou.Content = "结构：" & s
                CardVal.结构 = s
            Case "ZuCi"

                SetCi(s)
        End Select
        RaiseEvent ReCard(CardVal)
    End Sub
    Public Sub SetCi(z As String)
        Try
            ' The old word list is cleared before parsing, so each call replaces it completely.
            CardVal.组词.Clear()
            z = 替换.非汉字(z)
            z = 替换.连续空格(z)
            Dim n As Array
            n = 替换.生成数组(z, " ")
            ' Each space-separated word becomes one Card.Zu whose Id is its position, with one
            ' Cizu entry per character and a matching empty Pinyin slot, so Cizu and Pinyin stay
            ' the same length.
            For e = 0 To UBound(n)
                Dim sr As String = n(e)
                Dim c_c As New Card.Zu
                c_c.Id = e
                CardVal.组词.Add(c_c)
                Dim l As Integer = sr.Length
                For a = 1 To l
                    c_c.Cizu.Add(Mid(sr, a, 1))
                    c_c.Pinyin.Add("")
                Next
            Next
            RaiseEvent ReCard(CardVal)
            Zuci.Text = "组词：" & z
        Catch ex As Exception
        End Try

    End Sub
    Private Sub Jiegou_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Dim nt As New MessageBoxI With {.Action = "JieGou"}
        AddHandler nt.ReAction, AddressOf Win_ReAction
        nt.Tit = "输入结构"
        nt.Input = CardVal.结构
        nt.ShowDialog()
    End Sub
    Private Sub Label_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Dim nt As New MessageBoxI With {
            .Action = "ZuCi"
        }
        AddHandler nt.ReAction, AddressOf Win_ReAction
        nt.Tit = "输入组词"
        ' Rebuilt in the same way as Ci2Str, so the dialog opens with the words separated by
        ' spaces.
        Dim z As String = ""
        For a = 0 To CardVal.组词.Count - 1
            Dim ab = CardVal.组词(a)
            For b = 0 To ab.Cizu.Count - 1
                z &= ab.Cizu(b)
            Next
            z &= " "
        Next
        nt.Input = z
        nt.ShowDialog()
    End Sub
    ''' <summary>
    ''' Index into CardVal.音库 for the reading shown; it starts at 0, so the first click moves to
    ''' entry 1.
    ''' </summary>
    Dim Pid As Integer = 0
    Private Sub Pinyin_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Try
            ' With no readings, 读音 is cleared but Pinyin.Str keeps the old text.
            If CardVal.音库.Count <= 0 Then
                CardVal.读音 = ""
                Return
            End If
            Pid += 1
            ' Wraps the index: with three readings, clicks go 1, 2, 0, 1.
            Pid = Pid Mod CardVal.音库.Count
            CardVal.读音 = CardVal.音库(Pid).ToString
            Pinyin.Str = CardVal.读音
            SetLizi()
        Catch ex As Exception
            Tlog.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Character looked up by SetCon; SetCard copies 汉字 into it when the card is unloaded.
    ''' </summary>
    Public Property Con As String = "我"
    Public Sub SetCon()
        Dim xm As New Dbconn With {.H = New Card With {.汉字 = Con}}
        AddHandler xm.ReCA, AddressOf HzPy_ReHP
        ' GetCli runs on a pool thread, and its result arrives through ReCA into HzPy_ReHP.
        ThreadPool.QueueUserWorkItem(New WaitCallback(Sub() xm.GetCli()))
    End Sub
    Private Sub HzPy_ReHP(h As Card, 状态 As Dbconn.读取状态)
        Dim p = h.矢量
        Dim x As New SvgPath
        AddHandler x.ReP, AddressOf Np_ReP
        x.Content = p
        x.Mpoint = New Point(0, -100)
        CardVal.汉字 = h.汉字
        CardVal.读音 = h.读音
        CardVal.音库 = h.音库
        ' Stroke count is the number of "Z" separators in the path: "M1Z M2Z" splits into three
        ' parts, which gives 2.
        CardVal.笔顺.笔画 = Split(p, "Z").Length - 1
        CardVal.部首 = h.部首
        CardVal.结构 = h.结构
        CardVal.造句 = h.造句
        ' 附加 is copied here, but Np_ReP overwrites it with "1" once the path is ready.
        CardVal.附加 = h.附加
        ' MPath also runs on a pool thread and reports back through ReP to Np_ReP.
        ThreadPool.QueueUserWorkItem(New WaitCallback(Sub() x.MPath()))
    End Sub
    Delegate Sub FillPath(c As String)
    Private Sub Np_ReP(p As String)
        CardVal.矢量 = p
        CardVal.附加 = "1"
        ' Dispatcher.Invoke moves SetCard onto the UI thread, since the controls it writes to
        ' belong to that thread.
        Dispatcher.Invoke(New FillPath(AddressOf Fill_Path), p)
    End Sub
    Private Sub Fill_Path(p As String)
        Try
            SetCard()
        Catch ex As Exception
        End Try
    End Sub
    Public Sub 取消多选()

    End Sub
End Class
