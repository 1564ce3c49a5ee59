' Lays out a grid of PY_Pbox character cells inside a bordered, draggable box on a canvas, and
' fills the cells with entries from CLI. All layout state lives in L. Setting XYN builds or hides
' cells and sizes the grid through SetCell. Setting Con or Pnum refills the visible cells through
' SetCon, which picks entries by Ftyp and L.重复. Cell events come in through 接收指令 and go out as
' 返回指令, and SetCell and every mouse-up report L as JSON. The DG frame moves MainBox and stores the
' new position in L.坐标, which SetCell reuses.
Imports CyvoTo.数据
Imports CyvoTo
Imports System.Windows.Media.Effects
Imports Newtonsoft.Json
Imports CyvoTo.模板
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Public Class HYBox
    Public Property 版本 As 软件版本 = 0
    Public Property 右键 As New 右键
    Private Class Bline
        Public Property Margin As New Thickness(2)
        Public Property Border As New Thickness(1)
    End Class
    Dim Kongxinzi As New StrKongxin With {
        .KxLine = 0,
        .Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
        }
    Public Event ReSnum(i As Integer)
    Public Event RePage(Pc As Integer, Pi As Integer)

    Public Event ReWorkArea(W As Thickness) '变化工作区
    Public Event 返回指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)
    Dim BLi As New List(Of PY_Pbox)
    Public Property CLI As New CardLI
    ''' <summary>
    ''' Holds all layout state: grid size, cell size, spacing, page, position, borders and special
    ''' cells. 返回属性 and 接收指令 serialize it whole, so any field added here travels with those events.
    ''' </summary>
    Public Property L As 行 = New 行 With {
            .锁定 = "",
        .尺寸 = New Size(80, 120),
        .可调 = "-1",
        .字号 = 45,
        .字卡 = 模板.字卡类型.汉字可调,
        .间距 = 2
    }
    Dim Snum As Integer = 1
    ''' <summary>
    ''' Cell count of the current grid, kept by the XYN setter. It bounds the SetCon loops, so while
    ''' it is still 0 (before XYN is set), setting Con fills nothing.
    ''' </summary>
    Dim 字数 As Integer = 0
    Dim _PNum As Integer = 0
    Dim _Ftyp As String = ""
    ''' <summary>
    ''' Only "Yin" selects the pinyin card type, and every other value selects the adjustable hanzi
    ''' type. Existing cells pick up the new type at the next SetCell, which copies L.字卡 into each
    ''' visible cell.
    ''' </summary>
    Public Property Ftyp As String
        Set(value As String)
            _Ftyp = value
            Select Case value
                Case "Yin"
                    L.字卡 = 模板.字卡类型.拼音可调
                Case Else
                    L.字卡 = 模板.字卡类型.汉字可调
            End Select
        End Set
        Get
            Return _Ftyp
        End Get
    End Property
    Public Property Sty As String = ""
    ''' <summary>
    ''' The column and row counts are written to L first, so the getter already returns the new size
    ''' when 字数 is computed. Example: a value of 3×4 gives 字数 = 12 before SetCell runs.
    ''' </summary>
    Public Property XYN As Size '更改尺寸时粘包改变尺寸'
        Set(value As Size)
            L.列数 = value.Width
            L.行数 = value.Height
            字数 = XYN.Width * XYN.Height
            SetCell()
        End Set
        Get
            Return New Size(L.列数, L.行数)
        End Get
    End Property
    Public Property Con As String
        Set(value As String)
            L.内容 = value
            SetCon()
        End Set
        Get
            Return L.内容
        End Get
    End Property

    Public Sub SetEli(Optional 打印 As Boolean = False)
        ' When printing in any version other than 演示, the call returns without refreshing.
        If 打印 And 版本 <> 软件版本.演示 Then Exit Sub
        Select Case Ftyp
            Case "1H", "1K", "1HK"
                SetT()
        End Select
    End Sub

    Public Sub SetCon(Optional 打印 As Boolean = False)
        '填写内容时自动替换单元内容'
        If 打印 AndAlso 版本 <> 软件版本.演示 Then L.特殊格.Clear()
        Try
            ' Before filling, each cell's 编号 is re-derived from its current 编号 and L.页码, so Pnum
            ' must have updated L.页码 before this runs.
            BLi.ForEach(Sub(x) x.卡.编号 = New 编号().新码(x.卡.编号, L.页码))
            Select Case _Ftyp
                Case "1H", "1K", "1HK", "Han", "Yin"
                    For i As Integer = 0 To 字数 - 1

                        ' nr counts rows across pages, and nc counts cells across pages. Example:
                        ' 3 columns and 4 rows, page 1, i = 5 gives nr = 4 + 1 = 5 and nc = 12 + 5
                        ' = 17.
                        Dim nr As Integer = _PNum * XYN.Height + Int(i / L.列数)
                        Dim nc As Integer = _PNum * XYN.Height * L.列数 + i

                        ' Cells hidden by SetCell for being past the current grid are skipped.
                        If BLi(i).Visibility = Visibility.Visible Then
                            Select Case L.重复
                                Case 重复类型.单行
                                    BLi(i).卡.卡片 = 替换.提取(CLI.LI, nr)
                                    BLi(i).卡.锁定 = 锁定状态.可调
                                    BLi(i).卡.类型 = IIf(Ftyp = "Han", 模板.字卡类型.汉字可调, IIf(Ftyp = "Yin", 模板.字卡类型.拼音可调, 模板.字卡类型.音字同步))
                                Case 重复类型.整篇
                                    ' Entries wrap within the page by the list length. With an
                                    ' empty list the Mod throws, and the Catch at the end stops
                                    ' the fill with no error raised.
                                    BLi(i).卡.卡片 = 替换.提取(CLI.LI, i Mod CLI.LI.Count)
                                    BLi(i).卡.锁定 = 锁定状态.可调
                                    BLi(i).卡.类型 = IIf(Ftyp = "Han", 模板.字卡类型.汉字可调, IIf(Ftyp = "Yin", 模板.字卡类型.拼音可调, 模板.字卡类型.音字同步))
                                Case 重复类型.循环
                                    ' Every cell on the page shows the same entry, the one at the
                                    ' page number.
                                    BLi(i).卡.卡片 = 替换.提取(CLI.LI, Pnum)
                                    BLi(i).卡.锁定 = 锁定状态.可调
                                    BLi(i).卡.类型 = IIf(Ftyp = "Han", 模板.字卡类型.汉字可调, IIf(Ftyp = "Yin", 模板.字卡类型.拼音可调, 模板.字卡类型.音字同步))
                                Case Else
                                    ' 一次, and any other 重复 (the presets' 单格重复, 拼音间隔 …): the cell counted across pages.
                                    BLi(i).卡.卡片 = 替换.提取(CLI.LI, nc)
                                    BLi(i).卡.锁定 = 锁定状态.可调
                                    BLi(i).卡.类型 = IIf(Ftyp = "Han", 模板.字卡类型.汉字可调, IIf(Ftyp = "Yin", 模板.字卡类型.拼音可调, 模板.字卡类型.音字同步))
                            End Select
                            BLi(i).SetCon()
                            BLi(i).SetT()
                        End If
                    Next
                Case "2H"

                    For i As Integer = 0 To 字数 - 1

                        Dim nr As Integer = _PNum * XYN.Height + Int(i / L.列数)
                        Dim nc As Integer = _PNum * XYN.Height * L.列数 + i

                        If BLi(i).Visibility = Visibility.Visible Then
                            Select Case L.重复
                                Case 重复类型.单行
                                    ' Mod binds tighter than +, so within each row the even
                                    ' columns show entry 2·nr and the odd columns show entry
                                    ' 2·nr+1. Example: 4 columns, page 0, i = 5 gives nr = 1 and
                                    ' column 1, so entry 3.
                                    BLi(i).卡.卡片 = 替换.提取(CLI.LI, nr * 2 + i Mod L.列数 Mod 2)
                                    BLi(i).卡.锁定 = 锁定状态.可调
                                    BLi(i).卡.类型 = 字卡类型.音字同步
                                Case 重复类型.整篇
                                    BLi(i).卡.卡片 = 替换.提取(CLI.LI, i Mod CLI.LI.Count)
                                    BLi(i).卡.锁定 = 锁定状态.可调
                                    BLi(i).卡.类型 = 字卡类型.音字同步
                                Case 重复类型.循环
                                    BLi(i).卡.卡片 = 替换.提取(CLI.LI, Pnum)
                                    BLi(i).卡.锁定 = 锁定状态.可调
                                    BLi(i).卡.类型 = 字卡类型.音字同步
                                Case Else
                                    ' 一次, and any other 重复: the cell counted across pages.
                                    BLi(i).卡.卡片 = 替换.提取(CLI.LI, nc)
                                    BLi(i).卡.锁定 = 锁定状态.可调
                                    BLi(i).卡.类型 = 字卡类型.音字同步
                            End Select
                            BLi(i).SetCon()
                            BLi(i).SetT()
                        End If
                    Next
                Case "2K"


                    ' Only the first two cells of each row are filled here, with entries p and
                    ' p+1, and they are read directly through CLI's indexer rather than through
                    ' 替换.提取. The remaining cells in the row keep their previous cards.
                    For i As Double = 0 To XYN.Height - 1
                        '一行两个字所以*2
                        Dim p As Integer = _PNum * XYN.Height * 2 + i * 2
                        Dim n As Integer = i * L.列数
                        BLi(n).卡.卡片 = CLI(p)
                        BLi(n).SetCon()

                        BLi(n + 1).卡.卡片 = CLI(p + 1)
                        BLi(n + 1).SetCon()

                    Next
                Case Else
                    For i As Integer = 0 To 字数 - 1
                        ' Cells map one-to-one onto entries, page after page. Example: 字数 = 12 on
                        ' page 2 puts entry 24 + i in cell i.
                        Dim tm As Integer = _PNum * 字数 + +i
                        Dim 字卡 = CLI(tm)
                        BLi(i).卡.卡片 = 字卡
                        BLi(i).SetCon()

                    Next
            End Select
        Catch ex As Exception
        End Try
    End Sub
    Public Property Pnum() As Integer
        Get
            Return _PNum
        End Get
        Set(ByVal value As Integer)
            ' _PNum and L.页码 are both set before SetCon, because SetCon reads the page from both
            ' of them.
            _PNum = value
            L.页码 = value
            SetCon()
        End Set
    End Property
    ''' <summary>
    ''' Builds missing cells, hides extra ones, restyles the visible ones, then resizes the grid and
    ''' border and positions the box. It does not fill content, so Con or Pnum must be set
    ''' afterwards.
    ''' </summary>
    Private Sub SetCell()
        Dim Li As Integer = (XYN.Width * XYN.Height)
        L.列数 = XYN.Width
        L.行数 = XYN.Height
        ' BLi only ever grows. Each cell is created with Id equal to its index, and shrinking the
        ' grid hides cells instead of removing them.
        For i As Integer = BLi.Count To Li - 1
            Dim B As New PY_Pbox With {
                .Margin = New Thickness(IIf(L.间距 < 0, 0, L.间距), IIf(L.间距 < 0, 0, L.间距), 0, 0)
            }
            L.组号 = 1
            ' The new cell's 编号 is composed from the page, group 1, L.行号 and the cell index.
            B.卡.编号 = New 数据.编号(L.页码, L.组号, L.行号, i).合成
            AddHandler B.返回指令, AddressOf 接收指令
            B.版本 = 版本
            B.卡.Id = i
            BLi.Add(B)
            MainGrid.Children.Add(B)
        Next
        For Each x In BLi
            If x.卡.Id >= Li Then
                x.Visibility = Visibility.Hidden
            Else
                x.Visibility = Visibility.Visible
                Dim mm = x.卡.Id Mod L.列数
                Dim sx = 特殊(x.卡.编号, L, "")
                x.卡.边框 = 边框计算(x)
                ' Cell height is always 1.5 × the cell width, so L.尺寸.Height is never used.
                ' Example: a width of 80 gives a height of 120.
                x.卡.尺寸 = New Size(L.尺寸.Width, L.尺寸.Width / 2 * 3)
                x.卡.文字颜色 = sx.文字颜色
                x.卡.文字透明 = sx.文字透明
                x.卡.线框颜色 = sx.线框颜色
                x.卡.线框透明 = sx.线框透明
                x.卡.底格颜色 = sx.底格颜色
                x.卡.底格透明 = sx.底格透明
                x.卡.背景颜色 = sx.背景颜色
                x.卡.类型 = L.字卡
                x.卡.状态 = sx.状态
                x.卡.字号 = sx.字号
                x.卡.字样 = sx.字样
                x.卡.字体 = sx.字体
                x.卡.底格 = sx.底格
                x.Margin = New Thickness(L.间距 / 2, L.行距 / 2, L.间距 / 2, L.行距 / 2)
                x.SetBI()
                x.SetS()
            End If
        Next
        ' Example: width 80, spacing 2 and 3 columns give a grid width of (80 + 2) × 3 = 246.
        MainGrid.Width = (L.尺寸.Width + L.间距) * L.列数
        MainGrid.Height = (L.尺寸.Width / 2 * 3 + L.行距) * XYN.Height
        KuB.Width = MainGrid.Width + L.框距.Left + L.框距.Right
        KuB.Height = MainGrid.Height + L.框距.Top + L.框距.Bottom
        KuB.BorderBrush = L.外框颜色
        KuB.BorderThickness = L.边框
        KuB.Opacity = L.外框透明度 / 100
        ' A coordinate of 0 means the position is unset. The box is then centred in 父尺寸, less a
        ' 20-unit margin. A box dragged to exactly 0 is recentred on the next SetCell.
        Canvas.SetLeft(MainBox, IIf(L.坐标.X = 0, (父尺寸.Width - KuB.Width - 20) / 2, L.坐标.X))
        Canvas.SetTop(MainBox, IIf(L.坐标.Y = 0, (父尺寸.Height - KuB.Height - 20) / 2, L.坐标.Y))
        返回属性()
    End Sub

    ''' <summary>
    ''' When spacing or row spacing is zero, neighbouring cells touch. Only the first column then
    ''' keeps a left edge, and only the first row keeps a top edge, so shared edges are drawn once.
    ''' Right and bottom edges are always kept. Example: 3 columns with both spacings at zero gives
    ''' Id 4 (row 1, column 1) the thickness (0, 0, right, bottom).
    ''' </summary>
    Private Function 边框计算(B As PY_Pbox) As Thickness
        边框计算 = New Thickness
        If L.间距 = 0 Then
            '间距为零时' 
            If L.行距 = 0 Then
                '行距为零时' 
                If Int(B.卡.Id / L.列数) = 0 Then
                    '首行时' 
                    If Int(B.卡.Id Mod L.列数) = 0 Then
                        '首列时' 
                        边框计算 = New Thickness(L.内框.Left, L.内框.Top, L.内框.Right, L.内框.Bottom)
                    Else
                        边框计算 = New Thickness(0, L.内框.Top, L.内框.Right, L.内框.Bottom)
                    End If
                Else
                    If Int(B.卡.Id Mod L.列数) = 0 Then
                        边框计算 = New Thickness(L.内框.Left, 0, L.内框.Right, L.内框.Bottom)
                    Else
                        边框计算 = New Thickness(0, 0, L.内框.Right, L.内框.Bottom)
                    End If
                End If
            Else
                ' With row spacing set, top edges stay on every row, and only the left edge
                ' depends on the column.
                If Int(B.卡.Id Mod L.列数) = 0 Then
                    边框计算 = New Thickness(L.内框.Left, L.内框.Top, L.内框.Right, L.内框.Bottom)
                Else
                    边框计算 = New Thickness(0, L.内框.Top, L.内框.Right, L.内框.Bottom)
                End If
            End If
        Else
            ' With column spacing set, left edges stay on every column, and only the top edge
            ' depends on the row.
            If L.行距 = 0 Then
                If Int(B.卡.Id / L.列数) = 0 Then
                    边框计算 = New Thickness(L.内框.Left, L.内框.Top, L.内框.Right, L.内框.Bottom)
                Else
                    边框计算 = New Thickness(L.内框.Left, 0, L.内框.Right, L.内框.Bottom)
                End If
            Else
                边框计算 = New Thickness(L.内框.Left, L.内框.Top, L.内框.Right, L.内框.Bottom)
            End If
        End If
    End Function



    Private Sub B_ReHy(ByVal h As CyvoTo.Card) '替换内容时'

    End Sub
    Public Sub SetCard(ByVal h As Card)
        Try
            ' The replaced entry is stored by its 编号, and every cell showing an entry with the
            ' same 编号 is refreshed.
            CLI(h.编号) = h
            BLi.ForEach(Sub(x)
                            If x.卡.卡片.编号 = h.编号 Then
                                x.卡.卡片 = h
                                x.SetCon()
                            End If
                        End Sub)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Re-applies each cell's current offset. It does not change 位移.
    ''' </summary>
    Public Sub ModiXY(ByVal p As Point)
        For Each x In BLi
            x.SetWY()
        Next
    End Sub
    Private Sub KuB_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        ' The box's actual width and height are sent in the Right and Bottom slots of the
        ' Thickness, with Left and Top at 0.
        RaiseEvent ReWorkArea(New Thickness(0, 0, KuB.ActualWidth, KuB.ActualHeight))
    End Sub
    ''' <summary>
    ''' Resizes the cells and recomputes the grid and border sizes. Unlike SetCell, it does not
    ''' reposition the box or raise 返回属性.
    ''' </summary>
    Public Sub CellSize(ByVal V As Size)
        L.尺寸 = V
        SetS()
        MainGrid.Width = (L.尺寸.Width + L.间距) * L.列数
        MainGrid.Height = (L.尺寸.Width / 2 * 3 + L.行距) * XYN.Height
        KuB.Width = MainGrid.Width + L.框距.Left + L.框距.Right
        KuB.Height = MainGrid.Height + L.框距.Top + L.框距.Bottom
    End Sub

    Public Sub SetS() '修改单个单元大小时'
        Dim sa As New Size
        For Each x In BLi
            x.卡.尺寸 = New Size(L.尺寸.Width, L.尺寸.Width / 2 * 3)
            x.SetS() '修改大小时'
            sa = New Size(x.Width, x.Height)
        Next
    End Sub

    ''' <summary>
    ''' Pushes L.位移 into every cell, including hidden ones.
    ''' </summary>
    Public Sub SetWY() '修改位移时'
        For Each x In BLi
            x.卡.位移 = L.位移
            x.SetWY()
        Next
    End Sub


    Public Sub SetT()
        Try
            For Each x In BLi

                Dim i As Integer = x.卡.Id
                Dim m = i Mod L.列数
                ' Special-cell lookup here uses 1-based page and row numbers set on a 行 from 新行(L,
                ' 0), while SetCell passes L itself to 特殊.
                Dim 行 As 行 = 新行(L, 0)
                行.页码 = Pnum + 1
                行.行号 = Int(i / L.列数) + 1
                Dim 特格单元 = 特殊(x.卡.编号, 行, "")
                x.卡.字样 = 特格单元.字样
                x.卡.事件 = 特格单元.事件
                x.卡.状态 = 特格单元.状态
                x.卡.字号 = 特格单元.字号
                x.卡.字体 = 特格单元.字体
                x.卡.文字透明 = 特格单元.文字透明
                x.卡.文字颜色 = 特格单元.文字颜色
                x.SetT()
                x.SetCon()
            Next

        Catch ex As Exception
            ' A failure in any cell stops the loop for the remaining cells, and the exception text
            ' is written to the trace.
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Relays every cell event upward as 返回指令. For cell-style events, 编号 is first reduced modulo
    ''' the column count: with 5 columns, 12 becomes 2. For 取消多选, the layout is attached as JSON.
    ''' </summary>
    Private Sub 接收指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        Select Case 指令
            Case 模板.单元事件.单元例字, 模板.单元事件.单元描红, 模板.单元事件.单元空心, 模板.单元事件.单元散点, 模板.单元事件.单元区块, 模板.单元事件.单元空白, 模板.单元事件.单元默认, 模板.单元事件.插入回字, 模板.单元事件.插入米字, 模板.单元事件.插入田字, 模板.单元事件.插入方格, 模板.单元事件.自制底格, 模板.单元事件.载入底格, 模板.单元事件.更多底格 '单元格子事件（需加列 行 页码）'
                内容.编号 = 内容.编号 Mod L.列数

            Case 模板.单元事件.取消多选 '单元格子事件（整列多选组数不用加行,加页码 行列）'

                内容.信息 = JsonConvert.SerializeObject(L)

        End Select
        RaiseEvent 返回指令(指令, 内容)
    End Sub

    ''' <summary>
    ''' Selects each cell whose decoded 编号 has a 列 equal to the argument. Hidden cells are included.
    ''' </summary>
    Public Sub 选择整列(列 As Long)
        BLi.ForEach(Sub(x)
                        Dim 编号 As New 编号
                        编号.分解(x.卡.编号)
                        If 编号.列 = 列 Then
                            Trace.WriteLine(编号.列 & "====" & 列)
                            x.状态选中()
                        End If
                    End Sub)
    End Sub

    ''' <summary>
    ''' Only the 行 part of the decoded 编号 is compared, so page and column do not affect which cells
    ''' are selected.
    ''' </summary>
    Public Sub 选择整行(编号 As Long)
        Dim 行 As New 数据.编号
        行.分解(编号)
        BLi.ForEach(Sub(x)
                        Dim 当前 As New 数据.编号
                        当前.分解(x.卡.编号)
                        If 当前.行 = 行.行 Then
                            x.状态选中()
                        End If
                    End Sub)
    End Sub

    Public Sub 取消多选()
        BLi.ForEach(Sub(x) x.取消多选())
    End Sub
    Public Event ReObj(k As String, o As Object)
    Private Sub RowsBox_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        ' Reports this box under the key "HanYin" each time its size changes.
        RaiseEvent ReObj("HanYin", Me)
    End Sub

    Private Sub HYBox_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)
    End Sub

    Private Sub DG_ReDv(V As ED_Drag.Dvalue, 提示 As String) Handles DG.ReDv

    End Sub

    Private Sub DG_返回位移(P As Point) Handles DG.返回位移
        ' The drag delta is passed through 坐标.转坐标 with L.角度 before being added to the canvas
        ' position. The result is stored in L.坐标 so that SetCell keeps it.
        P = 坐标.转坐标(P, L.角度)
        Canvas.SetLeft(MainBox, Canvas.GetLeft(MainBox) + P.X)
        Canvas.SetTop(MainBox, Canvas.GetTop(MainBox) + P.Y)
        L.坐标 = New Point(Canvas.GetLeft(MainBox), Canvas.GetTop(MainBox))
        ' 左侧露出 is true when the box's left edge is at 35 or less.
        DG.左侧露出 = IIf(L.坐标.X > 35, False, True)
    End Sub
    Public Property 锁定 As Boolean
        Set(value As Boolean)
            DG.Dv.锁定 = value
            DG.锁定()
        End Set
        Get
            Return DG.Dv.锁定
        End Get
    End Property

    Private Sub 显示拖动(Optional 提示 As String = "")
        ' While locked, hovering hides the drag frame instead of showing it.
        If 锁定 Then
            DG.HideMe()
            Exit Sub
        End If
        重绘拖动区()
        DG.ShowMe()
    End Sub
    Private Sub 隐藏拖动()
        DG.HideMe()
    End Sub


    Private Sub 重绘拖动区()
        ' The drag frame is sized to MainBox's rendered size on every mouse move and before each
        ' show, so it follows resizes.
        DG.Dv.尺寸 = MainBox.RenderSize
    End Sub

    Private Sub AutoBox_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        重绘拖动区()
    End Sub

    Private Sub AutoBox_MouseEnter(sender As Object, e As MouseEventArgs) Handles Me.MouseEnter
        显示拖动()
    End Sub

    Private Sub AutoBox_MouseLeave(sender As Object, e As MouseEventArgs) Handles Me.MouseLeave
        隐藏拖动()
    End Sub
    ''' <summary>
    ''' Reference area used to centre the box when its coordinates are 0. It defaults to A4
    ''' portrait.
    ''' </summary>
    Public Property 父尺寸 As Size = 打印纸.A4().纵向
    Private Sub HYBox_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        DG.Dv.类型 = DragZoom.仅拖动
        ' The box's cells keep the mouse: its frame, drawn over them on hover, takes none.
        DG.IsHitTestVisible = False
    End Sub

    Private Sub HYBox_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseUp
        返回属性()
    End Sub
    ''' <summary>
    ''' Sends the whole layout as JSON under 表格位移. This happens at the end of SetCell and on every
    ''' mouse release inside the box.
    ''' </summary>
    Private Sub 返回属性()
        Dim i As New 事件内容(0)
        i.信息 = JsonConvert.SerializeObject(L)
        RaiseEvent 返回指令(模板.单元事件.表格位移, i)
    End Sub
End Class
