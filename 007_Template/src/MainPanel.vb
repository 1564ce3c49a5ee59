' Turns the text in 内容 into an ordered list of character cards in CardLi.LI, assigns each card a
' page according to the paging mode 分页, and fills every card through 数据库.字卡. Card updates are then
' pushed to the box controls in MainBox, whose type depends on the layout string Ptype. Database
' and loader callbacks may arrive off the UI thread, so they reach cards and controls through
' Dispatcher.Invoke. Db_ReHy grows the list to reach an incoming card's 字序, merges the card, and
' hands it to Set_Card. Set_Card reruns the size-based paging before updating the boxes, and
' whole-column selection is routed per layout in the same way.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports CyvoTo
Imports RalnoLio
Imports Newtonsoft.Json

'标注页面
Partial Public Class MainPanel
    Inherits UserControl

    ''' <summary>
    ''' Raised by Label_MouseDoubleClick with 模板.单元事件.垂直布局 and event content 0 whenever the layout
    ''' is anything other than Div.
    ''' </summary>
    Public Event 返回指令 As 返回指令EventHandler

    Private _Sign As 标注

    ''' <summary>
    ''' Plain wrapper over _Sign with no change notification; SetSign assigns the default through
    ''' it.
    ''' </summary>
    Public Property Sign As 标注
        Get
            Return _Sign
        End Get
        Set(value As 标注)
            _Sign = value
        End Set
    End Property

    ''' <summary>
    ''' When IsVip is False, Sign is replaced by the value from 默认标注, and any layout other than Div
    ''' is then reloaded through LoadDiv with the tag "SetSign". If 默认标注 throws, the exception is
    ''' caught, Sign keeps its old value, and LoadDiv is not reached.
    ''' </summary>
    Public Sub SetSign(Optional IsVip As Boolean = True)
        Try
            If Not IsVip Then
                Sign = CType(默认标注(), 标注)
            End If
            If Ptype <> "Div" Then
                LoadDiv("SetSign")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Decrypts the embedded text with MyDes in hexadecimal mode and deserializes the resulting
    ''' JSON into a 标注 with Json.NET. The return type is Object, so SetSign casts it back.
    ''' </summary>
    Private Function 默认标注() As Object
        Dim DsSign As String = "810e88ec13177d32ea9aeeca4e6de44db23f98ad4c7f78b8de2ced9571d31d46e02fd4c3c883b1a43ba57a22860dd776206cff56cf4345bd21d2646d1f6cc0625551a01d74d1f7fa3e64fd3bcfccfdd21b54e0349557b124cfe937ef2e13ac8812180249408d5bfd16000e2737a264c710f659d2aea26065f56f93bafd67fb0962271f10021f5a6b29361ae43eddb6005c6561e28a909228eded50971dd25e685b4090be9163802c91e235e6aa7e3977a32b6e3762bb6f9aaf01875106c4fad6f9cfd8cce7f7cd099b0c1ac87738e9dffc9d72367b56e5d4cb5eed3b09090317ff141955d03b90dfa800b92763996f83d0a5232c8558e90e8b7812f84dc7349c9753da1fb5adda6e7d03ecdd8d46540d9f022d1d061f967acc85662d36da131f8c804afd8c47c65f03d985ea6857b30d732606103f29890e9902db3018027290b05243c429eef79c4c3dd749dd119ef84efd5f15d7e78914cce1d4c2adb0144deb492c50aa7b70af095e0d647f6b532feaa9e2531b0036f7bea7bd2a6324b2737fd4d4a908743480d736fee5e0754814a0beb0bdf72a539b84638ac79a2d0fddfe1c2c5dd0a7ed116b610ed1d62745c0ddc526ba47cfa93622108dbb661c104fc3b78dcfb478b5731c444a38c64809e201eed65da469dc0704fd253258627b4892ef46d8e76aad9d335b793fc3c48987c4c140356befbf5282a96fcf66c5465ba21947eea0b52419465a231a09103ae1209fc45db34a2fefa080740bf430b584e2cc7eed90aadc31247170ea97738be2972483edfe72c01f5bf0807b6318f092401b88edba29c9470db456658d5f7db58f855d5d69e8b34a02671a50c7e081ea308fd75c88a10760eada6bcd1ec4ea3d2efd8002f0067d25f7a89f7927fd0e33a9466fc5cf5f48f4b9e46c2f7f7339bc9636992b88989682b113cf57369fdd5345e1e09c987c83e3c06cfa3f65e155ab95102099e440fc51eb48aa8416c353fdd1802800d51e53f303b2e0b801430cd52cd8209c48474dad99647911b497ec0b396e17ddba6e45606320303114d21afd741200848df6b2d57a0d8df496ae3fef002c01d49d67e5ee901c292ff216ece768ed6f788b55223fe0fb35da082f4f7ffac817ae0027703269d48f17da2a6a20c431ee32c757d2f488b90ff754afb0f1ca275419180b3d1ed60020e020bbf64045184a201eb1eab2e6d8d456ce6166fe04b630138004b5bc103133875e44bb0b07edc6d74ff0231e574d53e5db531d0197b4317ce89b92d6f94772164a79f48260dfee5023b66e926549c5b7f26f54f426bbfc497b8af86684f77c613a8598eff20ee0298103662a4dda3dd22eecf74c84563bf17e08319a46a4d85df2f039874ae9e550143c649b0d1fbc9f0889b421ebbeed08ca0eedf9ed07cdeb38b2d995eaceee156ba9dabb06efa40611ce4a26657deedaf3675f9200b324d46878a746653bb2bbe6736dfb9338699172ab04f3abd06591904ba93877660acbf75ebda4e2c696397f48a3cbd17c386150a334e6384513e57176d0649dbb8b71679cf9da57a3368b75846954283bed4e83ab835f71ac2abd8c1ea4865a67fcd7d2438e6994bf2ce8f926f5f7b809b34393ae4b05ea878b3bdbddbedda00a9afec172efa46f37975ef47fc677f07a744e75489318d02fa60d7e78796c6e77e83969bf3dd7ada40df284ad4b2ebaa13f83719d2e17900ca6fd49bde81c409766b7977f6f656d0a6ae91460413228e71500c122b8488058eaff363ee1eaf3254897b563e58ee0509308b9a6f18a8335b3aa434e42a89e6ca0816a06b30777fd05f881af530ac47246af6acb019a316091b5aacc8ac4507a5df13579cfa3bc4757e1525c3ac72dce613a37ad81bd41a9a86fd28966057bc93d958aae562fad4abeede41b1b0d64067c26040f2e0eaacfb9ae308cba3a3ea626cf8ce629f97a15efc56d503d9d8618534ad6233218755f2c0a9887da36fb71680d66e7cefa3e39b7da6daefa56f389022cf756fdb5fb4eeb5d7c610da72ee992195bf1bbcc4c17982b10a350fd0f800e78d0a296e83cfd463bb2f5cfb77c012898273cc476d0a60879081a8c62f515ec42e4674d8c9da366f6497fc01f693cc00b46c38db4200dc5f894935f8b5d5378d637ef65880502f3038d86b30fbb9a12f28a71256b9c46b83863139a8b"
        Return JsonConvert.DeserializeObject(Of 标注)(New MyDes().decrypt(DsSign, MyDes.编码类型.十六进制))
    End Function

    ''' <summary>
    ''' Builds three labels with Id 0, 1 and 2, all sharing the Showsb visibility flag and the panel
    ''' font 字体.
    ''' </summary>
    Private Function PrimTag() As List(Of RalnoLio.Label)
        Dim LabelList As New List(Of RalnoLio.Label)
        Const Showsb As Boolean = True
        Dim pLabel As New RalnoLio.Label()
        pLabel.Id = 0
        pLabel.Content = "易字帖专业的字帖打印生成软件"
        pLabel.BackCon = pLabel.Content
        pLabel.Show = Showsb
        pLabel.FontSize = 22
        pLabel.FFont = 字体
        ' Centres the title by treating each character as FontSize wide. For example, 14
        ' characters at size 22 on a panel 794 wide give X = (794 - 308) / 2 = 243.
        pLabel.Point = New Point((Width - pLabel.Content.Length * pLabel.FontSize) / 2, 25)
        LabelList.Add(pLabel)

        Dim pLabel2 As New RalnoLio.Label()
        pLabel2.Id = 1
        pLabel2.Content = "WWW.COPYBOOK-SAMPLE.EXAMPLE"
        pLabel2.BackCon = pLabel2.Content
        pLabel2.Show = Showsb
        pLabel2.FontSize = 14
        pLabel2.FFont = 字体
        pLabel2.Ran = 3
        ' Sits 42 from the left edge and 150 above the bottom, so it follows the panel's current
        ' Height.
        pLabel2.Point = New Point(42, Height - 150)
        LabelList.Add(pLabel2)

        pLabel = New RalnoLio.Label()
        pLabel.Id = 2
        pLabel.Content = ""
        pLabel.BackCon = "第X/Y页"
        pLabel.Type = "RpStr"
        pLabel.Show = Showsb
        pLabel.FontSize = 14
        pLabel.FFont = 字体
        ' Content is empty, so the subtracted width is 0 and the label starts at Width - 200. Its
        ' text lives only in BackCon, marked with Type "RpStr".
        pLabel.Point = New Point(Width - 200 - pLabel.Content.Length * pLabel.FontSize, Height - 100)
        LabelList.Add(pLabel)

        Return LabelList
    End Function

    Private Sub 加载卡片()
        Try
            Dim rawT As String = 内容
            替换.汉字分词(rawT)
            If 分页 = 模板.分页类型.字符分页 Then
                替换.保留汉字(rawT)
            End If
            If 分页 = 模板.分页类型.标准分页 Then
                Trim(替换.连续空格(替换.非汉字(rawT)))
            End If
        Catch se As Exception
            ' Any failure in these text passes is written to the trace output and not rethrown.
            Trace.WriteLine(se.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds CardLi.LI from 内容. Unless 强制读取 is set, a pending 不重复加载 operation is consumed
    ''' instead: it is switched to 刷新画面 and the method returns with the cards untouched, so the next
    ''' unforced call rebuilds.
    ''' </summary>
    Private Sub NewCli(Optional 强制读取 As Boolean = False)
        Try
            If Not 强制读取 AndAlso 操作 = RalnoLio.Page.操作类型.不重复加载 Then
                操作 = RalnoLio.Page.操作类型.刷新画面
                Return
            End If
            Dim rawT As String = 内容
            ' These segments are used only by character paging; space paging replaces them with
            ' its own split.
            Dim TagList As List(Of String) = 替换.汉字分词(内容)
            If 分页 = 模板.分页类型.字符分页 Then
                rawT = 替换.保留汉字(内容)
            End If
            If 分页 = 模板.分页类型.标准分页 Then
                rawT = Trim(替换.连续空格(替换.非汉字(内容)))
            End If
            ' The inner handler isolates card building from the text passes above; both handlers
            ' only trace.
            Try
                Dim TagLocat As Integer = 0
                Dim pX As Integer = 0 '当前页
                Select Case 分页
                    Case 模板.分页类型.字符分页
                        CardLi.LI.Clear()
                        Dim GwZ As Integer = 0
                        ' GwZ is the sum of the lengths of the earlier segments. For example,
                        ' segments of length 2 and 3 receive offsets 0 and 2.
                        For i As Integer = 0 To TagList.Count - 1
                            替换.字符串入字卡(CardLi.LI, TagList(i), i, GwZ)
                            GwZ += TagList(i).Length
                        Next
                    Case 模板.分页类型.空格分页
                        ' Each word's characters become cards, numbered on across the words.
                        TagList = 替换.空格分词(内容)
                        CardLi.LI.Clear()
                        For i As Integer = 0 To TagList.Count - 1
                            替换.字符串入字卡(CardLi.LI, TagList(i), i, CardLi.LI.Count)
                        Next
                    Case Else
                        ' Covers standard paging, page-length paging and any other mode. It walks
                        ' rawT one character at a time, starting at position 1, and pX stays 0
                        ' unless one of the two rules below moves it.
                        For i As Integer = 1 To Len(rawT)
                            Dim cha As String = 替换.提取(rawT, i, 1)

                            ' In standard paging, a space or □ is a page break. It advances pX and
                            ' builds no card, so TagLocat counts only real characters. For
                            ' example, "甲 乙" puts 甲 on page 0 and 乙 on page 1, with TagLocat
                            ' ending at 2.
                            If (cha = " " Or cha = "□") And 分页 = 模板.分页类型.标准分页 Then
                                pX += 1
                            Else
                                If 分页 = 模板.分页类型.按页长度 Then
                                    ' Page is floor((i - 1) / sNum). With sNum 10, characters 1 to
                                    ' 10 land on page 0 and character 11 on page 1.
                                    pX = CInt(Int((i - 1) / sNum))
                                End If

                                ' A card already at this position is reused when its character
                                ' matches, so data already loaded for it is kept. Only its
                                ' order and page are reset.
                                If CardLi.LI.Count > TagLocat Then
                                    If CardLi.LI(TagLocat).汉字 <> cha Then
                                        Dim 旧卡 As New Card With {
                                            .编号 = TagLocat,
                                            .字体 = 字体,
                                            .汉字 = cha,
                                            .字序 = TagLocat,
                                            .页码 = pX
                                        }
                                        CardLi.LI(TagLocat) = 旧卡
                                    Else
                                        CardLi.LI(TagLocat).字序 = TagLocat
                                        CardLi.LI(TagLocat).页码 = pX
                                    End If
                                Else
                                    Dim 旧卡 As New Card With {
                                        .编号 = TagLocat,
                                        .字体 = 字体,
                                        .汉字 = cha,
                                        .字序 = TagLocat,
                                        .页码 = pX
                                    }
                                    CardLi.LI.Add(旧卡)
                                End If
                                TagLocat += 1
                            End If
                        Next
                End Select
                Dim sumCaed As Integer = CardLi.LI.Count
                ' Standard paging measures by TagLocat because Len(rawT) also counts the break
                ' characters, which produced no cards.
                Dim strL As Integer = If(分页 = 模板.分页类型.标准分页, TagLocat, Len(rawT))
                ' Cards past the length of rawT, or in standard paging past the cards built, are
                ' cut off. When rawT is empty, no trimming happens.
                If Len(rawT) > 0 And sumCaed - strL > 0 Then
                    ' For example, with 8 cards and a limit of 5, the 3 cards from index 5 onward
                    ' are removed.
                    CardLi.LI.RemoveRange(strL, sumCaed - strL)
                End If
                ' Each card is passed through 数据库.字卡 with its own 编号, 字序 and 页码, and the returned
                ' card replaces it at the same index.
                For i As Integer = 0 To CardLi.LI.Count - 1
                    CardLi.LI(i) = 数据库.字卡(CardLi.LI(i), CardLi.LI(i).编号, CardLi.LI(i).字序, CardLi.LI(i).页码)
                Next
            Catch se As Exception
                Trace.WriteLine(se.ToString())
            End Try
