' Lays out and refreshes a fixed-template box of character cards on a canvas, with most steps
' branching on the template style held in _Style. Incoming cards are stored in 行.音画. When a card
' falls on page Pnum, Set_Card passes it to whichever child collections (CP6Li, ULLI, BsLi, UL_LI,
' Cp2Li) and panels (CP2, CP4) hold items, using slot and row indices derived from 字数每页 and 字数每行.
' Special-cell settings and multi-select clearing are pushed to the children the same way.
' Position lives in 行.坐标, which Loaded reads to place Mbox and which the DG drag frame updates;
' user actions leave the box as 返回指令 events carrying JSON.
Imports System.Diagnostics.Eventing
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Imports System.Threading.Thread
Imports System.Windows.Threading
Imports Fenmetra.Card
Imports CyvoTo

Imports CyvoTo.MyObject
Imports CyvoTo.MyPubObj

Imports CyvoTo.数据
Imports CyvoTo.文字
Imports CyvoTo.替换
Imports CyvoTo.替换.提取
Imports FenmetraControls
Imports FenmetraControls.界面
Imports FenmetraControls.界面.文件

Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Imports System.Windows.Ink
Partial Public Class FixBox
    Inherits UserControl

    ''' <summary>
    ''' Gives g five fixed columns, a 95-pixel first one and four of 220. It then fills columns 4
    ''' down to 1 with one child grid each, sized three cells wide by seven high from cs and laid
    ''' out by XY; column 0 stays empty.
    ''' </summary>
    Private Sub Meilan(g As Grid, wh As Size, cs As Size)
        g.Width = wh.Width
        g.Height = wh.Height
        g.ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(95)})
        g.ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(220)})
        g.ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(220)})
        g.ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(220)})
        g.ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(220)})
        Dim Z = 4
        Do While Z >= 1
            Dim G1 = New Grid With {
            .Width = cs.Width * 3,
            .Height = cs.Height * 7
            }

            G1.VerticalAlignment = VerticalAlignment.Top
            XY(G1, 3, 7, True, 150, 350, cs, "", "", "", New Thickness(0, 0, 0, 0), 0, 0)
            g.Children.Add(G1)
            Grid.SetColumn(G1, Z)
            Z -= 1
        Loop
    End Sub
    ''' <summary>
    ''' Appends rowCount rows. An h of 0, the default, leaves each height as a default-constructed
    ''' GridLength rather than a fixed pixel size; any other h gives rows of h pixels.
    ''' </summary>
    Private Sub InitRows(rowCount As Integer, g As Grid, Optional h As Double = 0)
        For i As Integer = 0 To rowCount - 1
            Dim row As New RowDefinition()
            If h = 0 Then
                row.Height = New GridLength()
            Else
                row.Height = New GridLength(h)
            End If
            g.RowDefinitions.Add(row)
        Next
    End Sub
    ''' <summary>
    ''' Same rule as InitRows, applied to columns: w = 0 keeps the default-constructed GridLength,
    ''' and any other w sets a pixel width.
    ''' </summary>
    Private Sub InitColumns(colCount As Integer, g As Grid, Optional w As Double = 0)
        For i As Integer = 0 To colCount - 1
            Dim column As New ColumnDefinition()
            If w = 0 Then
                column.Width = New GridLength()
            Else
                column.Width = New GridLength(w)
            End If
            g.ColumnDefinitions.Add(column)
        Next
    End Sub

    ''' <summary>
    ''' For every cell in MbLi, looks up its four neighbours by 坐标 (X±1 on the same row, Y±1 in the
    ''' same column). When a neighbour is Hidden, that side of the cell's 边框 is rewritten through
    ''' the matching 替换.边框 helper with 1. A cell with no neighbour on a side keeps that side, and
    ''' only the first match per side is checked. Each lookup scans the whole list, so the pass
    ''' grows with the square of the cell count.
    ''' </summary>
    Private Sub 三次边框(g As Grid)
        For i As Integer = 0 To MbLi.Count - 1
            Dim DWB = MbLi(i)
            Dim W = MbLi.FindAll(Function(x) x.M.坐标.X = DWB.M.坐标.X + 1 And x.M.坐标.Y = DWB.M.坐标.Y)
            If W.Count > 0 Then
                If W(0).Visibility = Visibility.Hidden Then
                    DWB.M.边框 = 替换.边框.右(DWB.M.边框, 1)
                End If
            End If
            Dim Z = MbLi.FindAll(Function(x) x.M.坐标.X = DWB.M.坐标.X - 1 And x.M.坐标.Y = DWB.M.坐标.Y)
            If Z.Count > 0 Then
                If Z(0).Visibility = Visibility.Hidden Then
                    DWB.M.边框 = 替换.边框.左(DWB.M.边框, 1)
                End If
            End If
            Dim s = MbLi.FindAll(Function(x) x.M.坐标.X = DWB.M.坐标.X And x.M.坐标.Y = DWB.M.坐标.Y - 1)
            If s.Count > 0 Then
                If s(0).Visibility = Visibility.Hidden Then
                    DWB.M.边框 = 替换.边框.上(DWB.M.边框, 1)
                End If
            End If
            Dim Xia = MbLi.FindAll(Function(x) x.M.坐标.X = DWB.M.坐标.X And x.M.坐标.Y = DWB.M.坐标.Y + 1)
            If Xia.Count > 0 Then
                If Xia(0).Visibility = Visibility.Hidden Then
                    DWB.M.边框 = 替换.边框.下(DWB.M.边框, 1)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Setting the page number redraws everything through 设置全部, so assigning it, including from
    ''' Set_Card, is more than a store.
    ''' </summary>
    Public Property Pnum As Integer
        Get
            Return _Pnum
        End Get
        Set(value As Integer)
            _Pnum = value
            设置全部()

        End Set
    End Property

    Private _字数每页 As Integer
    Public Property 字数每页 As Integer
        Get
            Return _字数每页
        End Get
        Set(value As Integer)
            _字数每页 = value
        End Set
    End Property

    ''' <summary>
    ''' Only the muban_kongbi03 style reacts: CP2 is pointed at the shared 行.音画 list before it takes
    ''' 位置. Other styles ignore the call.
    ''' </summary>
    Public Sub 新赋值(位置 As Integer)

        Select Case _Style
            Case "muban_kongbi03"

                CP2.CardLi.LI = 行.音画
                CP2.新赋值(位置)

        End Select
    End Sub

    Private _Bai As Boolean
    Public Property Bai As Boolean
        Get
            Return _Bai
        End Get
        Set(value As Boolean)
            _Bai = value
        End Set
    End Property
    ''' <summary>
    ''' Only a True value is forwarded as ReEve; False is dropped.
    ''' </summary>
    Private Sub DoE_ReEv(b As Boolean)
        If b Then
            RaiseEvent ReEve(b)
        End If
    End Sub
    Public Event ReAction As ReActionEventHandler


    ''' <summary>
    ''' Unlike Pnum, changing the style triggers no redraw; the code that branches on _Style picks
    ''' up the new value on its next call.
    ''' </summary>
    Public Property Sty As String
        Get
            Return _Style
        End Get
        Set(value As String)
            _Style = value

        End Set
    End Property

    ''' <summary>
    ''' Moves every MbLi cell to the same offset: p becomes the left and top of each cell's 位移
    ''' margin, and SetWY then applies it.
    ''' </summary>
    Public Sub ModiXy(p As Point)
        For Each PD In MbLi
            PD.M.位移 = New Thickness(p.X, p.Y, 0, 0)
            PD.SetWY()
        Next
    End Sub

    ''' <summary>
    ''' Reports the background size packed into a Thickness, with the width in Right, the height in
    ''' Bottom, and Left and Top set to zero.
    ''' </summary>
    Private Sub BGLine_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        RaiseEvent ReWorkArea(New Thickness(0, 0, BGLine.ActualWidth, BGLine.ActualHeight))
    End Sub

    ''' <summary>
    ''' Stores the card at its 编号 slot in 行.音画, then redraws it only when its page, the whole part
    ''' of 编号 / 字数每页, is the page being shown. With 字数每页 = 20, card 45 is on page 2 and is drawn
    ''' only while Pnum = 2. Set_Card runs through Dispatcher.Invoke so the UI is touched on its own
    ''' thread, and any failure is logged instead of raised.
    ''' </summary>
    Private Sub Db_ReHy(h As CyvoTo.Card)

        Try

            行.音画(h.编号) = h
            If Int(h.编号 / 字数每页) = Pnum Then
                Dispatcher.Invoke(New HanziHandler(AddressOf Set_Card), New Object() {h, "Db_ReHy"})
            End If
        Catch ex As Exception
            Tlog.输出(ex)
        End Try
    End Sub

    ''' <summary>
    ''' For muban_kongbi03, a partial-input command has its JSON payload rewritten before it is
    ''' passed on: 起点 becomes 1 and 外行 becomes the Cp2Li count. Every other command and style is
    ''' forwarded unchanged.
    ''' </summary>
    Private Sub 接收指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)
        Select Case _Style
            Case "muban_kongbi03"
                If 指令 = 模板.单元事件.部分输入 Then
                    Dim JO = JsonConvert.DeserializeObject(Of 模板.多行)(编号.信息)
                    JO.起点 = 1
                    JO.外行 = Cp2Li.Count
                    编号.信息 = JsonConvert.SerializeObject(JO)
                End If
                RaiseEvent 返回指令(指令, 编号)
            Case Else
                RaiseEvent 返回指令(指令, 编号)
        End Select

    End Sub

    ''' <summary>
    ''' Turns a double-click on a flow text into a 流文输入 command. Its id combines the current page
    ''' with the flow's 编号, and its info is the flow serialized to JSON. Exceptions are caught
    ''' without logging, so a sender that is not a 流文本 produces no command.
    ''' </summary>
    Private Sub 流_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)

        Try
            Dim 流 = CType(sender, 流文本)


            Dim SN = New 模板.多行
            SN.起点 = 流.流.起点
            SN.长度 = 流.流.长度

            Dim BH As New 编号
            BH.页 = Pnum
            BH.组 = 流.流.编号
            Dim 事件 As New 模板.事件内容
            事件.编号 = BH.合成
            事件.信息 = JsonConvert.SerializeObject(流.流)
            RaiseEvent 返回指令(模板.单元事件.流文输入, 事件)
        Catch ex As Exception

        End Try
    End Sub

    Public Sub Set_Card(h As CyvoTo.Card, Optional 提示 As String = "")

        Try
            ' Slot of the card within its page: with 字数每页 = 20, card 47 sits at 位置 7.
            Dim 位置 As Integer = h.编号 Mod 字数每页


            M.M.卡片.汉字 = h.汉字


            M.SetCon()

            RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容(0, "开始进行文字的读取操作……"))

            Select Case _Style


                ' These styles follow the card's own page, so a card from another page switches
                ' the box to that page and, through the Pnum setter, redraws everything.
                Case "muban2020070400", "muban2020070401",
                        "muban2020040400",
                        "muban2021030100",
                        "muban2021090500"

                    Pnum = h.页码


            End Select
            Select Case _Style
                Case "muban_kongbi03"
                    CP2.行.页码 = Pnum
                    CP2.行.长度 = 字数每页
                    CP2.CardLi.LI = 行.音画
                    CP2.SetAll()

                Case "muban2021090500"
                    CP4.行.页码 = Pnum
                    CP4.行.长度 = 字数每页

            End Select
            ' A CP6Li cell is filled only when the card is on the shown page and a cell exists for
            ' its slot.
            If h.页码 = Pnum And 位置 < CP6Li.Count Then
                CP6Li(位置).SetCard(h)

            End If
            If ULLI.Count > 0 Then
                ' Row and column inside ULLI: with 字数每行 = 5 and 位置 7, R = 1 and Z = 2. Rows that
                ' hold no cards yet are skipped.
                Dim R = CInt(Int(位置 / 字数每行) Mod 字数每页)
                If ULLI(R).L.音画.Count > 0 Then
                    Dim Z = 位置 Mod 字数每行

                    ULLI(R).L.音画(Z) = h
                    ULLI(R).SetC()
                End If
            End If

            If BsLi.Count > 0 Then
                ' In BhDan, every BsLi item gets the page's first card, at index Pnum * 字数每页.
                ' Otherwise item R gets the card at Pnum * 字数每页 + R; for example, Pnum 2, 字数每页 20
                ' and R 1 give index 41.
                If _Style = "BhDan" Then
                    For I = 0 To BsLi.Count - 1
                        BsLi(I).Db_ReHy(行.音画(Pnum * 字数每页))
                    Next
                Else
                    Dim R = CInt(Int(位置 / 字数每行) Mod 字数每页)
                    BsLi(R).Db_ReHy(行.音画(Pnum * 字数每页 + R))
                End If
            End If

            UL_LI.ForEach(Sub(X)
                              ' A stroke or pen-control row takes only the card it shows (a pick from
                              ' it). Every other UL_LI reloads the pronunciation and redraws.
                              If Not X.U.元素 = 模板.内容类型.笔划 And Not X.U.元素 = 模板.内容类型.控笔 Then


                                  行.读音入音画(h)
                                  X.SetAll()
                              Else
                                  X.行卡赋值(h)
                              End If

                          End Sub)
            ' Each Cp2Li row reloads its text and first card from the card found in 行.音画 by its
            ' own 文号, whichever card triggered the call.
            Cp2Li.ForEach(Sub(C)

                              C.L.内容 = 替换.提取(行.音画, C.L.文号).汉字
                              C.L.内容转音画("SetCard====Cp2Li")
                              C.L.音画(0) = 替换.提取(行.音画, C.L.文号)
                              C.SetVal()

                          End Sub)
        Catch ex As Exception
            Tlog.输出(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Paper settings are not offered here: BhDuo shows an in-progress warning, and every other
    ''' style sends a hint that the template is fixed.
    ''' </summary>
    Public Sub 行列()

        Select Case Sty
            Case "BhDuo"
                Msg.Warning("正在开发请稍后", 200)
            Case Else
                RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容(0, "当前模板为固定模板,不支持纸张设置,谢谢配合"))
        End Select

    End Sub

    ''' <summary>
    ''' Pushes the row's special-cell settings to the child collections and panels and asks most of
    ''' them to reapply; it does nothing when there are no special cells or no cards. Flow texts
    ''' pick up only the 字距 of the special cell with the same 编号. CP5 receives the list without a
    ''' reapply call.
    ''' </summary>
    Public Sub 特殊格设置(Optional 打印 As Boolean = False)

        If Not 行.特殊格.Count > 0 Then Exit Sub


        If Not 行.音画.Count > 0 Then Exit Sub
        UL_LI.ForEach(Sub(x)

                          x.U.音画 = 行.音画
                          x.U.可调 = 行.可调
                          x.U.锁定 = 行.锁定


                          x.U.底格 = 行.底格
                          x.特殊格 = 行.特殊格

                          x.SetDige()

                      End Sub)
        流库.ForEach(Sub(x)
                         Trace.WriteLine(x.流.编号)
                         Dim 格 = 行.特殊格.Find(Function(y) y.编号 = x.流.编号)
                         If Not 格 Is Nothing Then
                             x.流.字距 = 格.字距
                             x.刷新()
                         End If
                     End Sub)

        Cp2Li.ForEach(Sub(x)

                          x.L.可调 = 行.可调
                          x.L.锁定 = 行.锁定


                          x.L.特殊格 = 行.特殊格
                          x.SetEli()

                      End Sub)
        BsLi.ForEach(Sub(x)

                         x.B.特殊格 = 行.特殊格

                         x.SetEli()

                     End Sub)

        CP2.行.可调 = 行.可调
        CP2.行.锁定 = 行.锁定
        CP2.行.特殊格 = 行.特殊格
        CP2.特殊格设置()
        CP4.行.可调 = 行.可调
        CP4.行.锁定 = 行.锁定
        CP4.行.特殊格 = 行.特殊格
        CP4.特殊格设置()


        ROW.L.特殊格 = 行.特殊格
        ROW.SetC()
        CP5.行.特殊格 = 行.特殊格

    End Sub

    ''' <summary>
    ''' Clears multi-selection in every child collection and in each single panel, so no selection
    ''' is left anywhere in the box.
    ''' </summary>
    Public Sub 取消多选()

        Ul.ForEach(Sub(x)
                       x.取消多选()
                   End Sub)

        ULLI.ForEach(Sub(x)
                         x.取消多选()
                     End Sub)


        UL_LI.ForEach(Sub(x)
                          x.取消多选()
                      End Sub)

        BsLi.ForEach(Sub(x)
                         x.取消多选()
                     End Sub)


        MbLi.ForEach(Sub(x)
                         x.取消多选()
                     End Sub)
        CP5.取消多选()
        CP6Li.ForEach(Sub(x)
                          x.取消多选()
                      End Sub)
        Cp2Li.ForEach(Sub(x)
                          x.取消多选()
                      End Sub)
        CP2.取消多选()
        CP4.取消多选()
        BSZ.取消多选()
        ROW.取消多选()

        IDUL.取消多选()
        M.取消多选()


    End Sub

    Public Event ReObj As ReObjEventHandler


    Private Sub RowsBox_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged


    End Sub

    Private Sub FixBox_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        设置坐标()
        ' The frame is set to drag only.
        DG.Dv.类型 = DragZoom.仅拖动
        ' The box's cells keep the mouse: its frame, drawn over them on hover, takes none.
        DG.IsHitTestVisible = False
    End Sub
    ''' <summary>
    ''' A stored coordinate of 0 counts as unplaced, and that axis is centred in 父尺寸; for example, a
    ''' width of 1000 and an Mbox width of 600 give a left of 200. 父尺寸 must be set before Loaded,
    ''' and a box moved to exactly 0 is centred again on the next load.
    ''' </summary>
    Private Sub 设置坐标()
        Canvas.SetLeft(Mbox, IIf(行.坐标.X = 0, (父尺寸.Width - Mbox.Width) / 2, 行.坐标.X))
        Canvas.SetTop(Mbox, IIf(行.坐标.Y = 0, (父尺寸.Height - Mbox.Height) / 2, 行.坐标.Y))
    End Sub
    Private Sub FixBox_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseLeftButtonUp
        ' A click with left Ctrl held down does not report the properties.
        If Not Keyboard.IsKeyDown(Key.LeftCtrl) Then
            返回属性()
        End If
    End Sub

    Private _父尺寸 As Size
    Public Property 父尺寸 As Size
        Get
            Return _父尺寸
        End Get
        Set(value As Size)
            _父尺寸 = value
        End Set
    End Property

    ''' <summary>
    ''' Applies a drag delta after converting it by 行.角度 through 坐标.转坐标, and treats an unset Canvas
    ''' position (NaN) as 0. The result is saved to 行.坐标 so that 设置坐标 restores it. The frame is told
    ''' its left side is exposed when X is 35 or less.
    ''' </summary>
    Private Sub DG_返回位移(P As Point)

        P = 坐标.转坐标(P, 行.角度)
        Dim L = Canvas.GetLeft(Mbox)
        Dim T = Canvas.GetTop(Mbox)
        Canvas.SetLeft(Mbox, IIf(Double.IsNaN(L), 0, L) + P.X)
        Canvas.SetTop(Mbox, IIf(Double.IsNaN(T), 0, T) + P.Y)
        行.坐标 = New Point(Canvas.GetLeft(Mbox), Canvas.GetTop(Mbox))
        DG.左侧露出 = IIf(行.坐标.X > 35, False, True)
    End Sub
    Private Sub DG_指令(C As 模板.操作类型)

        Select Case C

            Case 模板.操作类型.属性
                返回属性()
        End Select

    End Sub
    ''' <summary>
    ''' Sends the whole row state as JSON in a 表格位移 command with id 0.
    ''' </summary>
    Private Sub 返回属性()
        Dim E As New 模板.事件内容(0)
        E.信息 = JsonConvert.SerializeObject(行)
        RaiseEvent 返回指令(模板.单元事件.表格位移, E)

    End Sub
    ''' <summary>
    ''' The lock state is held by the drag frame; setting it also calls the frame's 锁定 to apply it.
    ''' </summary>
    Public Property 锁定 As Boolean
        Get
            Return DG.Dv.锁定
        End Get
        Set(value As Boolean)
            DG.Dv.锁定 = value
            DG.锁定()
        End Set
    End Property


    ''' <summary>
    ''' On hover, a locked box hides its frame; otherwise the frame is resized to Mbox before it is
    ''' shown.
    ''' </summary>
    Private Sub 显示拖动(Optional 提示 As String = "")

        If 锁定 Then
            DG.HideMe()

        Else


            重绘拖动区()
            DG.ShowMe()
        End If

    End Sub
    Private Sub 隐藏拖动()
        DG.HideMe()
    End Sub
    Private Sub 重绘拖动区()
        DG.Dv.尺寸 = Mbox.RenderSize
    End Sub
    ''' <summary>
    ''' Keeps the frame's size equal to Mbox's rendered size while the mouse moves.
    ''' </summary>
    Private Sub AutoBox_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        重绘拖动区()
    End Sub
    Private Sub AutoBox_MouseEnter(sender As Object, e As MouseEventArgs) Handles Me.MouseEnter
        显示拖动()
    End Sub

    Private Sub AutoBox_MouseLeave(sender As Object, e As MouseEventArgs) Handles Me.MouseLeave
        隐藏拖动()
    End Sub

    Private Sub DG_ReDv(V As ED_Drag.Dvalue, 提示 As String)

    End Sub


End Class