#Region "catchBox"
        Catch se As Exception
            Trace.WriteLine(se.ToString())
        End Try
#End Region
    End Sub

    ''' <summary>
    ''' Queues one 寻址.手写 loader per card on the thread pool, with 字序 set to 0 for every loader. Each
    ''' result comes back through ReShouXie to Db_ReSX, which switches to the UI thread.
    ''' </summary>
    Public Sub 全部手写()
        CardLi.LI.ForEach(Sub(x)
                              Dim sx As New 寻址.手写()
                              AddHandler sx.ReShouXie, AddressOf Db_ReSX
                              ' Db_ReSX uses this value as a list index, so it must equal the
                              ' card's position in CardLi.LI.
                              sx.编号 = x.编号
                              sx.汉字 = x.汉字
                              sx.字序 = 0
                              ThreadPool.QueueUserWorkItem(AddressOf sx.LoadSx)
                          End Sub)
    End Sub

#Region "数据库返回"

    ''' <summary>
    ''' Pads the list with blank cards until index 汉.字序 exists, merges the card with 替换.更新卡片, then
    ''' runs Set_Card on the UI thread. Dispatcher.Invoke is synchronous, so the caller waits until
    ''' the boxes are updated.
    ''' </summary>
    Public Sub Db_ReHy(汉 As Card, 状态 As Dbconn.读取状态)
        Try
            Dim nHaz As Integer = CardLi.LI.Count
            ' For example, with 3 cards and 字序 5, cards with 字序 3, 4 and 5 are added. When 字序 is
            ' already below the count, the loop does not run.
            For i As Integer = nHaz To 汉.字序
                CardLi.LI.Add(New Card With {
                    .字序 = i
                })
            Next
            替换.更新卡片(CardLi.LI, 汉)
            Dim hanz As New HanziHandler(AddressOf Set_Card)
            Dispatcher.Invoke(hanz, 汉, 状态)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Same UI-thread hand-off as Db_ReHy, but without padding or merging; errors go to Tlog.输出
    ''' rather than the trace.
    ''' </summary>
    Private Sub Db_ReSD(汉 As Card, 状态 As Dbconn.读取状态)
        Try
            Dim hanz As New HanziHandler(AddressOf Set_Card)
            Dispatcher.Invoke(hanz, 汉, 状态)
        Catch se As Exception
            Tlog.输出(se)
        End Try
    End Sub

    ''' <summary>
    ''' The handwriting result is assigned on the UI thread; an id outside the list throws and is
    ''' logged.
    ''' </summary>
    Private Sub Db_ReSX(id As Integer, sx As 手写字)
        Try
            Dispatcher.Invoke(New Action(Sub() CardLi.LI(id).手写 = sx))
        Catch se As Exception
            Tlog.输出(se)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the card at index 汉.编号, then routes it through SetCard and Db_ReHy with state 初始化.
    ''' An out-of-range 编号 throws before SetCard runs and is traced.
    ''' </summary>
    Public Sub Up_card(汉 As Card)
        Try
            CardLi.LI(汉.编号) = 汉
            SetCard(汉)
        Catch se As Exception
            Trace.WriteLine(se.ToString())
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Reruns 列表分页 first, which acts only in 按字形大小 mode, and then hands the card to the boxes for
    ''' the current Ptype. Each typed For Each casts every MainBox child, so all children must be
    ''' that layout's box type, or the cast throws and the rest are skipped. Only Wrap receives 状态.
    ''' </summary>
    Public Sub Set_Card(H As Card, 状态 As Dbconn.读取状态)
        列表分页()
        Try
            Select Case Ptype
                Case "Auto"
                    For Each box2 As AutoBox In MainBox.Children
                        box2.Set_Card(H)
                    Next
                Case "Baxing"
                    For Each box As FixBox In MainBox.Children
                        box.Set_Card(H, "")
                    Next
                Case "PinYin"
                    For Each box As PYBox In MainBox.Children
                    Next
                Case "SW"
                    For Each box As SWBox In MainBox.Children
                        box.SetCard(H)
                    Next
                Case "HanYin"
                    For Each box As HYBox In MainBox.Children
                        box.SetCard(H)
                    Next
                Case "Drag"
                    For Each drbox As DragBox In MainBox.Children
                        drbox.Gch_ReCh(H)
                    Next
                Case "Rows"
                    For Each Rowsbox As RowsBox In MainBox.Children
                        Rowsbox.SetCard(H)
                    Next
                Case "Wrap"
                    For Each box As WrapBox In MainBox.Children
                        box.SetCard(H, 状态)
                    Next
            End Select
        Catch se As Exception
            Trace.WriteLine(se.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Entry point that always uses the 初始化 read state.
    ''' </summary>
    Public Sub SetCard(c As Card)
        Db_ReHy(c, Dbconn.读取状态.初始化)
    End Sub

    ''' <summary>
    ''' Outside Div, the panel raises 返回指令. In Div, each Div_Ul child gets a table-paging control at
    ''' the origin, numbered Pnum + 1.
    ''' </summary>
    Private Sub Label_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Try
            If Ptype <> "Div" Then
                RaiseEvent 返回指令(模板.单元事件.垂直布局, New 模板.事件内容(0))
            Else
                For Each box As Div_Ul In MainBox.Children
                    box.添加控件(模板.控件类型.表格分页, New Point(0, 0), Pnum + 1)
                Next
            End If
        Catch se As Exception
            Trace.WriteLine(se.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Used only in 按字形大小 mode. It packs cards into pages of at most sNum units, where a card's
    ''' width in units depends on its 笔顺.笔画.
    ''' </summary>
    Private Sub 列表分页()
        Try
            If 分页 <> 模板.分页类型.按字形大小 Then Return '单元格按行分页

            Dim cNum As Integer = 0
            Dim PageN As Integer = 0
            For i As Integer = 0 To CardLi.LI.Count - 1
                Dim [chaR] As Integer = CardLi.LI(i).笔顺.笔画 + 1 '分页
                ' chaWid is the ceiling of chaR / XYnum.Width. For example, 笔画 6 gives chaR 7, and
                ' with XYnum.Width 4 that is 1 + 1 = 2. With sNum 5, three such cards total 2, 4,
                ' 6, so the third card opens page 1 and the count restarts at 2.
                Dim chaWid As Integer = CInt(Int([chaR] / XYnum.Width) + IIf(([chaR] Mod XYnum.Width) = 0, 0, 1))
                cNum += chaWid
                ' When the running total passes sNum, the current card opens the next page
                ' and the count restarts at its own width. A card that fills a page exactly
                ' stays on it.
                If cNum > sNum Then
                    cNum = chaWid
                    PageN += 1
                End If

                CardLi.LI(i).页码 = PageN
                ' The computed width is stored on the card alongside its page.
                CardLi.LI(i).自行 = chaWid
            Next
#Region "caheBox"
        Catch se As Exception
            Trace.WriteLine(se.ToString())
        End Try
#End Region
    End Sub

    Private Sub Label_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)
    End Sub

#Region "选择分组"

    ''' <summary>
    ''' Converts 编号 to a column value with 数据.编号().列值. Auto, HanYin and Rows select that column,
    ''' while Baxing, PinYin, SW, Drag and Wrap only clear their multi-selection. Div passes the
    ''' unconverted 编号 to DIVUL.
    ''' </summary>
    Public Sub 选择整列(编号 As Long)
        Try
            Dim l As Long = New 数据.编号().列值(编号)
            Select Case Ptype
                Case "Auto"
                    For Each box As AutoBox In MainBox.Children
                        box.选择整列(l)
                    Next
                Case "Baxing"
                    ' The TypeOf check skips children of other types, unlike the typed loop used
                    ' for Auto.
                    For Each Ctr In MainBox.Children
                        If TypeOf Ctr Is FixBox Then
                            CType(Ctr, FixBox).取消多选()
                        End If
                    Next
                Case "PinYin"
                    For Each Ctr In MainBox.Children
                        If TypeOf Ctr Is PYBox Then
                            CType(Ctr, PYBox).取消多选()
                        End If
                    Next
                Case "SW"
                    For Each Ctr In MainBox.Children
                        If TypeOf Ctr Is SWBox Then
                            CType(Ctr, SWBox).取消多选()
                        End If
                    Next
                Case "HanYin"
                    For Each Ctr In MainBox.Children
                        If TypeOf Ctr Is HYBox Then
                            CType(Ctr, HYBox).选择整列(l)
                        End If
                    Next
                Case "Drag"
                    For Each Ctr In MainBox.Children
                        If TypeOf Ctr Is DragBox Then
                            CType(Ctr, DragBox).取消多选()
                        End If
                    Next
                Case "Rows"
                    For Each Ctr In MainBox.Children
                        If TypeOf Ctr Is RowsBox Then
                            CType(Ctr, RowsBox).选择整列(l)
                        End If
                    Next
                Case "Wrap"
                    For Each Ctr In MainBox.Children
                        If TypeOf Ctr Is WrapBox Then
                            CType(Ctr, WrapBox).取消多选()
                        End If
                    Next
                Case "Div"
                    DIVUL.选择整列(编号)
            End Select
        Catch se As Exception
            Trace.WriteLine(se.ToString())
        End Try
    End Sub

#End Region

End Class
