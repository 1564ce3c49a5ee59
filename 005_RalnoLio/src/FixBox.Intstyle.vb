' Rebuilds grid g for the page layout named by _Style. It first empties g's rows, columns and
' children and the CbList and PbList collections, then runs one Select Case branch. Fixed-cell
' layouts fill a FixClass (grid size, cell size, rows, columns, ColNull, cell lists, font) and
' pass it to Fis, to a new FixSub, or to helpers such as XY, Shan, Hua, Shuang, Zuanwen and
' Meilan. The other branches create DWB, Li_Pbox, UL_LI, BS_Pbox, 组行 and card controls directly,
' subscribe 接收指令 to their 返回指令 events and register them in shared lists such as MbLi, Ul, UL_LI,
' BsLi and ULLI, reading settings from 行 and the page number Pnum. Afterwards 设置坐标 runs and BGLine
' gets the style resource named by NewStyle, or by _Style when NewStyle is empty.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Grid
Imports System.Windows.Media
Imports Fenmetra.Main
Imports CyvoTo
Imports FenmetraControls
Imports FenmetraControls.Main

Partial Public Class FixBox
    Inherits UserControl


    ''' <summary>
    ''' g is the container that is rebuilt. Each call discards what an earlier call put in it, so
    ''' the same grid can be switched from one layout to another.
    ''' </summary>
    Private Sub Intstyle(g As Grid, Optional d As Boolean = False)
        ' Definitions are cleared because branches call InitRows and InitColumns or add
        ' RowDefinitions themselves, and would otherwise append to the definitions left by the
        ' previous layout.
        g.RowDefinitions.Clear()
        g.ColumnDefinitions.Clear()
        g.Children.Clear()
        ' Only CbList and PbList are emptied here. MbLi, Ul, UL_LI, BsLi, WrapLI and Cp2Li keep
        ' their items, so branches that search them by 编号, Name or Count (BhDan, muban_kongbi04,
        ' muban_kongbi05, M20062500) can find controls created by an earlier call.
        CbList.Clear()
        PbList.Clear()
        ' NewStyle defaults to the layout name. Branches that assign "无", "边框", "PX2", "BhDuo" or
        ' "Qianziwen" choose a different BGLine style resource at the end of the method.
        NewStyle = _Style
        ' Index of the first card on the current page. For example, page 2 with 12 characters per
        ' page starts at card 24. Only the ShanLv7 branch reads it, and that branch advances it by
        ' one for each cell it builds.
        Dim AllNum As Integer = _Pnum * _字数每页
        ' A name that matches no Case builds nothing, but 设置坐标 and the style lookup after the
        ' Select still run.
        Select Case _Style
            Case "Baxing" '大格8行
                ' The width is about the column count times the cell width: 9 × 46.6 = 419.4,
                ' rounded to 419. The height 12 × 35 = 420 equals 7 rows × 60.
                Dim Fhb As FixClass = New FixClass With {.Grid = g, .GridSize = New Size(419, 12 * 35), .CellSize = New Size(46.6, 60)}
                ' Index lists are passed to Tolist as comma-separated text. Here the single column
                ' index 4 goes into ColNull.
                Fhb.ColNull = Fhb.Tolist("4")
                Fhb.Column = 9 : Fhb.CellType = "方格" : Fhb.Row = 7 : Fhb.FontSize = 32 : Fhb.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                Fhb.DWBLI = MbLi : Fhb.BDLi = BDLi : Fhb.Shiti = 行.字样 : Fhb.FontFamily = 行.字体 : Fhb.Jinmi = True
                ' Every FixClass property must be set before this call, because the build in Fis
                ' reads the completed description.
                Fis.X_Y_DWB(Fhb)
            Case "Jueju7" '大格3行
                ' The size follows from the cells: 6 columns × 60 = 360 wide and 7 rows × 60 = 420
                ' high.
                Dim Fj As FixClass = New FixClass With {.Grid = g, .GridSize = New Size(360, 420)}
                ' Empty text gives empty CellElist and CellHlist. ColNull names the first and last
                ' column indices, 0 and 5.
                Fj.CellElist = Fj.Tolist("") : Fj.CellHlist = Fj.Tolist("") : Fj.CellSize = New Size(60, 60) : Fj.CellType = "回字格" : Fj.ColNull = Fj.Tolist("0,5")
                Fj.Column = 6 : Fj.Row = 7 : Fj.FontSize = 32 : Fj.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                Fj.DWBLI = MbLi : Fj.BDLi = BDLi : Fj.Shiti = 行.字样 : Fj.FontFamily = 行.字体 : Fj.KuoHao = False : Fj.Jinmi = True
                ' Jueju7 and Baxing both build through Fis.X_Y_DWB. The FixSub branches create
                ' their own FixSub instance instead.
                Fis.X_Y_DWB(Fj)
            Case "Jueju7B"
                ' This branch builds into MainGrid with 6 and 7 as its counts. It does not use the
                ' parameter g.
                JueHeng7(MainGrid, 6, 7)
            Case "Y60X11"
                ' The height comes from 11 rows × 54 = 594. The 612 width is passed as given.
                Dim Y As FixClass = New FixClass With {.Grid = g, .GridSize = New Size(612, 594)}
                ' The highest index, 121, equals 11 × 11, the cell count of this grid.
                Y.CellElist = Y.Tolist("1,2,3,4,5,6,7,8,9,10,11,12,13,21,22,23,33,34,44,45,55,67,77,78,88,89,99,100,101,109,110,111,112,113,114,115,116,117,118,119,120,121")
                Y.CellHlist = Y.Tolist("") : Y.CellSize = New Size(54, 54) : Y.CellType = "方格" : Y.ColNull = Y.Tolist("5")
                ' Move is 8 and Pblist is the shared PList. Both settings are also used by ZGJ9X9
                ' and the other FixSub layouts.
                Y.Column = 11 : Y.Row = 11 : Y.FontSize = 32 : Y.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0)) : Y.Move = 8 : Y.Pblist = PList
                Y.Shiti = 行.字样 : Y.FontFamily = 行.字体 : Y.DWBLI = MbLi : Y.BDLi = BDLi : Y.Jinmi = True
                ' This layout is built by a fresh FixSub, not by the shared Fis.
                Dim Y1 As New FixSub
                Y1.X_Y_DWB(Y)
            Case "F14X6"
                ' The settings are written through the local F14, and Fib is what is passed to
                ' Fis. The numbers fit together: 14 columns × 70 = 980 and 6 rows × 90 = 540.
                Dim F14 As FixClass = Fib : F14.Grid = g : F14.GridSize = New Size(980, 540) : F14.Column = 14 : F14.Row = 6 : F14.CellSize = New Size(70, 90)
                ' ColNull names the outer column indices 0 and 13 of the 14 columns. KuoHao is
                ' turned off, and the font size rises to 55 for the larger cells.
                F14.ColNull = F14.Tolist("0,13") : F14.KuoHao = False : F14.FontSize = 55 : F14.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                F14.DWBLI = MbLi : F14.Shiti = 行.字样 : F14.FontFamily = 行.字体 : F14.Jinmi = True
                Fis.X_Y_DWB(Fib)
            Case "YJMRX"
                ' 9 columns × 70 = 630 and 9 rows × 90 = 810. The outer columns 0 and 8 go into
                ' ColNull.
                Dim Fb As FixClass = Fib : Fb.Grid = g : Fb.GridSize = New Size(630, 810) : Fb.Column = 9 : Fb.Row = 9 : Fb.CellSize = New Size(70, 90)
                Fb.ColNull = Fb.Tolist("0,8") : Fb.KuoHao = False : Fb.FontSize = 55 : Fb.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                Fb.DWBLI = MbLi : Fb.Shiti = 行.字样 : Fb.FontFamily = 行.字体 : Fb.Jinmi = True
                Fis.X_Y_DWB(Fib)
            Case "TXZYK"
                ' 10 columns × 60 = 600 and 9 rows × 60 = 540, with 米字格 cells. ColNull lists the
                ' first two column indices, 0 and 1.
                Dim F10X9 As FixClass = Fib : F10X9.Grid = g : F10X9.GridSize = New Size(600, 540) : F10X9.Column = 10 : F10X9.Row = 9 : F10X9.CellType = "米字格"
                F10X9.CellSize = New Size(60, 60) : F10X9.ColNull = F10X9.Tolist("0,1") : F10X9.KuoHao = False : F10X9.FontSize = 50 : F10X9.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                F10X9.DWBLI = MbLi : F10X9.Shiti = 行.字样 : F10X9.FontFamily = 行.字体 : F10X9.Jinmi = True
                Fis.X_Y_DWB(Fib)
            Case "LV7"
                ' 10 columns × 70 = 700 and 7 rows × 70 = 490. The outer columns 0 and 9 go into
                ' ColNull.
                Dim F7 As FixClass = Fib : F7.Grid = g : F7.GridSize = New Size(700, 490) : F7.Column = 10 : F7.Row = 7 : F7.CellSize = New Size(70, 70)
                F7.ColNull = F7.Tolist("0,9") : F7.KuoHao = False : F7.FontSize = 55 : F7.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                F7.DWBLI = MbLi : F7.Shiti = 行.字样 : F7.FontFamily = 行.字体 : F7.Jinmi = True
                Fis.X_Y_DWB(Fib)
            Case "ShanLv7"
                ' Builds 12 vertical strips of 6 cells each, 72 cells per page, without FixClass.
                For K = 0 To 11
                    Dim P As New StackPanel
                    ' Each strip rotates about its own centre. The angle runs from 16.5° for K = 0
                    ' down to 16.5 − 33 = −16.5° for K = 11, so the strips fan out evenly on both
                    ' sides. g has no row or column definitions in this branch, so all twelve
                    ' strips share one cell and differ only in rotation.
                    P.Width = 60 : P.Height = 3200 : P.RenderTransformOrigin = New Size(0.5, 0.5) : P.RenderTransform = New RotateTransform(16.5 - (K * 3))
                    For j = 0 To 5
                        Dim DW As New DWB
                        ' Only the first cell of a strip gets a top border. The cells below it
                        ' have top 0 and rely on the bottom line of the cell above, so no line is
                        ' drawn twice.
                        DW.M.尺寸 = New Size(60, 60) : DW.M.底格 = 行.底格 : DW.M.边框 = New Thickness(1, IIf(j = 0, 1, 0), 1, 1) : DW.M.字样 = 行.字样
                        DW.M.字号 = 行.字号 : DW.M.字体 = 行.字体 : DW.M.锁定 = 模板.锁定状态.可调
                        ' Each cell takes the next card, so the 72 cells of a page use consecutive
                        ' cards starting at AllNum.
                        DW.M.卡片 = 行.卡片(AllNum) : AllNum = AllNum + 1
                        ' The model fields are all set before the DWB is rendered. These four
                        ' calls appear in the same order wherever a DWB is built in this method.
                        DW.SetCon("") : DW.SetT() : DW.SetSize() : DW.SetBD()
                        ' The cell goes into MbLi as well as into the strip, so code that walks
                        ' MbLi reaches it.
                        MbLi.Add(DW) : P.Children.Add(DW)
                    Next
                    g.Children.Add(P)
                Next
            Case "YP7JUE"
                ' The sizes passed agree with 5 cells of 60 (300) and 6 cells of 60 (360). The
                ' thickness gives each cell only a left and top edge.
                XY(g, 5, 6, False, 300, 360, New Size(60, 60), "", "", "", New Thickness(1, 1, 0, 0))
            Case "Y5JUE"
                ' 6 columns × 60 = 360 and 5 rows × 60 = 300, with 米字格 cells and font size 45.
                Dim Yy As FixClass = Fib : Yy.Grid = g : Yy.GridSize = New Size(360, 300) : Yy.Column = 6 : Yy.Row = 5 : Yy.CellType = "米字格"
                Yy.CellSize = New Size(60, 60) : Yy.ColNull = Yy.Tolist("0,5") : Yy.KuoHao = False : Yy.FontSize = 45 : Yy.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                Yy.DWBLI = MbLi : Yy.Shiti = 行.字样 : Yy.FontFamily = 行.字体 : Yy.Jinmi = True
                Fis.X_Y_DWB(Fib)
            Case "S7JUE"
                ' Five grid rows by seven columns. The cell loop fills rows 0 to Rs − 2, and a
                ' separate strip of small cells is added after it.
                Dim Rs As Integer = 5, Cs As Integer = 7
                InitRows(Rs, g) : InitColumns(Cs, g)
                For R = 0 To Rs - 2
                    For C = 0 To Cs - 1
                        ' Any exception while building one cell skips that cell silently, and the
                        ' loop moves on to the next position.
                        Try
                            Dim DW As New DWB
                            DW.M.底格 = 行.底格 : DW.M.尺寸 = New Size(60, 60) : DW.M.字体 = 行.字体 : DW.M.字号 = 行.字号 : DW.M.锁定 = 模板.锁定状态.可调
                            If R = Rs - 1 Then
                                DW.M.边框 = IIf(C = 0, New Thickness(1, 0, 0, 1), IIf(C = Cs - 1, New Thickness(0, 0, 1, 1), New Thickness(0, 0, 0, 1)))
                            ElseIf R = 0 Then
                                ' The top row gives full borders only to the first column. The
                                ' other columns drop the left edge, so neighbouring cells share
                                ' one vertical line.
                                DW.M.边框 = IIf(C = 0, New Thickness(1), New Thickness(0, 1, 1, 1))
                            Else
                                ' Rows below the top drop the top edge, because the row above
                                ' already draws it. Only column 0 keeps its left edge.
                                DW.M.边框 = IIf(C = 0, New Thickness(1, 0, 1, 1), New Thickness(0, 0, 1, 1))
                            End If
                            ' The cell is placed in g at column C and row R, and it is also
                            ' registered in MbLi.
                            MbLi.Add(DW) : g.Children.Add(DW) : SetColumn(DW, C) : SetRow(DW, R)
                            DW.SetCon("") : DW.SetT() : DW.SetSize() : DW.SetBD()
                        Catch ex As Exception
                        End Try
                    Next
                Next
                ' A horizontal strip 60 high spans all seven columns. It holds 12 narrow cells of
                ' 35 × 60, which total 420, the same as 7 × 60.
                Dim SPs As New StackPanel : SPs.Height = 60 : SPs.Orientation = System.Windows.Controls.Orientation.Horizontal
                g.Children.Add(SPs) : SetColumnSpan(SPs, 7) : SetRow(SPs, 5)
                For Z = 0 To 11
                    Dim DS As New DWB
                    ' The strip cells are scaled by 0.8 and locked at 底格, whereas the main cells
                    ' above use 可调.
                    DS.M.底格 = 行.底格 : DS.M.尺寸 = New Size(35, 60) : DS.M.字体 = 行.字体 : DS.M.字号 = 行.字号 : DS.M.缩放 = 0.8F : DS.M.锁定 = 模板.锁定状态.底格
                    ' The first cell gets the left edge and the last gets the right edge. All of
                    ' them get a bottom edge, so the strip has a single outline.
                    DS.M.边框 = IIf(Z = 0, New Thickness(1, 0, 0, 1), IIf(Z = 11, New Thickness(0, 0, 1, 1), New Thickness(0, 0, 0, 1)))
                    SPs.Children.Add(DS) : MbLi.Add(DS)
                    DS.SetCon("") : DS.SetT() : DS.SetSize() : DS.SetBD()
                Next
            Case "DL5JUE" '第二句
                ' Same geometry as Y5JUE, 6 × 60 by 5 × 60 with 米字格 cells, but with font size 36.
                Dim Dl As FixClass = Fib : Dl.Grid = g : Dl.GridSize = New Size(360, 300) : Dl.Column = 6 : Dl.Row = 5 : Dl.CellType = "米字格"
                Dl.CellSize = New Size(60, 60) : Dl.ColNull = Dl.Tolist("0,5") : Dl.KuoHao = False : Dl.FontSize = 36 : Dl.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                Dl.DWBLI = MbLi : Dl.Shiti = 行.字样 : Dl.FontFamily = 行.字体 : Dl.Jinmi = True
                Fis.X_Y_DWB(Fib)
            Case "BP7JUE" '第二句
                ' The top padding of 60 moves BGLine's content down by one cell height before the
                ' same JueHeng7 build as Jueju7B.
                BGLine.Padding = New Thickness(0, 60, 0, 0) : JueHeng7(MainGrid, 6, 7)
            Case "Bajiao84"
                ' 7 columns × 60 = 420 and 14 rows × 60 = 840.
                Dim B As FixClass = New FixClass With {.Grid = g, .GridSize = New Size(420, 840)}
                ' CellElist and CellHlist list the same four indices. The last of them, 98, equals
                ' 7 × 14, the cell count.
                B.CellElist = B.Tolist("1,14,85,98") : B.CellHlist = B.Tolist("1,14,85,98") : B.CellSize = New Size(60, 60) : B.CellType = "方格" : B.ColNull = B.Tolist("0,6")
                B.Column = 7 : B.Row = 14 : B.FontSize = 32 : B.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0)) : B.Move = 0 : B.Pblist = PList : B.BDLi = BDLi
                ' 定高 is 720, which is smaller than the 840 grid height.
                B.Shiti = 行.字样 : B.FontFamily = 行.字体 : B.DWBLI = MbLi : B.Jinmi = True : B.定高 = 720
                Dim Fb As New FixSub
                Fb.X_Y_DWB(B)
            Case "ZGJ9X9"
                ' ZGJ9X9 uses 9 columns by 11 rows of 54-pixel 回字格 cells. The grid size is passed
                ' as 520 × 609.
                Dim Bc As FixClass = New FixClass With {.Grid = g, .GridSize = New Size(520, 609)}
                Bc.CellElist = Bc.Tolist("1,2,3,4,8,9,10,11,12,13,14,20,21,22,23,24,32,33,34,44,56,66,67,68,76,77,78,79,80,86,87,88,89,90,91,92,96,97,98,99")
                Bc.CellHlist = Bc.Tolist("1,2,3,4,8,9,10,11,12,13,14,20,21,22,23,24,32,33,34,44,56,66,67,68,76,77,78,79,80,86,87,88,89,90,91,92,96,97,98,99")
                Bc.CellSize = New Size(54, 54) : Bc.CellType = "回字格" : Bc.ColNull = Bc.Tolist("4") : Bc.Column = 9 : Bc.Row = 11 : Bc.FontSize = 32 : Bc.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                ' Jinmi is False here, while the neighbouring fixed layouts set it to True.
                Bc.Move = 8 : Bc.Pblist = PList : Bc.DWBLI = MbLi : Bc.BDLi = BDLi : Bc.Shiti = 行.字样 : Bc.FontFamily = 行.字体 : Bc.Jinmi = False
                Dim Bc1 As New FixSub
                ' After the build, the grid is pulled up by 8 through a negative top margin.
                Bc1.X_Y_DWB(Bc) : g.Margin = New Thickness(0, -8, 0, 0)
            Case "JueMi5"
                ' Identical in size and cell type to DL5JUE and Y5JUE. Font size 36 matches
                ' DL5JUE.
                Dim Jm As FixClass = Fib : Jm.Grid = g : Jm.GridSize = New Size(360, 300) : Jm.Column = 6 : Jm.Row = 5 : Jm.CellType = "米字格"
                Jm.CellSize = New Size(60, 60) : Jm.ColNull = Jm.Tolist("0,5") : Jm.KuoHao = False : Jm.FontSize = 36 : Jm.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                Jm.DWBLI = MbLi : Jm.Shiti = 行.字样 : Jm.FontFamily = 行.字体 : Jm.Jinmi = True
                Fis.X_Y_DWB(Fib)
            Case "F10X19" '第二句
                ' 10 × 50 = 500 and 19 × 50 = 950. The True flag and the zero thickness differ
                ' from the Fang and YP7JUE calls.
                XY(g, 10, 19, True, 500, 950, New Size(50, 50), "", "", "", New Thickness(0, 0, 0, 0))
            Case "LiuB7X6"
                ' 7 × 60 = 420 and 6 × 60 = 360. The thickness gives each cell a top and right
                ' edge.
                XY(g, 7, 6, False, 420, 360, New Size(60, 60), "", "", "", New Thickness(0, 1, 1, 0))
            Case "TuoY13X10"
                ' 13 columns × 54 = 702 and 10 rows × 54 = 540.
                Dim t10x13 As FixClass = New FixClass With {.Grid = g, .GridSize = New Size(702, 540)}
                t10x13.CellElist = t10x13.Tolist("1,2,3,4,7,8,9,10,11,12,19,20,21,22,29,30,31,40,41,50,61,70,81,90,91,100,101,102,109,110,111,112,119,120,121,122,123,124,127,128,129,130")
                ' This list matches CellElist except that CellElist also contains 61 and 70.
                t10x13.CellHlist = t10x13.Tolist("1,2,3,4,7,8,9,10,11,12,19,20,21,22,29,30,31,40,41,50,81,90,91,100,101,102,109,110,111,112,119,120,121,122,123,124,127,128,129,130")
                ' 田字格 cells, with column index 6 in ColNull.
                t10x13.CellSize = New Size(54, 54) : t10x13.CellType = "田字格" : t10x13.ColNull = t10x13.Tolist("6") : t10x13.Column = 13 : t10x13.Row = 10 : t10x13.FontSize = 32 : t10x13.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                t10x13.Move = 0 : t10x13.Pblist = PList : t10x13.DWBLI = MbLi : t10x13.BDLi = BDLi : t10x13.Shiti = 行.字样 : t10x13.FontFamily = 行.字体 : t10x13.Jinmi = True
                Dim t10x13b As New FixSub
                t10x13b.X_Y_DWB(t10x13)

            Case "Kong2_10X11"
                ' 10 columns × 54 = 540 and 11 rows × 54 = 594.
                Dim t2_10x11 As FixClass = Fib : t2_10x11.Grid = g : t2_10x11.GridSize = New Size(540, 594) : t2_10x11.Column = 10 : t2_10x11.Row = 11
                t2_10x11.CellSize = New Size(54, 54) : t2_10x11.CellElist = t2_10x11.Tolist("1,2,3,9,10,11,12,13,21,22,23,33,78,88,89,90,98,99,100,101,102,108,109,110")
                t2_10x11.CellHlist = t2_10x11.Tolist("1,2,3,9,10,11,12,13,21,22,23,33,78,88,89,90,98,99,100,101,102,108,109,110")
                ' ColNull names two adjacent middle columns, 4 and 5. CellElist and CellHlist
                ' above hold the same indices.
                t2_10x11.ColNull = t2_10x11.Tolist("4,5") : t2_10x11.KuoHao = False : t2_10x11.FontSize = 36 : t2_10x11.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                t2_10x11.DWBLI = MbLi : t2_10x11.Shiti = 行.字样 : t2_10x11.FontFamily = 行.字体 : t2_10x11.Jinmi = True
                Fis.X_Y_DWB(Fib)
            Case "Kong2_8X14"
                ' The grid is 2 pixels larger than the cells in each direction: 8 × 52 = 416
                ' against 418, and 14 × 54 = 756 against 758.
                Dim t2_8x14 As FixClass = Fib : t2_8x14.Grid = g : t2_8x14.GridSize = New Size(418, 758) : t2_8x14.Column = 8 : t2_8x14.Row = 14 : t2_8x14.CellSize = New Size(52, 54)
                ' This branch calls Fis.X_Y rather than X_Y_DWB, and sets no font, DWBLI or cell
                ' list before doing so.
                t2_8x14.ColNull = t2_8x14.Tolist("3,4") : t2_8x14.KuoHao = False : Fis.X_Y(Fib)
            Case "muban2019091700"
                ' g takes the control's size. Content goes into an inner grid g0 with a 10-pixel
                ' margin.
                g.Width = Me.Width : g.Height = Me.Height : Dim g0 As New Grid : g0.Margin = New Thickness(10)
                ' w is half the width minus 10 and cw is a ninth of it. The 17 columns below use
                ' 16 × cw + 2 × cw = 18 cw = 2w = Width − 20, which matches g0's inner width. For
                ' example, a width of 1000 gives w = 490, cw ≈ 54.4 and a total of 980.
                Dim w As Double = Me.Width / 2 - 10, h As Double = Me.Height - 20, cw As Double = w / 9
                Dim Bd As Border = MuBan_Border
                Bd.BorderBrush = New SolidColorBrush(Color.FromRgb(0, 0, 0)) : Bd.BorderThickness = New Thickness(1, 1, 1, 1)
                ' MuBan_Border and PA are shared fields reused on every call. Both are placed in
                ' column 0 of g0, over the same area as the StackPanel of columns.
                g0.Children.Add(MuBan_Border) : SetColumn(MuBan_Border, 0)
                Dim SP0 As New StackPanel : SP0.Orientation = System.Windows.Controls.Orientation.Horizontal : g0.Children.Add(SP0)
                Dim Pp As String = "", ToL As Double = 0
                ' Column 9 is the double-width icon column. The other 16 are text columns.
                For I = 1 To 17
                    行.字号 = 48
                    Dim C1 As ColBox
                    ' The icon column is two cw wide and right-aligned. Its font is the first
                    ' family found in the FenmetraControls resource font, and its content is the
                    ' icon text returned by 替换.图标.
                    If I = 9 Then
                        ' ToL is the running right edge of the columns built so far. It advances
                        ' by 2 cw here and by cw for text columns.
                        ToL = ToL + cw * 2
                        C1 = New ColBox With {.Width = cw * 2, .Height = h} : C1.Len = 4 : C1.HAlignment = HorizontalAlignment.Right : SP0.Children.Add(C1)
                        C1.Csize = New Size(cw * 2, cw * 2) : C1.Fsize = cw * 2 : C1.FontF = Fonts.GetFontFamilies(New Uri("pack://application:,,,/FenmetraControls;component/Resources/fontawesome-webfont.ttf"))(0)
                        C1.Content = 替换.图标("F2E5").图标 : C1.Dige = "方格"
                    Else
                        ToL = ToL + cw
                        ' A text column holds 13 square cells of h / 13 each. Only text columns
                        ' are added to CBLi; the icon column is not.
                        C1 = New ColBox With {.Width = cw, .Height = h} : C1.Len = 13 : SP0.Children.Add(C1) : C1.Csize = New Size(h / C1.Len, h / C1.Len) : C1.Dige = "方格" : C1.Fsize = 行.字号 : CBLi.Add(C1)
                    End If
                    C1.setLen()
                    ' In a single-line If, both statements after Then are conditional, so only the
                    ' icon column calls SetCon(2) and is stored in CCB.
                    If I = 9 Then C1.SetCon(2) : CCB = C1
                    ' A vertical divider is drawn at each column's right edge except the last,
                    ' because the last edge lies on MuBan_Border. For example, with cw = 50 the
                    ' first segment is " M 50 0 L 50 h".
                    If I < 17 Then
                        Pp = Pp & " M " & ToL & " 0 L " & ToL & " " & h
                    End If
                Next
                ' The accumulated move/line segments are parsed as path markup into one geometry
                ' drawn 0.8 thick.
                PA.Stroke = New SolidColorBrush(Color.FromRgb(0, 0, 0)) : PA.StrokeThickness = 0.8 : PA.Data = Geometry.Parse(Pp)
                g0.Children.Add(PA) : SetColumn(PA, 0)
                g.Children.Add(g0)
            Case "muban2019091701"
                ' Same construction as muban2019091700, but cw is a seventh of w. Thirteen columns
                ' (12 × cw + 2 × cw = 14 cw = 2w) fill the same width.
                g.Width = Me.Width : g.Height = Me.Height : Dim g1 As New Grid : g1.Margin = New Thickness(10)
                Dim w As Double = Me.Width / 2 - 10, h As Double = Me.Height - 20, cw As Double = w / 7
                Dim Bd As Border = MuBan_Border
                Bd.BorderBrush = New SolidColorBrush(Color.FromRgb(0, 0, 0)) : Bd.BorderThickness = New Thickness(1, 1, 1, 1)
                g1.Children.Add(MuBan_Border) : SetColumn(MuBan_Border, 0)
                Dim SP1 As New StackPanel : SP1.Orientation = System.Windows.Controls.Orientation.Horizontal : g1.Children.Add(SP1)
                Dim Pp As String = "", ToL As Double = 0
                ' Column 7 is the double-width icon column. The other 12 text columns hold 10
                ' cells each, and 行.字号 is overwritten with 62.
                For I = 1 To 13
                    行.字号 = 62
                    Dim C1 As ColBox
                    If I = 7 Then
                        ToL = ToL + cw * 2
                        C1 = New ColBox With {.Width = cw * 2, .Height = h} : C1.Len = 4 : C1.HAlignment = HorizontalAlignment.Right : SP1.Children.Add(C1)
                        ' cw + cw equals cw × 2, so the icon cell is square, as in the 17-column
                        ' layout.
                        C1.Csize = New Size(cw * 2, cw + cw) : C1.Fsize = cw * 2 : C1.FontF = Fonts.GetFontFamilies(New Uri("pack://application:,,,/FenmetraControls;component/Resources/fontawesome-webfont.ttf"))(0)
                        C1.Content = 替换.图标("F2E5").图标 : C1.Dige = "方格"
                    Else
                        ToL = ToL + cw
                        C1 = New ColBox With {.Width = cw, .Height = h} : C1.Len = 10 : SP1.Children.Add(C1) : C1.Csize = New Size(h / C1.Len, h / C1.Len) : C1.Fsize = 行.字号 : C1.Dige = "方格" : CBLi.Add(C1)
                    End If
                    ' Only the icon column calls SetCon(1) and becomes CCB. The If on this line
                    ' governs both statements after Then.
                    C1.setLen() : If I = 7 Then C1.SetCon(1) : CCB = C1
                    ' No divider is drawn after the thirteenth column, because its edge lies on
                    ' the border.
                    If I < 13 Then
                        Pp = Pp & " M " & ToL & " 0 L " & ToL & " " & h
                    End If
                Next
                PA.Stroke = New SolidColorBrush(Color.FromRgb(0, 0, 0)) : PA.StrokeThickness = 0.8 : PA.Data = Geometry.Parse(Pp)
                g1.Children.Add(PA) : SetColumn(PA, 0)
                g.Children.Add(g1)
            Case "muban2020040400"
                g.Width = Me.Width
                g.Height = Me.Height
                BGLine.Width = g.Width
                BGLine.Height = g.Height
                ' The first row has a fixed height of 300 and holds CP5, which gets no SetRow. The
                ' second row takes the remaining height and holds IDUL.
                g.RowDefinitions.Add(New RowDefinition() With {.Height = New GridLength(300)})
                g.RowDefinitions.Add(New RowDefinition())
                g.Children.Add(IDUL)
                SetRow(IDUL, 1)
                ' CP5 is a shared control, so this AddHandler runs on each call that selects this
                ' layout.
                AddHandler CP5.返回指令, New Cp_005.返回指令EventHandler(AddressOf 接收指令)
                CP5.行.尺寸 = New Size(120, 240)
                ' The card font is twice the page font, for example 32 becomes 64.
                CP5.卡.字号 = 行.字号 * 2
                ' CP5 receives content extracted with 1 and 0, while IDUL below uses Pnum + 1.
                CP5.行.内容 = 替换.提词(行.内容, 1, 0)
                CP5.行.间距 = 20
                CP5.行.底格 = 行.底格
                CP5.卡.组合 = New List(Of 模板.字卡子类) From {模板.字卡子类.拼音, 模板.字卡子类.汉字, 模板.字卡子类.部首, 模板.字卡子类.笔画}
                g.Children.Add(CP5)
                CP5.SetLen()

                IDUL.L.内容 = 替换.提词(行.内容, Pnum + 1, 0)
                IDUL.L.内容转音画("muban2020040400", 0, 2)
                ' IDUL keeps only the 音画 entries whose 页码 equals Pnum.
                IDUL.L.音画 = 行.音画.FindAll(Function(x) x.页码 = Pnum)
                IDUL.L.形态 = 行.形态
                IDUL.L.底格 = 行.底格
                ' The IDUL model is filled first, then length, text and border are applied in that
                ' order.
                IDUL.Setlen()
                IDUL.SetT()
                IDUL.SetBD()

            Case "muban2021090500"
                ' NewStyle "无" selects the plain BGLine style for this layout.
                NewStyle = "无"
                ' CP5, CP4 and ROW are stacked vertically, so g's height below is the sum of the
                ' three plus the gap above ROW.
                Dim SP As New StackPanel
                g.Children.Add(SP)
                AddHandler CP5.返回指令, New Cp_005.返回指令EventHandler(AddressOf 接收指令)
                CP5.行.尺寸 = New Size(120, 240)
                CP5.行.间距 = 0
                CP5.行.底格 = 行.底格
                ' CP5's cell font is twice the page font.
                CP5.行.字号 = 行.字号 * 2
                CP5.卡.组合 = New List(Of 模板.字卡子类) From {模板.字卡子类.拼音, 模板.字卡子类.汉字, 模板.字卡子类.部首, 模板.字卡子类.笔画}
                CP5.HorizontalAlignment = HorizontalAlignment.Left
                SP.Children.Add(CP5)
                CP5.SetLen()
                AddHandler CP4.返回指令, New CP4SP.返回指令EventHandler(AddressOf 接收指令)
                ' CP4 is flagged as loaded and takes its column count from 行.内列 and its outer row
                ' count from 字数每页.
                CP4.已加载 = True
                CP4.行.组号 = 2
                CP4.行.列数 = 行.内列
                CP4.行.尺寸 = 行.尺寸
                CP4.行.底格 = 行.底格
                CP4.行.外行 = 字数每页
                CP4.行.内容 = ""
                SP.Children.Add(CP4)
                CP4.Setlen()
                AddHandler ROW.返回指令, New Li_Pbox.返回指令EventHandler(AddressOf 接收指令)
                ROW.版本 = 版本
                ' ROW's 音画 holds only the entries that 替换.按页提词 returns for page Pnum.
                ROW.L.音画 = 替换.按页提词(行.音画, Pnum)
                ROW.L.可调 = "-1"
                ROW.L.页码 = Pnum
                ROW.L.组号 = 11
                ROW.L.行号 = 1
                ROW.L.重复 = 模板.重复类型.整篇
                ROW.L.元素 = 模板.内容类型.词组
                ROW.L.首行 = True
                ROW.L.行数 = 6
                ROW.L.列数 = 行.内列
                ROW.L.尺寸 = 行.尺寸
                ROW.已加载 = True
                SP.Children.Add(ROW)
                ' ROW is built, filled and given its text in that order, and only then is its
                ' width set.
                ROW.AddLen(False)
                ROW.SetC()
                ROW.SetT("muban2021090500")
                ' The width is the column count times the cell width, for example 行.内列 = 10 with
                ' 60-wide cells gives 600.
                ROW.Width = ROW.L.列数 * ROW.L.尺寸.Width
                ROW.VerticalAlignment = VerticalAlignment.Top
                ' The top margin of 组距 separates ROW from CP4. The height formula below adds the
                ' same 组距 once.
                ROW.Margin = New Thickness(0, 行.组距, 0, 0)
                ' The page is exactly as wide as 行.内列 cells of 行.尺寸.
                g.Width = 行.尺寸.Width * 行.内列
                g.Height = CP5.Height + CP4.Height + ROW.Height + 行.组距
            Case "M20070700"
                NewStyle = "无"
                字数每页 = 3
                g.Width = Me.Width
                g.Height = Me.Height
                BGLine.Width = g.Width
                BGLine.Height = g.Height
                Dim SP1 As New StackPanel
                g.Children.Add(SP1)
                ' A new Cp_006 is made for each card and added to CP6Li. All cards use page 0, 14
                ' columns and the page cell size.
                For K = 0 To 字数每页 - 1
                    Dim CP6 As New Cp_006
                    AddHandler CP6.返回指令, New Cp_006.返回指令EventHandler(AddressOf 接收指令)
                    CP6.卡.页码 = 0
                    CP6.卡.列数 = 14
                    CP6.卡.尺寸 = 行.尺寸
                    CP6.Margin = New Thickness(8)
                    SP1.Children.Add(CP6)
                    CP6.SetCon()
                    CP6Li.Add(CP6)
                Next
            Case "muban2020070400"
                NewStyle = "无"
                g.Width = Me.Width
                g.Height = Me.Height
                BGLine.Width = g.Width
                BGLine.Height = g.Height
                Dim SP2 As New StackPanel
                g.Children.Add(SP2)
                AddHandler CP5.返回指令, New Cp_005.返回指令EventHandler(AddressOf 接收指令)
                模板.行赋值(CP5.行, 行)
                CP5.行.尺寸 = New Size(120, 300)
                CP5.Margin = New Thickness(0, 20, 0, 20)
                CP5.行.内容 = 替换.提词(行.内容, 1, 0)
                CP5.行.内容转音画("muban2020070400::::::::CP5", 2, 2)
                CP5.行.字号 = 行.字号 * 2
                ' This card combination has six parts, 拼音, 汉字, 笔画, 部首, 结构 and 组词, where the other
                ' card layouts use four.
                CP5.卡.组合 = New List(Of 模板.字卡子类) From {模板.字卡子类.拼音, 模板.字卡子类.汉字, 模板.字卡子类.笔画, 模板.字卡子类.部首, 模板.字卡子类.结构, 模板.字卡子类.组词}
                CP5.卡.锁定 = 模板.锁定状态.可调
                SP2.Children.Add(CP5)
                CP5.SetLen()
                SP2.Children.Add(BSZ)
                BSZ.Margin = New Thickness(0, 20, 0, 20)
                模板.行赋值(BSZ.行, 行)
                ' BSZ gets 12 columns, 3 outer rows and 2 inner rows after the page settings are
                ' copied in.
                BSZ.行.列数 = 12
                BSZ.行.行数 = 3
                BSZ.行.内行 = 2
                BSZ.行.锁定 = "1"
                BSZ.行.内容 = 替换.提词(行.内容, 1, 0)
                BSZ.行.内容转音画("muban2020070400::::::::BSZ", 2, 2)
                BSZ.Setlen()
                ROW.Margin = New Thickness(0, 20, 0, 20)
                模板.行赋值(ROW.L, 行)
                ROW.L.音画 = 替换.按页提词(行.音画, Pnum)
                ROW.L.可调 = "-1"
                ROW.L.重复 = 模板.重复类型.整篇
                ROW.L.元素 = 模板.内容类型.文本
                ROW.L.首行 = True
                ROW.L.行数 = 3
                ROW.L.列数 = 12
                ROW.L.锁定 = ""
                SP2.Children.Add(ROW)
                ' ROW's width is set after AddLen builds it, and equals 12 × 行.尺寸.Width.
                ROW.AddLen(False, "Row")
                ROW.Width = ROW.L.列数 * ROW.L.尺寸.Width
            Case "muban2020070401"
                NewStyle = "无"
                ' 卡片高 drives the row layout: the first row is 90 × 5 / 2 = 225 high, and CP5 cards
                ' are 90 × 180.
                Dim 卡片高 As Double = 90
                g.Width = Me.Width
                g.Height = Me.Height
                BGLine.Width = g.Width
                BGLine.Height = g.Height
                ' Five rows: CP5, a 45-high label, the BSZ area, another 45-high label, and the
                ' ROW area. The two unsized rows share the remaining height.
                g.RowDefinitions.Add(New RowDefinition() With {.Height = New GridLength(卡片高 * 5 / 2)})
                g.RowDefinitions.Add(New RowDefinition() With {.Height = New GridLength(45)})
                g.RowDefinitions.Add(New RowDefinition())
                g.RowDefinitions.Add(New RowDefinition() With {.Height = New GridLength(45)})
                g.RowDefinitions.Add(New RowDefinition())
                AddHandler CP5.返回指令, New Cp_005.返回指令EventHandler(AddressOf 接收指令)
                CP5.行.尺寸 = New Size(卡片高, 卡片高 * 2)
                CP5.行.内容 = 替换.提词(行.内容, 1, 0)
                CP5.行.内容转音画("muban2020070401::::::::CP5", 2, 2)
                CP5.卡.组合 = New List(Of 模板.字卡子类) From {模板.字卡子类.拼音, 模板.字卡子类.汉字, 模板.字卡子类.部首, 模板.字卡子类.笔画}
                CP5.卡.标注字体 = 模板.字体库.楷体
                CP5.卡.标注定位 = 模板.内容位置.中中
                CP5.卡.锁定 = 模板.锁定状态.锁定
                g.Children.Add(CP5)
                CP5.SetLen()
                Dim tl1 As New TextBlock With {.FontFamily = 模板.字体库.楷体, .FontSize = 20, .Text = "笔顺描写▼", .Foreground = 颜色.黑色笔刷, .VerticalAlignment = VerticalAlignment.Center, .HorizontalAlignment = HorizontalAlignment.Center}
                ' The second label is aligned to the bottom of its row, so it sits directly above
                ' ROW. The first label is centred in its row.
                Dim tl2 As New TextBlock With {.FontFamily = 模板.字体库.楷体, .FontSize = 20, .Text = "姓名描写▼", .Foreground = 颜色.黑色笔刷, .VerticalAlignment = VerticalAlignment.Bottom, .HorizontalAlignment = HorizontalAlignment.Center}
                g.Children.Add(tl1)
                g.Children.Add(tl2)
                SetRow(tl1, 1)
                SetRow(tl2, 3)
                g.Children.Add(BSZ)
                ' BSZ goes into grid row 2, between the two labels.
                SetRow(BSZ, 2)
                BSZ.行.行数 = 2
                BSZ.行.内容 = 替换.提词(行.内容, 1, 0)
                BSZ.行.字号 = 行.字号
                ROW.L.内容 = 替换.提词(行.内容, 1, 0)
                ROW.L.可调 = "-1"
                ' ROW repeats words cyclically over 4 rows of 12 cells, with a 循环跨度 of 6.
                ROW.L.重复 = 模板.重复类型.循环
                ROW.L.元素 = 模板.内容类型.词组
                ROW.L.循环跨度 = 6
                ROW.L.首行 = True
                ROW.L.行数 = 4
                ROW.L.列数 = 12
                ROW.L.锁定 = ""
                ROW.L.字号 = 行.字号
                ROW.L.字体 = 行.字体
                g.Children.Add(ROW)
                ROW.AddLen(False, "")
                ' ROW is placed in the last row, below the second label.
                SetRow(ROW, 4)
                ROW.Width = ROW.L.列数 * ROW.L.尺寸.Width
                ROW.SetT("muban2020070401")
            Case "muban2020070402"
                ' Identical to muban2020070401 except that the page settings are first copied into
                ' CP5.行, CP5 gets no 内容转音画 call, and ROW.SetT receives this layout's own name.
                NewStyle = "无"
                Dim 卡片高 As Double = 90
                g.Width = Me.Width
                g.Height = Me.Height
                BGLine.Width = g.Width
                BGLine.Height = g.Height
                g.RowDefinitions.Add(New RowDefinition() With {.Height = New GridLength(卡片高 * 5 / 2)})
                g.RowDefinitions.Add(New RowDefinition() With {.Height = New GridLength(45)})
                g.RowDefinitions.Add(New RowDefinition())
                g.RowDefinitions.Add(New RowDefinition() With {.Height = New GridLength(45)})
                g.RowDefinitions.Add(New RowDefinition())
                AddHandler CP5.返回指令, New Cp_005.返回指令EventHandler(AddressOf 接收指令)
                模板.行赋值(CP5.行, 行)
                CP5.行.尺寸 = New Size(卡片高, 卡片高 * 2)
                CP5.行.内容 = 替换.提词(行.内容, 1, 0)
                CP5.卡.组合 = New List(Of 模板.字卡子类) From {模板.字卡子类.拼音, 模板.字卡子类.汉字, 模板.字卡子类.部首, 模板.字卡子类.笔画}
                CP5.卡.标注字体 = 模板.字体库.楷体
                CP5.卡.标注定位 = 模板.内容位置.中中
                CP5.卡.锁定 = 模板.锁定状态.锁定
                g.Children.Add(CP5)
                CP5.SetLen()
                Dim tl1 As New TextBlock With {.FontFamily = 模板.字体库.楷体, .FontSize = 20, .Text = "笔顺描写▼", .Foreground = 颜色.黑色笔刷, .VerticalAlignment = VerticalAlignment.Center, .HorizontalAlignment = HorizontalAlignment.Center}
                Dim tl2 As New TextBlock With {.FontFamily = 模板.字体库.楷体, .FontSize = 20, .Text = "姓名描写▼", .Foreground = 颜色.黑色笔刷, .VerticalAlignment = VerticalAlignment.Bottom, .HorizontalAlignment = HorizontalAlignment.Center}
                g.Children.Add(tl1)
                g.Children.Add(tl2)
                SetRow(tl1, 1)
                SetRow(tl2, 3)

                g.Children.Add(BSZ)
                SetRow(BSZ, 2)

                BSZ.行.行数 = 2
                BSZ.行.内容 = 替换.提词(行.内容, 1, 0)
                BSZ.行.字号 = 行.字号
                ROW.L.内容 = 替换.提词(行.内容, 1, 0)
                ROW.L.可调 = "-1"
                ROW.L.重复 = 模板.重复类型.循环
                ROW.L.元素 = 模板.内容类型.词组
                ROW.L.循环跨度 = 6
                ROW.L.首行 = True
                ROW.L.行数 = 4
                ROW.L.列数 = 12
                ROW.L.锁定 = ""
                ROW.L.字号 = 行.字号
                ROW.L.字体 = 行.字体
                g.Children.Add(ROW)
                ROW.AddLen(False, "")
                SetRow(ROW, 4)
                ROW.Width = ROW.L.列数 * ROW.L.尺寸.Width
                ROW.SetT("muban2020070402")
            Case "muban2020040401"
                NewStyle = "无"
                g.Width = Me.Width
                g.Height = Me.Height
                BGLine.Width = g.Width
                BGLine.Height = g.Height
                ' One 组行 per character on the page, each 11 columns by 10 rows of 笔画 content. Only
                ' the first has 首行 set.
                For K = 0 To 字数每页 - 1
                    Dim LR As New 组行
                    ' Each 组行's ReHy event is handled by Db_ReHy.
                    AddHandler LR.ReHy, AddressOf Db_ReHy
                    With LR.L
                        .首行 = IIf(K = 0, True, False)
                        .列数 = 11
                        .行数 = 10
                        .元素 = 模板.内容类型.笔画
                    End With
                    LR.AddLen()
                    g.Children.Add(LR)
                    ' The groups are kept in ULLI so they can be reached after the build.
                    ULLI.Add(LR)
                Next
            Case "muban2021030100" '简体

                NewStyle = "无"
                g.Width = Me.Width
                g.Height = Me.Height
                BGLine.Width = g.Width
                BGLine.Height = g.Height
                ' Everything is stacked in one StackPanel with a 2-pixel margin: BSZ, four UL_LI
                ' blocks, then two single-row Li_Pbox strips.
                Dim SP0 As New StackPanel : SP0.Margin = New Thickness(2) : g.Children.Add(SP0)
                SP0.Children.Add(BSZ) : BSZ.Margin = New Thickness(0, 5, 0, 0) : BSZ.行.行数 = 3 : BSZ.行.底格 = New DLineS() With {.Name = "横格"}
                ' BSZ is scaled to 12/20 of the page size. For example, a 60 cell becomes 36 and
                ' font 40 becomes 24, for 20 columns in one row.
                BSZ.行.列数 = 20 : BSZ.行.行数 = 1 : BSZ.行.尺寸 = New Size(行.尺寸.Width / 20 * 12, 行.尺寸.Height / 20 * 12) : BSZ.行.字号 = 行.字号 / 20 * 12
                ' BSZ takes its 音画 from 替换.提取 with the page number and 3.
                BSZ.行.音画 = 替换.提取(行.音画, Pnum, 3)
                BSZ.Setlen()
                ' Four UL_LI blocks, each 3 outer rows by 12 inner columns. 编号 runs 0 to 3 and 组号
                ' runs 1 to 4.
                For K = 0 To 3
                    Dim u1 As New UL_LI
                    AddHandler u1.返回指令, New UL_LI.返回指令EventHandler(AddressOf 接收指令) : u1.Margin = New Thickness(0, 5, 0, 0)
                    UL_LI.Add(u1)
                    u1.特殊格 = 行.特殊格
                    SP0.Children.Add(u1)
                    u1.菜单 = 菜单 : u1.版本 = 版本 : u1.U.编号 = K : u1.U.组号 = K + 1
                    u1.U.单元格尺寸 = 行.尺寸
                    u1.U.音画 = 行.音画
                    u1.U.字号 = 行.字号 : u1.U.字体 = 行.字体 : u1.U.外行 = 3 : u1.U.内列 = 12
                    u1.U.底格 = New DLineS() With {.Name = "DL_tormetia_Ge"}
                    u1.U.底格颜色 = 行.底格颜色 : u1.U.线框颜色 = 行.线框颜色 : u1.U.文字颜色 = 行.文字颜色
                    u1.U.底格透明度 = 行.底格透明度 : u1.U.线框透明度 = 行.线框透明度 : u1.U.文字透明度 = 行.文字透明度
                    u1.AddLen("Auto")
                    u1.SetDige()
                Next
                Dim lp1 As New Li_Pbox
                With lp1.L
                    .首行 = True : .锁定 = "" : .可调 = "-1" : .列数 = 18 : .行数 = 1 : .字号 = 32 : .可调 = "100" : .锁定 = ""
                    ' The strip cells are two-thirds of the page cell: 60 becomes 40, so 18
                    ' columns span 720.
                    .底格 = New DLineS() With {.Name = "方格"} : .尺寸 = New Size(行.尺寸.Width / 3 * 2, 行.尺寸.Height / 3 * 2)
                End With
                lp1.Margin = New Thickness(0, 5, 0, 5)
                lp1.AddLen(False, "")
                SP0.Children.Add(lp1)
                Dim lp2 As New Li_Pbox
                With lp2.L
                    .首行 = True : .锁定 = "" : .可调 = "-1" : .列数 = 18 : .行数 = 1 : .字号 = 32 : .可调 = "100" : .锁定 = ""
                    .底格 = New DLineS() With {.Name = "横格"} : .尺寸 = New Size(行.尺寸.Width / 3 * 2, 行.尺寸.Height / 3 * 2)
                End With
                ' The second strip gets left and right frame lines only, which SetBD applies.
                lp2.界框 = New Thickness(1, 0, 1, 0) : lp2.Margin = New Thickness(0, 5, 0, 5)
                lp2.AddLen(False, "") : lp2.SetBD()
                SP0.Children.Add(lp2)
                ' Both strips are registered in Ul after they are built.
                Ul.Add(lp1) : Ul.Add(lp2)
            Case "muban2021042100"
                ' Returns before 设置坐标 and the BGLine style block. g is left empty, and BGLine
                ' keeps the style from the previous call.
                Exit Sub
            Case "muban2021042101"
                NewStyle = "边框"
                Dim SP0 As New StackPanel : g.Children.Add(SP0)
                For K = 0 To 1
                    Dim li As New Li_Pbox
                    AddHandler li.返回指令, New Li_Pbox.返回指令EventHandler(AddressOf 接收指令) : Ul.Add(li) : li.L.特殊格 = 行.特殊格
                    SP0.Children.Add(li) : 模板.行赋值(li.L, 行)
                    ' The first box has 14 rows by 12 columns starting at 14. The second has 3
                    ' rows by 14 columns starting at 0.
                    li.L.编号 = K : li.L.组号 = 1 : li.L.行号 = K + 1 : li.L.行数 = IIf(K = 0, 14, 3) : li.L.列数 = IIf(K = 0, 12, 14) : li.L.起点 = IIf(K = 0, 14, 0) : li.L.首行 = True
                    li.L.扩展.总页.当前 = Pnum
                    ' IIf returns Object, so the flow order is converted with CInt. The first box
                    ' flows 上下左右 in 6 × 7 inner blocks, and the second flows 左右上下 one cell at a
                    ' time.
                    li.L.跨列 = IIf(K = 1, 0, 5) : li.L.内列 = IIf(K = 1, 1, 6) : li.L.内行 = IIf(K = 1, 1, 7) : li.L.排列 = CInt(IIf(K = 1, 模板.流式排列.左右上下, 模板.流式排列.上下左右))
                    ' The second box uses fixed 51 × 51 cells, while the first uses the page cell
                    ' size.
                    li.L.重复 = 模板.重复类型.一次 : li.L.尺寸 = IIf(K = 1, New Size(51, 51), 行.尺寸) : li.L.内容 = 行.内容 : li.L.音画 = 行.音画
                    li.Margin = New Thickness(0, IIf(K > 0, 行.组距, 0), 0, 0)
                    ' All three assignments after Then belong to the single-line If, so only the
                    ' second box gets zero spacing and the 横线 base.
                    If K = 1 Then li.L.间距 = 0 : li.L.行距 = 0 : li.L.底格 = New DLineS With {.Name = "横线"}
                    li.AddLen(False) : li.SetC("") : li.SetT("muban2021042101")
                Next
                ' The width follows the page columns plus one 间距, for example 12 × 60 + 10 = 730.
                g.Width = 行.尺寸.Width * 行.列数 + 行.间距
                g.Height = CP5.Height + CP4.Height + 行.行距 + 行.组距 * 2
            Case "muban_kongbi00"
                NewStyle = "边框"
                ' The control height is fixed at 968, and g is 20 smaller in each direction.
                Me.Height = 968
                g.Width = Me.Width - 20
                g.Height = Me.Height - 20

                InitColumns(2, g)
                g.Background = 颜色.白色笔刷
                For K = 0 To 1
                    Dim u1 As New UL_LI
                    AddHandler u1.返回指令, New UL_LI.返回指令EventHandler(AddressOf 接收指令) : u1.Margin = New Thickness(3)
                    UL_LI.Add(u1)
                    u1.特殊格 = 行.特殊格
                    g.Children.Add(u1) : SetColumn(u1, K)
                    u1.版本 = 版本 : u1.U.事件 = IIf(K = 0, 模板.单元事件.控笔选择, 模板.单元事件.笔画选择)
                    ' The left block holds 控笔 items starting at 0 and the right holds 笔划 items
                    ' starting at 16, with 16 items per page each.
                    u1.U.编号 = K : u1.U.组号 = K + 1 : u1.U.元素 = If(K = 0, 模板.内容类型.控笔, 模板.内容类型.笔划) : u1.U.起点 = K * 16 : u1.U.单页 = 16
                    ' The cell size is derived from the width so that 8 + 4 = 12 inner columns
                    ' fit. The 12 removed are the two 3-pixel margins of each block. For example,
                    ' g.Width 780 gives (780 − 12) / 12 = 64.
                    u1.U.单元格尺寸 = New Size((g.Width - 12) / 12, (g.Width - 12) / 12)
                    u1.U.音画 = 行.音画
                    ' Both blocks have 16 outer rows. The inner column count is 8 on the left and
                    ' 4 on the right.
                    u1.U.字号 = 行.字号 : u1.U.字体 = 行.字体 : u1.U.外行 = 16 : u1.U.内列 = IIf(K = 0, 8, 4)
                    u1.U.底格 = 行.底格 : u1.U.可调 = 行.可调 : u1.U.锁定 = 行.锁定
                    u1.U.底格颜色 = 行.底格颜色 : u1.U.线框颜色 = 行.线框颜色 : u1.U.文字颜色 = 行.文字颜色
                    u1.U.底格透明度 = 行.底格透明度 : u1.U.线框透明度 = 行.线框透明度 : u1.U.文字透明度 = 行.文字透明度
                    u1.AddLen("Auto")
                    u1.SetDige()
                Next
            Case "muban_kongbi01"
                NewStyle = "边框"
                Dim SP0 As New StackPanel : g.Children.Add(SP0)
                For K = 0 To 2
                    Dim li As New Li_Pbox
                    AddHandler li.返回指令, New Li_Pbox.返回指令EventHandler(AddressOf 接收指令) : Ul.Add(li) : li.L.特殊格 = 行.特殊格
                    SP0.Children.Add(li) : 模板.行赋值(li.L, 行)
                    ' Three stacked boxes start at 0, 9 and 18. The first two have 3 rows and the
                    ' last has 9.
                    li.L.编号 = K : li.L.组号 = 1 : li.L.行号 = K + 1 : li.L.行数 = IIf(K = 2, 9, 3) : li.L.列数 = 行.列数 : li.L.起点 = K * 9
                    li.L.首行 = True
                    li.L.扩展.模式 = 模板.页码扩展.内容模式.分页
                    li.L.扩展.总页.当前 = Pnum
                    li.L.跨列 = IIf(K = 2, 0, 3)
                    ' IIf yields Object, so CInt converts the chosen enum value. The boxes hold
                    ' 控笔, 笔划 and 文本, and only the last repeats per line.
                    li.L.元素 = CInt(IIf(K = 0, 模板.内容类型.控笔, IIf(K = 1, 模板.内容类型.笔划, 模板.内容类型.文本))) : li.L.重复 = CInt(IIf(K = 2, 模板.重复类型.单行, 模板.重复类型.一次))
                    li.L.内容 = 行.内容 : li.L.音画 = 行.音画
                    ' Every box after the first gets a top gap of 组距.
                    li.Margin = New Thickness(0, IIf(K > 0, 行.组距, 0), 0, 0)
                    li.AddLen(False) : li.SetC("") : li.SetT("muban_kongbi01")
                Next
                g.Width = 行.尺寸.Width * 行.列数
                g.Height = CP5.Height + CP4.Height + ROW.Height + 行.组距 * 2
                特殊格设置()
            Case "muban_kongbi02" 'A4纸卡片合格
                NewStyle = "边框"
                ' Only the size is set for this layout; no content is added to g.
                Me.Height = 1000
                g.Width = Me.Width - 20
                g.Height = Me.Height - 20
            Case "muban_kongbi03" 'A4纸卡片合格
                NewStyle = "边框"
                Me.Height = 1000
                g.Width = Me.Width - 20
                g.Height = Me.Height - 20
                ' Four rows: 60 high, 150 high, 120 high, and the rest, which holds SP5 with CP2.
                InitRows(4, g)
                g.Background = 颜色.白色笔刷
                g.RowDefinitions(0).Height = New GridLength(60)
                g.RowDefinitions(1).Height = New GridLength(150)
                g.RowDefinitions(2).Height = New GridLength(120)
                Dim SP5 As New StackPanel : SP5.HorizontalAlignment = HorizontalAlignment.Left : SP5.Margin = New Thickness(3.5, 0, 0, 0) : g.Children.Add(SP5) : SetRow(SP5, 3)
                ' Listeners receive a 显示提示 event before the main card control is built.
                RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容(0, "开始进行主控件的绘制加载……"))
                AddHandler CP2.返回指令, New CP2SP.返回指令EventHandler(AddressOf 接收指令)
                模板.行赋值(CP2.行, 行)
                CP2.版本 = 版本
                CP2.行.组号 = 3
                CP2.行.列数 = 行.内列
                CP2.字条 = 字条
                CP2.行.尺寸 = 行.尺寸
                CP2.行.底格 = 行.底格
                CP2.行.行距 = 3
                CP2.行.组距 = 行.组距
                CP2.行.内行 = 2
                CP2.行.页码 = 0
                CP2.行.内容 = ""
                CP2.行.起点 = 0
                ' CP2 has one outer row per character on the page and takes its card list from
                ' 行.音画.
                CP2.行.外行 = 字数每页
                CP2.CardLi.LI = 行.音画
                SP5.Children.Add(CP2)
                CP2.SetLen()

                ' After CP2 is built, the width is reset to the inner columns plus 10, replacing
                ' the Me.Width − 20 set above.
                g.Width = 行.尺寸.Width * 行.内列 + 10
                特殊格设置()
            Case "muban_kongbi04" 'A4纸卡片合格
                NewStyle = "边框"
                Me.Height = 1000
                g.Width = Me.Width - 20
                g.Height = Me.Height - 20
                g.Background = 颜色.白色笔刷
                Dim SP0 As New StackPanel : g.Children.Add(SP0)
                Dim kuang1 As Border
                ' The loop starts at Cp2Li.Count, so rows created by earlier calls are skipped.
                ' For example, with 3 rows in Cp2Li and 字数每页 = 5, only K = 3 and 4 are built.
                For K = Cp2Li.Count To 字数每页 - 1
                    Dim ro As New RowCp2
                    ro.L.Id = K + 1 : ro.L.文号 = K : ro.L.编号 = K : ro.L.组号 = K + 3 : ro.L.行号 = 1 : ro.L.外行 = 3 : ro.Sty = "TiaoZiCiZiZi"

                    模板.行赋值(ro.L, 行)
                    ' Row K gets its own content and 音画 through 替换.提取 with index K + 1.
                    ro.L.内容 = 替换.提取(行.内容, K + 1, 1) : ro.L.音画 = 替换.提取(行.音画, K + 1, 1)
                    ro.L.特殊格 = 行.特殊格
                    AddHandler ro.返回指令, New RowCp2.返回指令EventHandler(AddressOf 接收指令)
                    SP0.Children.Add(ro) : Cp2Li.Add(ro) : ro.L.列数 = 行.内列
                    ro.锁定 = 行.锁定 : ro.可调 = 行.可调
                    ro.L.内行 = 2 : ro.L.行距 = 3 : ro.Margin = New Thickness(0, 0, 0, 3)
                    ro.L.事件 = 模板.单元事件.部分输入
                    ' The cells are square, using the page cell width for both sides.
                    ro.L.尺寸 = New Size(行.尺寸.Width, 行.尺寸.Width) : ro.版本 = 版本
                    ro.L.字体 = 行.字体 : ro.L.底格 = 行.底格
                    ro.SetLen()
                Next
                ' A 30-high framed strip, as wide as g, separates the character rows from ROW. It
                ' is kept in NDLi.
                kuang1 = New Border With {.BorderThickness = New Thickness(1), .BorderBrush = 行.线框颜色, .Width = g.Width, .Height = 30}
                NDLi.Add(kuang1) : SP0.Children.Add(kuang1)
                ROW.Margin = New Thickness(0, 5, 0, 0)
                ROW.L.内容 = ""
                ROW.L.组号 = 20
                ROW.L.行号 = 1
                ROW.L.首行 = True
                ' ROW also uses square cells of the page cell width, 行.内列 across.
                ROW.L.尺寸 = New Size(行.尺寸.Width, 行.尺寸.Width)
                ROW.L.列数 = 行.内列
                ROW.AddLen(False, "")
                ROW.SetC()
                SP0.Children.Add(ROW)
                g.Width = 行.尺寸.Width * 行.内列
                特殊格设置()
            Case "muban_kongbi05"
                NewStyle = "无"
                ' g always gets a 2 × 2 cell layout here, whatever 行.行数 and 行.列数 are.
                InitColumns(2, g)
                InitRows(2, g)
                Dim Pb As Int32 = 0
                For I = 0 To 行.行数 - 1
                    For J = 0 To 行.列数 - 1
                        ' Pb numbers the boxes 1, 2, 3 … in row-major order and is the key used to
                        ' find an existing box in Ul.
                        Pb = Pb + 1
                        Dim LI As New Li_Pbox
                        Dim IU As Int32 = Ul.FindIndex(Function(x) x.编号 = Pb)
                        ' Only a box not yet in Ul is wired to 接收指令, added to g and placed at row
                        ' I, column J.
                        If IU < 0 Then
                            AddHandler LI.返回指令, New Li_Pbox.返回指令EventHandler(AddressOf 接收指令) : Ul.Add(LI) : g.Children.Add(LI) : SetColumn(LI, J) : SetRow(LI, I)
                            LI.L.Id = Pb : LI.L.页码 = Pnum + 1 : LI.L.组号 = 1 : LI.L.行号 = Pb : LI.L.外行 = 行.行数
                        Else
                            LI = Ul(IU)
                        End If
                        模板.行赋值(LI.L, 行)
                        LI.L.首行 = True
                        LI.L.扩展.模式 = 模板.页码扩展.内容模式.分页
                        LI.L.扩展.总页.当前 = Pnum
                        ' Each box starts 内行 lines after the previous one. For example, 内行 3 gives
                        ' starts 0, 3, 6 and 9 for four boxes.
                        LI.L.行数 = 行.内行 : LI.L.列数 = 行.内列 : LI.L.框距 = 行.框距 : LI.L.组距 = 0 : LI.L.起点 = (Pb - 1) * 行.内行
                        LI.L.重复 = 模板.重复类型.单行 : LI.L.音画 = 行.音画
                        ' Only rows after the first get a top gap, so the height formula below
                        ' adds a single 组距.
                        LI.Margin = New Thickness(0, If(I = 0, 0, 行.组距), 0, 0)
                        LI.AddLen(False)
                    Next
                Next
                ' For example, 内列 6, cell width 60, 框距 10 on each side and 2 columns give (360 +
                ' 20) × 2 = 760.
                g.Width = (行.内列 * 行.尺寸.Width + 行.框距.Left + 行.框距.Right) * 行.列数
                g.Height = (行.内行 * 行.尺寸.Height + 行.框距.Top + 行.框距.Bottom) * 行.行数 + 行.组距
                BGLine.Margin = New Thickness(0)
            Case "muban_ceshi00"
                NewStyle = "边框"
                Me.Height = 970
                g.Width = Me.Width - 20
                g.Height = Me.Height - 20

                ' Five rows: 姓名 in row 0, header bars in rows 1 and 3, Li_Pbox boxes in rows 2 and
                ' 4.
                InitRows(5, g)
                g.Background = 颜色.白色笔刷
                姓名.Height = 280
                g.Children.Add(姓名)
                For I = 0 To 1
                    ' Each header bar is 60 high with no bottom edge, so it joins the box beneath
                    ' it. 组距 separates it from the content above.
                    Dim BD As Border = New Border With {.BorderBrush = 行.线框颜色, .BorderThickness = New Thickness(1, 1, 1, 0), .Background = 颜色.笔刷(50, 行.线框颜色.Color), .Height = 60, .Margin = New Thickness(0, 行.组距, 0, 0)}
                    BTLi.Add(BD) : g.Children.Add(BD) : SetRow(BD, I * 2 + 1)
                    Dim Li As New Li_Pbox
                    AddHandler Li.返回指令, New Li_Pbox.返回指令EventHandler(AddressOf 接收指令)
                    Ul.Add(Li) : Li.L.特殊格 = 行.特殊格 : g.Children.Add(Li) : SetRow(Li, 2 * (I + 1))
                    模板.行赋值(Li.L, 行) : Li.L.编号 = I : Li.L.组号 = 1 : Li.L.行号 = I + 1 : Li.L.行数 = IIf(I = 0, 3, 6)
                    Li.L.列数 = 12 : Li.L.起点 = IIf(I = 0, 0, 12) : Li.L.跨行 = IIf(I = 0, 2, 1) : Li.L.首行 = True
                    Li.L.扩展.模式 = 模板.页码扩展.内容模式.分页
                    Li.L.扩展.总页.当前 = Pnum
                    Li.L.重复 = 模板.重复类型.一次 : Li.L.内容 = 行.内容 : Li.L.音画 = 行.音画 : Li.AddLen(False)
                    Li.SetC("") : Li.SetT("muban_ceshi00")


                Next

                姓名.线色 = 行.线框颜色 : 姓名.背色 = 颜色.笔刷(60, 行.线框颜色.Color) : 姓名.设置()
                特殊格设置()
            Case "muban_ceshi01"
                NewStyle = "边框"
                Me.Height = 1000
                g.Width = Me.Width - 20
                g.Height = Me.Height - 20
                ' Seven rows: 姓名, then three header bars in rows 1, 3 and 5, with content rows
                ' between them and a final bar in row 6.
                InitRows(7, g)
                姓名.Height = 120
                g.Children.Add(姓名)
                For I = 0 To 2
                    Dim BD As Border = New Border With {.BorderBrush = 行.底格颜色, .BorderThickness = New Thickness(1, 1, 1, 0), .Height = 30, .Margin = New Thickness(0, 行.组距, 0, 0)}
                    BTLi.Add(BD) : g.Children.Add(BD) : SetRow(BD, 1 + I * 2)
                Next
                Dim Ub As New UL_LI
                AddHandler Ub.返回指令, New UL_LI.返回指令EventHandler(AddressOf 接收指令) : UL_LI.Add(Ub) : Ub.特殊格 = 行.特殊格 : g.Children.Add(Ub) : SetRow(Ub, 2)
                Ub.菜单 = 菜单 : Ub.版本 = 版本 : Ub.U.事件 = 模板.单元事件.部分输入 : Ub.U.编号 = 0 : Ub.U.组号 = 1 : Ub.U.元素 = 模板.内容类型.文本 : Ub.U.起点 = 0 : Ub.U.单页 = 12
                ' The cell side is a twelfth of g's width, giving 12 outer rows by 12 outer
                ' columns, each column one cell wide and three inner rows high.
                Ub.U.单元格尺寸 = New Size(g.Width / 12, g.Width / 12) : Ub.U.音画 = 行.音画 : Ub.U.字号 = 行.字号 : Ub.U.字体 = 行.字体 : Ub.U.外行 = 12 : Ub.U.外列 = 12 : Ub.U.内列 = 1 : Ub.U.内行 = 3
                Ub.U.底格 = 行.底格 : Ub.U.可调 = 行.可调 : Ub.U.锁定 = 行.锁定 : Ub.排列 = 模板.布局.横向流式 : Ub.U.底格颜色 = 行.底格颜色 : Ub.U.线框颜色 = 行.线框颜色 : Ub.U.文字颜色 = 行.文字颜色
                Ub.U.底格透明度 = 行.底格透明度 : Ub.U.线框透明度 = 行.线框透明度 : Ub.U.文字透明度 = 行.文字透明度
                Ub.AddLen("Auto") : Ub.SetDige()

                Dim SP0 As New Grid
                g.Children.Add(SP0)
                InitColumns(2, SP0)
                InitRows(2, SP0)
                SetRow(SP0, 4)
                For I = 0 To 1
                    For J = 0 To 1
                        ' Only column 0 draws a left edge, so the line between the two columns is
                        ' drawn once. The top row of borders is 120 high.
                        Dim BD As Border = New Border With {.BorderBrush = 行.底格颜色, .BorderThickness = New Thickness(IIf(J = 0, 1, 0), 0, 1, 1), .Width = g.Width / 2}
                        BBli.Add(BD)
                        If I = 0 Then BD.Height = 120
                        SP0.Children.Add(BD) : SetColumn(BD, J) : SetRow(BD, I)
                    Next
                Next
                For I = 0 To 1
                    ' Each half gets a 5 × 4 block of 55-pixel 米字格 cells. 首列 depends on I Mod
                    ' XYN.Width.
                    Dim row1 As New 模板.行 With {.编号 = I, .文号 = I, .行数 = 5, .列数 = 4, .尺寸 = New Size(55, 55), .内容 = 替换.提词(行.内容, 1, 0),
                        .首行 = False, .字号 = 行.字号, .重复 = 模板.重复类型.循环, .首列 = IIf(I Mod XYN.Width = 0, True, False), .鼠标 = 模板.鼠标动作.双击}
                    row1.事件 = 模板.单元事件.无 : row1.底格 = New DLineS() With {.Name = "米字格"} : row1.组号 = 5 : row1.行号 = I + 1 : row1.可调 = "-1" : row1.锁定 = ""
                    row1.特殊格 = 行.特殊格
                    ' These boxes are flagged 空值 and registered in Ul. They sit in row 1 of SP0
                    ' with one cell width of margin on each side.
                    Dim Ly As New Li_Pbox : Ly.空值 = True : Ul.Add(Ly)
                    Ly.Margin = New Thickness(row1.尺寸.Width, 0, row1.尺寸.Width, 0)
                    SP0.Children.Add(Ly) : SetColumn(Ly, I) : SetRow(Ly, 1) : Ly.L = row1
                    Ly.L.内容转音画("muban_ceshi01", 0, 2) : Ly.AddLen()
                Next
                Dim BD2 As Border = New Border With {.BorderBrush = 行.底格颜色, .BorderThickness = New Thickness(1, 0, 1, 1), .Height = 180}
                BBli.Add(BD2)
                g.Children.Add(BD2) : SetRow(BD2, 6)
                For I = 0 To 1
                    Dim L1 As New FenmetraControls.流文本
                    ' The two text flows cover consecutive ranges: 50 items from 14, then 50 from
                    ' 64. No row is set, so they sit in the first row of SP0.
                    L1.流.编号 = I + 1 : L1.流.起点 = 14 + I * 50 : L1.流.长度 = 50
                    AddHandler L1.PreviewMouseDoubleClick, AddressOf 流_PreviewMouseDoubleClick
                    流库.Add(L1)
                    SP0.Children.Add(L1) : SetColumn(L1, I)
                Next
                姓名.线色 = 行.线框颜色 : 姓名.背色 = 颜色.笔刷(60, 行.线框颜色.Color) : 姓名.设置()
                特殊格设置()
            Case "muban2020040402"
                NewStyle = "无"
                字数每行 = 4
                g.Width = Me.Width
                g.Height = Me.Height
                BGLine.Width = g.Width
                BGLine.Height = g.Height
                ' / is floating division, so the bound can be fractional. 12 per page gives K = 0
                ' to 2, and 10 per page gives 2.5 − 1 = 1.5, so K = 0 to 1.
                For K = 0 To 字数每页 / 字数每行 - 1
                    Dim LR As New 组行
                    AddHandler LR.ReHy, AddressOf Db_ReHy
                    With LR.L
                        .首行 = IIf(K = 0, True, False)
                        .列数 = 12
                        .行数 = 10
                        .元素 = 模板.内容类型.词组
                        ' Each group repeats words 9 times with a span of 4, using 音字同步 cards.
                        .循环次数 = 9
                        .循环跨度 = 4
                        .字卡 = 模板.字卡类型.音字同步
                    End With
                    LR.AddLen()
                    g.Children.Add(LR)
                    ULLI.Add(LR)
                Next
            Case "muban2020040403"
                NewStyle = "PX2"
                字数每行 = 4
                Dim Sz As New Size(50, 50)
                Dim SP0 As New StackPanel
                SP0.Margin = New Thickness(1)
                g.Children.Add(SP0)
                For K = 0 To 字数每页 - 1
                    Dim LI As New Li_Pbox
                    With LI.L
                        .首行 = IIf(K = 0, True, False)
                        ' The locked indices 0, 12, 24 and 36 are multiples of the 12 columns, one
                        ' for each of the 4 rows (字数每行).
                        .锁定 = "0,12,24,36"
                        .可调 = "-1"
                        .列数 = 12
                        .行数 = 字数每行
                        .元素 = 模板.内容类型.词组
                        .重复 = 模板.重复类型.顺序
                        .循环次数 = 1
                        .循环跨度 = 12
                        .背景颜色 = 颜色.笔刷(30, 颜色.中国.丁香色)
                        .使用背景 = 模板.背景样式.交替
                        .底格 = New DLineS() With {.Name = "中线格"}
                        ' Sz takes the box's cell size after its other settings, and the page size
                        ' below is derived from it.
                        Sz = LI.L.尺寸
                        LI.L.内容转音画("muban2020040403", 0, 2)
                        LI.AddLen(False)
                        LI.SetBD()
                    End With
                    SP0.Children.Add(LI)
                    Ul.Add(LI)
                Next
                ' The extra 2 covers SP0's 1-pixel margin on each side. With 50 cells and 3
                ' characters per page, the result is 602 × (50 × 3 × 4 + 2) = 602 × 602.
                g.Width = Sz.Width * 12 + 2
                g.Height = Sz.Height * 字数每页 * 字数每行 + 2
                ' BGLine is made 16 larger than g in each direction.
                BGLine.Width = g.Width + 16
                BGLine.Height = g.Height + 16
            Case "HuaBan6X7" 'A5 六新字与7-12行外框线
                g.Margin = 行.框距
                ' 6 × 60 = 360 and 7 × 60 = 420.
                Dim F6X7 As FixClass = Fib : F6X7.Grid = g : F6X7.GridSize = New Size(360, 420) : F6X7.Column = 6 : F6X7.Row = 7 : F6X7.CellSize = New Size(60, 60)
                ' The last listed index, 42, equals 6 × 7, the cell count.
                F6X7.CellElist = F6X7.Tolist("1,7,36,42") : F6X7.CellHlist = F6X7.Tolist("1,7,36,42") : F6X7.ColNull = F6X7.Tolist("0,5") : F6X7.KuoHao = False
                F6X7.FontSize = 36 : F6X7.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                F6X7.DWBLI = MbLi : F6X7.Shiti = 行.字样 : F6X7.FontFamily = 行.字体 : F6X7.Jinmi = True : F6X7.定高 = 300
                Fis.X_Y_DWB(Fib)
            Case "BaBian10X11"
                ' Despite the layout name, this builds 8 columns × 7 rows of 60, which is 480 ×
                ' 420. The last listed index, 56, equals 8 × 7.
                Dim F10x11 As FixClass = Fib : F10x11.Grid = g : F10x11.GridSize = New Size(480, 420) : F10x11.Column = 8 : F10x11.Row = 7 : F10x11.CellSize = New Size(60, 60) : F10x11.CellElist = F10x11.Tolist("1,7,50,56")
                F10x11.CellHlist = F10x11.Tolist("1,7,50,56") : F10x11.ColNull = F10x11.Tolist("0,7") : F10x11.KuoHao = False : F10x11.FontSize = 36 : F10x11.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                F10x11.DWBLI = MbLi : F10x11.Shiti = 行.字样 : F10x11.FontFamily = 行.字体 : F10x11.Jinmi = True : F10x11.定高 = 360
                Fis.X_Y_DWB(Fib)
            Case "Nan12_10X10"
                ' 10 × 54 = 540 in both directions. No ColNull is assigned in this branch.
                Dim F10x10 As FixClass = Fib : F10x10.Grid = g : F10x10.GridSize = New Size(540, 540) : F10x10.Column = 10 : F10x10.Row = 10 : F10x10.CellSize = New Size(54, 54)
                F10x10.CellElist = F10x10.Tolist("1,2,3,4,7,8,9,10,11,12,19,20,21,30,71,80,81,82,89,90,91,92,93,94,97,98,99,100") : F10x10.CellHlist = F10x10.Tolist("1,2,3,4,7,8,9,10,11,12,19,20,21,30,71,80,81,82,89,90,91,92,93,94,97,98,99,100")
                F10x10.KuoHao = False : F10x10.FontSize = 36 : F10x10.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                F10x10.DWBLI = MbLi : F10x10.Shiti = 行.字样 : F10x10.FontFamily = 行.字体 : F10x10.Jinmi = True
                Fis.X_Y_DWB(Fib)
            Case "Shan10X7"
                ' The work is delegated to Shan with the grid, the sizes and the counts 27 and 6.
                Shan(g, New Size(10, 6), New Size(860, 470), New Size(50, 1650), New Size(50, 50), 27, 6, False)
            Case "PiLun11X11"
                Dim Fp11x11 As FixClass = Fib : Fp11x11.Grid = g : Fp11x11.GridSize = New Size(550, 550) : Fp11x11.Column = 11 : Fp11x11.Row = 11 : Fp11x11.CellSize = New Size(50, 50)
                ' This list is the Y60X11 list without 6 and 116.
                Fp11x11.CellElist = Fp11x11.Tolist("1,2,3,4,5,7,8,9,10,11,12,13,21,22,23,33,34,44,45,55,67,77,78,88,89,99,100,101,109,110,111,112,113,114,115,117,118,119,120,121")
                ' 11 × 50 = 550 in both directions, with an empty CellHlist.
                Fp11x11.CellHlist = Fp11x11.Tolist("") : Fp11x11.KuoHao = False : Fp11x11.FontSize = 36
                Fp11x11.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0)) : Fp11x11.DWBLI = MbLi : Fp11x11.Shiti = 行.字样 : Fp11x11.FontFamily = 行.字体 : Fp11x11.Jinmi = True
                Fis.X_Y_DWB(Fib)
            Case "Dunbi5X11"
                Dim F5x11 As New FixClass With {.Grid = g, .GridSize = New Size(300, 670)}
                ' 5 columns × 60 = 300 wide, 回字格 cells, and column index 2 in ColNull.
                F5x11.CellElist = F5x11.Tolist("") : F5x11.CellHlist = F5x11.Tolist("") : F5x11.CellSize = New Size(60, 60) : F5x11.CellType = "回字格"
                F5x11.ColNull = F5x11.Tolist("2") : F5x11.Column = 5 : F5x11.Row = 10 : F5x11.FontSize = 32
                ' KuoHao is True here, where the Fib layouts set it False.
                F5x11.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0)) : F5x11.Move = 0 : F5x11.KuoHao = True : F5x11.DWBLI = MbLi : F5x11.BDLi = BDLi
                F5x11.Shiti = 行.字样 : F5x11.FontFamily = 行.字体 : F5x11.Jinmi = True
                Dim F5B As New FixSub : F5B.X_Y_DWB(F5x11)
            Case "Fang10X6" '第二句
                ' 10 × 50 = 500 and 6 × 50 = 300.
                XY(g, 10, 6, True, 500, 300, New Size(50, 50), "", "", "", New Thickness(1, 1, 0, 0))
            Case "A3_4_20X15"
                '11行至14行
                g.Width = 1500 : g.Height = 1030
                ' Four 350-wide columns plus one unsized column that takes the rest of the 1500
                ' width.
                InitColumns(4, g, 350)
                Dim F_L As New ColumnDefinition : g.ColumnDefinitions.Add(F_L)
                InitRows(1, g)
                ' Columns are filled from 4 down to 0. The column-4 cells are created and added to
                ' MbLi before the four XY grids in columns 3 to 0 are built.
                For I = 4 To 0 Step -1
                    Dim ZG As New Grid
                    If I = 4 Then
                        ZG.Margin = New Thickness(15, 0, 0, 0) : ZG.VerticalAlignment = VerticalAlignment.Top
                        Dim F_5 As New StackPanel : F_5.Height = 500
                        For J = 0 To 6
                            Dim D_5 As New DWB
                            ' Seven 60-pixel cells, 420 high in total, sit in a 500-high panel at
                            ' the top of column 4. The cells are locked at 底格.
                            D_5.M.底格 = 行.底格 : D_5.M.尺寸 = New Size(60, 60) : D_5.M.字体 = 行.字体 : D_5.M.字号 = 行.字号 : D_5.M.锁定 = 模板.锁定状态.底格
                            MbLi.Add(D_5)
                            D_5.SetCon("") : D_5.SetT() : D_5.SetSize() : D_5.SetBD() : F_5.Children.Add(D_5)
                        Next
                        ZG.Children.Add(F_5)
                    Else
                        ' Each of columns 0 to 3 gets an inner grid filled by XY with 5 × 15 cells
                        ' of 60 × 55.
                        ZG.Margin = New Thickness(0, 20, 10, 0) : ZG.Width = 340 : ZG.Height = 825 : XY(ZG, 5, 15, True, 300, 900, New Size(60, 55), "", "", "", New Thickness(1, 1, 0, 0))
                    End If
                    g.Children.Add(ZG) : SetColumn(ZG, I)
                Next
            Case "Shuang0_4X12" '3、4句两行三列值0
                ' Two 125-wide columns. Each XY grid is 2 × 12 cells of 60, which is 120 × 720.
                g.Width = 250 : g.Height = 720
                InitColumns(2, g, 125) : InitRows(1, g)
                For I = 1 To 0 Step -1
                    Dim ZG As New Grid
                    XY(ZG, 2, 12, True, 120, 720, New Size(60, 60), "", "", "", New Thickness(1, 1, 0, 0))
                    g.Children.Add(ZG) : SetColumn(ZG, I)
                Next
            Case "Shuang_5X12"
                ' 5 columns × 60 = 300 and 12 rows × 60 = 720, passed as 312 × 750. Move is 1.
                Dim Fsh As New FixClass With {.Grid = g, .GridSize = New Size(312, 250 * 3)}
                Fsh.CellElist = Fsh.Tolist("") : Fsh.CellHlist = Fsh.Tolist("") : Fsh.CellSize = New Size(60, 60) : Fsh.CellType = "回字格"
                Fsh.ColNull = Fsh.Tolist("2") : Fsh.Column = 5 : Fsh.Row = 12 : Fsh.FontSize = 32
                Fsh.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0)) : Fsh.Move = 1
                Fsh.DWBLI = MbLi : Fsh.BDLi = BDLi : Fsh.Pblist = PList : Fsh.Shiti = 行.字样 : Fsh.FontFamily = 行.字体
                Dim FshB As New FixSub : FshB.X_Y_DWB(Fsh)
            Case "Lv5"
                ' 5 × 60 = 300 and 10 × 60 = 600. "0,9" is passed as the fourth text argument.
                XY(g, 5, 10, False, 300, 600, New Size(60, 60), "", "", "0,9", New Thickness(0, 1, 1, 0))
            Case "Zajiao9X12"
                ' 9 × 60 = 540 and 12 × 60 = 720.
                XY(g, 9, 12, True, 540, 720, New Size(60, 60), "", "", "", New Thickness(0, 0, 0, 0))
            Case "Fxian7X10"
                XY(g, 7, 10, True, 490, 600, New Size(60, 60), "", "", "", New Thickness(0, 0, 0, 0), 5)
            Case "F10X10"
                g.Margin = 行.框距
                ' BGLine's content is right-aligned while g itself is left-aligned within it.
                BGLine.HorizontalContentAlignment = HorizontalAlignment.Right : g.HorizontalAlignment = HorizontalAlignment.Left
                XY(g, 10, 10, True, 655, 655, New Size(60, 60), "", "", "", New Thickness(1, 0, 0, 0), 2, 2)
            Case "Wen3X10"
                Hua(g, New Size(4, 10), New Size(260, 650), New Size(60, 60))
            Case "Dun5X10"
                Dim Fdun As New FixClass With {.Grid = g, .GridSize = New Size(300, 600)}
                ' Only cells 21 and 30 appear in CellElist. Column index 2 goes into ColNull.
                Fdun.CellElist = Fdun.Tolist("21,30") : Fdun.CellHlist = Fdun.Tolist("") : Fdun.CellSize = New Size(60, 60) : Fdun.CellType = "回字格" : Fdun.ColNull = Fdun.Tolist("2")
                Fdun.Column = 5 : Fdun.Row = 10 : Fdun.FontSize = 32 : Fdun.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0)) : Fdun.Move = 0
                Fdun.Pblist = PList : Fdun.BDLi = BDLi : Fdun.Shiti = 行.字样 : Fdun.FontFamily = 行.字体 : Fdun.Jinmi = True
                ' Built with X_Y, not X_Y_DWB, so no DWBLI is assigned in this branch.
                Dim Fdun1 As New FixSub : Fdun1.X_Y(Fdun)
            Case "A3_12X17"
                ' 17 columns and 12 rows of 60. The height is written as 60 × 12 = 720.
                Dim Fmx As FixClass = Fib : Fmx.Grid = g : Fmx.GridSize = New Size(1040, 60 * 12) : Fmx.Column = 17 : Fmx.Row = 12 : Fmx.CellSize = New Size(60, 60)
                Fmx.ColNull = Fmx.Tolist("0") : Fmx.KuoHao = False : Fmx.FontSize = 32 : Fmx.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                Fmx.Move = 0 : Fmx.Pblist = PList : Fmx.DWBLI = MbLi : Fmx.Shiti = 行.字样 : Fmx.FontFamily = 行.字体 : Fmx.Jinmi = True
                Fis.X_Y_DWB(Fib)
            Case "Jueju5B"
                g.Margin = 行.框距
                ' 5 × 60 by 5 × 60 = 300 × 300, placed inside the page frame margin.
                Dim Fj5B As New FixClass With {.Grid = g, .GridSize = New Size(60 * 5, 60 * 5)}
                Fj5B.CellElist = Fj5B.Tolist("11,15") : Fj5B.CellHlist = Fj5B.Tolist("") : Fj5B.CellSize = New Size(60, 60) : Fj5B.CellType = "回字格"
                Fj5B.ColNull = Fj5B.Tolist("2") : Fj5B.Column = 5 : Fj5B.Row = 5 : Fj5B.FontSize = 32
                Fj5B.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0)) : Fj5B.Move = 0
                Fj5B.Pblist = PList : Fj5B.BDLi = BDLi
                Fj5B.Shiti = 行.字样 : Fj5B.FontFamily = 行.字体 : Fj5B.Jinmi = True
                Dim Fj5B1 As New FixSub : Fj5B1.X_Y(Fj5B)
            Case "ShuangLian3X14x2"
                ' 9 × 60 = 540 and 14 × 60 = 840.
                Shuang(g, New Size(9, 14), New Size(60 * 9, 60 * 14), New Size(60, 60))
            Case "ZhuanWen"
                ' The height is 15 rows of 50 plus 40, which is 790.
                Zuanwen(g, New Size(590, 50 * 15 + 40), New Size(50, 50))
            Case "Fang8X14"
                XY(g, 8, 14, True, 400, 700, New Size(50, 50), "", "", "", New Thickness(1, 1, 0, 0))
            Case "Chan8X8" '第二句
                ' 8 × 60 = 480 in both directions. "0" is passed as the fourth text argument.
                XY(g, 8, 8, True, 480, 480, New Size(60, 60), "", "", "0", New Thickness(0, 0, 0, 0))
            Case "Fang8X12"
                XY(g, 8, 12, True, 480, 720, New Size(60, 60), "", "", "0", New Thickness(0, 0, 0, 0))
            Case "MeiLan"
                g.Margin = 行.框距
                Meilan(g, New Size(970, 620), New Size(50, 50))
            Case "A4_1_4X4X5"
                ' The three column widths add up to 200 + 300 + 260 = 760, and the two rows to 320
                ' + 320 = 640.
                g.Width = 760 : g.Height = 640
                g.ColumnDefinitions.Add(New ColumnDefinition() With {.Width = New GridLength(200)}) : g.ColumnDefinitions.Add(New ColumnDefinition() With {.Width = New GridLength(300)})
                g.ColumnDefinitions.Add(New ColumnDefinition() With {.Width = New GridLength(260)})
                g.RowDefinitions.Add(New RowDefinition() With {.Height = New GridLength(320)}) : g.RowDefinitions.Add(New RowDefinition() With {.Height = New GridLength(320)})
                ' Grids 4 and 3 go to column 2, rows 0 and 1; grids 2 and 1 go to column 1, rows 0
                ' and 1. Column 0 stays empty.
                For I = 4 To 1 Step -1
                    Dim F_44 As New Grid With {.Width = 60, .Height = 60}
                    F_44.VerticalAlignment = VerticalAlignment.Top : F_44.HorizontalAlignment = HorizontalAlignment.Left : F_44.Margin = New Thickness(10, 10, 0, 0)
                    ' Each grid is filled by XY with 4 × 5 cells of 60.
                    XY(F_44, 4, 5, True, 240, 300, New Size(60, 60), "", "", "", New Thickness(0, 0, 0, 0))
                    g.Children.Add(F_44)
                    Select Case I
                        Case 4
                            SetColumn(F_44, 2) : SetRow(F_44, 0)
                        Case 3
                            SetColumn(F_44, 2) : SetRow(F_44, 1)
                        Case 2
                            SetColumn(F_44, 1) : SetRow(F_44, 0)
                        Case 1
                            SetColumn(F_44, 1) : SetRow(F_44, 1)
                    End Select
                Next
            Case "BhDan"
                ' Any exception ends this branch silently: the layout stops at that point and
                ' MainGrid.Margin is never set.
                Try
                    字数每行 = 1 : 字数每页 = 1
                    ' 11 by 15 cells. M takes 2 × 2, Bs adds 9 × 2 beside it (2 + 9 = 11), and Bs1
                    ' adds 13 rows below (2 + 13 = 15).
                    g.Width = 行.尺寸.Width * 11
                    g.Height = 行.尺寸.Height * 15
                    Dim Wrap As New WrapPanel : Wrap.Name = "MainWrap"
                    ' The wrap panel is found by its Name in WrapLI and reused when present.
                    ' Either way it is added to g.
                    Dim UW0 As Int32 = WrapLI.FindIndex(Function(x) x.Name = Wrap.Name)
                    If UW0 < 0 Then
                        WrapLI.Add(Wrap) : g.Children.Add(Wrap)
                    Else
                        Wrap = WrapLI(UW0) : g.Children.Add(Wrap)
                    End If
                    ' M is a shared DWB identified by the fixed 编号 199000001. Its cell and font
                    ' are twice the page values.
                    M.M.编号 = 199000001
                    M.M.尺寸 = New Size(行.尺寸.Width * 2, 行.尺寸.Height * 2)
                    M.M.字号 = 行.字号 * 2
                    M.M.底格 = New DLineS With {.Name = "米字格"}
                    M.M.底格 = 行.底格 : M.M.底格透明 = 行.底格透明度 : M.M.底格颜色 = 行.底格颜色
                    M.M.边框 = 行.内框
                    M.M.线框颜色 = 行.线框颜色 : M.M.线框透明 = 行.线框透明度
                    M.M.文字颜色 = 行.默认字色
                    ' One card per page: M shows the card at index Pnum.
                    M.M.卡片 = 行.卡片(Pnum)
                    M.M.位移 = 行.位移
                    M.SetCon()
                    M.SetSize() : M.SetBD()
                    ' M is added only when no MbLi entry has its 编号, so repeated calls do not add
                    ' it twice.
                    If MbLi.FindIndex(Function(x) x.M.编号 = M.M.编号) < 0 Then MbLi.Add(M) : Wrap.Children.Add(M)
                    Dim Bs As New BS_Pbox
                    Bs.B.编号 = 199001000
                    ' The stroke box is looked up in BsLi by 编号 199001000 and reused when present.
                    ' Only a new one is added to the wrap panel.
                    Dim UW As Int32 = BsLi.FindIndex(Function(x) x.B.编号 = Bs.B.编号)
                    If UW < 0 Then
                        Wrap.Children.Add(Bs) : BsLi.Add(Bs)
                    Else
                        Bs = BsLi(UW)
                    End If
                    Bs.B.行数 = 2
                    Bs.B.列数 = 9
                    Bs.B.间距 = 0
                    ' No left edge, so the box joins M's right edge without a doubled line.
                    Bs.B.边框 = New Thickness(0, 行.内框.Top, 行.内框.Right, 行.内框.Bottom)
                    Bs.B.线框颜色 = 行.线框颜色 : Bs.B.线框透明度 = 行.线框透明度
                    Bs.B.底格 = 行.底格 : Bs.B.底格透明度 = 行.底格透明度 : Bs.B.底格颜色 = 行.底格颜色
                    Bs.B.首行 = True
                    Bs.B.例字 = False
                    Bs.B.字号 = 行.字号
                    Bs.B.尺寸 = 行.尺寸
                    Bs.B.首笔 = 0
                    Bs.B.形态 = 模板.笔画形态.递加
                    Bs.B.长度 = 20
                    Bs.B.补位 = 100
                    ' Both stroke boxes take the stroke order of the current page's card.
                    Bs.B.笔划 = 行.卡片(Pnum).笔顺
                    Bs.B.文字颜色 = 颜色.笔刷(颜色.中国.丹)
                    Bs.B.文字透明度 = 行.文字透明度
                    Bs.B.留白 = 模板.留白状态.占位
                    Bs.B.位移 = 行.位移
                    Bs.B.字样 = 行.字样
                    Bs.SetLen()
                    Dim Bs1 As New BS_Pbox
                    Bs1.B.编号 = 199002000
                    Dim UW1 As Int32 = BsLi.FindIndex(Function(x) x.B.编号 = Bs1.B.编号)
                    If UW1 < 0 Then
                        Wrap.Children.Add(Bs1) : BsLi.Add(Bs1)
                    Else
                        Bs1 = BsLi(UW1)
                    End If
                    Bs1.B.重复 = 行.重复
                    Bs1.B.行数 = 13
                    Bs1.B.列数 = 11
                    Bs1.B.间距 = 0
                    Bs1.B.例字 = False
                    ' With 循环 repetition, strokes start at 18, the 2 × 9 cells of Bs; otherwise
                    ' they start at 0.
                    Bs1.B.首笔 = IIf(行.重复 = 模板.重复类型.循环, 18, 0)
                    Bs1.B.留白 = 模板.留白状态.占位
                    Bs1.B.字号 = 行.字号
                    Bs1.B.笔划 = 行.卡片(Pnum).笔顺
                    Bs1.B.形态 = 模板.笔画形态.递加
                    ' 长度 and 补位 become 144 and 200 under 循环, and 12 and 12 otherwise.
                    Bs1.B.长度 = IIf(行.重复 = 模板.重复类型.循环, 144, 12)
                    Bs1.B.补位 = IIf(行.重复 = 模板.重复类型.循环, 200, 12)
                    Bs1.B.首行 = False
                    Bs1.B.尺寸 = 行.尺寸 : Bs1.B.边框 = 行.内框
                    Bs1.B.线框颜色 = 行.线框颜色 : Bs1.B.线框透明度 = 行.线框透明度 : Bs1.B.底格 = 行.底格
                    Bs1.B.底格透明度 = 行.底格透明度 : Bs1.B.底格颜色 = 行.底格颜色 : Bs1.B.文字颜色 = 颜色.笔刷(颜色.中国.丹) : Bs1.B.文字透明度 = 行.文字透明度
                    Bs1.B.位移 = 行.位移 : Bs1.B.字样 = 行.字样 : Bs1.SetLen()
                    MainGrid.Margin = 行.框距
                Catch ex As Exception
                End Try
            Case "BhDuo"
                ' The branch selects the BhDuo background style.
                NewStyle = "BhDuo"
                ' TH adds 组距 below each box except the last.
                Dim TH As Thickness = New Thickness(0, 0, 0, 行.组距)
                g.Width = 行.尺寸.Width * 行.内列
                ' Example: cell height 60, 内行 2, 组距 10 and 3 groups give (120 + 10) × 3 − 组距 = 390
                ' − 10 = 380.
                g.Height = (行.尺寸.Height * 行.内行 + 行.组距) * 行.行数 - 行.组距
                Dim SPB As New StackPanel
                g.Children.Add(SPB)
                For B = 0 To 行.行数 - 1
                    Dim bsp As New BS_Pbox
                    bsp.版本 = 版本 : bsp.可选 = True : AddHandler bsp.返回指令, New BS_Pbox.返回指令EventHandler(AddressOf 接收指令)
                    ' Each 特殊格 entry is copied into a new 特格 holding only 编号, 事件 and 锁定, so each
                    ' box has its own list.
                    For T = 0 To 行.特殊格.Count - 1
                        Dim T_V As New 模板.特格 With {.编号 = 行.特殊格(T).编号, .事件 = 行.特殊格(T).事件, .锁定 = 行.特殊格(T).锁定} : bsp.B.特殊格.Add(T_V)
                    Next
                    bsp.B.页码 = 1 : bsp.B.组号 = 99 : bsp.B.行号 = B : bsp.B.列数 = 行.内列 : bsp.B.行数 = 行.内行 : bsp.B.间距 = 0 : bsp.B.单字 = ""
                    bsp.B.长度 = 笔.长度 : bsp.B.补位 = 笔.补位
                    ' The first box always gets 首行. Later boxes get it only when 组距 is nonzero, so
                    ' boxes that touch have no extra line between them.
                    bsp.B.首行 = IIf(B = 0, True, IIf(行.组距 = 0, False, True))
                    bsp.B.形态 = 行.形态 : bsp.B.叠加 = 行.叠加 : bsp.B.留白 = 模板.留白状态.占位

                    ' The card index counts four groups per page whatever 行.行数 is, e.g. page 2
                    ' uses cards 8 to 11 for B = 0 to 3.
                    bsp.B.字样 = 行.字样 : bsp.B.尺寸 = New Size(60, 60) : bsp.B.笔划 = 行.卡片((Pnum * 4 + B)).笔顺 : bsp.B.例字颜色 = 行.默认字色
                    bsp.B.文字颜色 = 行.文字颜色 : bsp.B.文字透明度 = 行.文字透明度 : bsp.B.底字透明度 = 20
                    bsp.B.底格 = 行.底格 : bsp.B.底格透明度 = 行.底格透明度 : bsp.B.底格颜色 = 行.底格颜色
                    bsp.B.边框 = 行.内框 : bsp.B.线框颜色 = 行.线框颜色 : bsp.B.线框透明度 = 行.线框透明度
                    bsp.B.外框 = New Thickness(0) : bsp.B.外框颜色 = 行.外框颜色 : bsp.B.外框透明度 = 行.外框透明度
                    If B > 0 Then bsp.B.首行 = IIf(TH.Bottom = 0, False, True)
                    ' The last box gets no bottom margin, which is why the height formula
                    ' subtracts one 组距.
                    If B = 行.行数 - 1 Then
                        bsp.Margin = New Thickness(0)
                    Else
                        bsp.Margin = TH
                    End If
                    ' Each box is registered in BsLi and stacked before it is sized, filled and
                    ' bordered.
                    BsLi.Add(bsp) : SPB.Children.Add(bsp) : bsp.SetLen() : bsp.SetCon() : bsp.SetBD()
                Next
            Case "M20062500"
                '测试版本请勿在正式版本中使用。
                InitColumns(2, g)
                NewStyle = "无"
                For K = 0 To 行.列数 - 1
                    Dim LI As New Li_Pbox
                    ' Boxes are reused by 编号 = K. New ones are wired, registered and placed in
                    ' column K.
                    Dim LP As Int32 = Ul.FindIndex(Function(x) x.编号 = K)
                    If LP < 0 Then
                        AddHandler LI.返回指令, New Li_Pbox.返回指令EventHandler(AddressOf 接收指令) : Ul.Add(LI) : g.Children.Add(LI) : SetColumn(LI, K) : LI.L.Id = K : LI.L.页码 = Pnum + 1 : LI.L.组号 = 1 : LI.L.行号 = K : LI.L.分组 = "1" : LI.L.外行 = 行.行数
                    Else
                        LI = Ul(LP)
                    End If
                    模板.行赋值(LI.L, 行)
                    LI.L.首行 = True
                    LI.L.扩展.模式 = 模板.页码扩展.内容模式.分页
                    LI.L.扩展.总页.当前 = Pnum
                    LI.L.行数 = 行.内行 : LI.L.列数 = 行.内列 : LI.L.边框 = 行.边框 : LI.L.框距 = 行.框距 : LI.L.组距 = 10
                    ' Each box starts 内行 × K items in, for example 0 and 5 when 内行 is 5.
                    LI.L.起点 = 行.内行 * K
                    LI.L.重复 = 模板.重复类型.单行 : LI.L.内容 = 行.内容 : LI.L.内容转音画("M20062500", 0, 2) : LI.Margin = IIf(K = 0, New Thickness(0), New Thickness(行.组距, 0, 0, 0)) : LI.AddLen(False)
                Next
                ' For example, cell width 60, 内列 6, 框距 5 on each side and 组距 10 give (360 + 10 +
                ' 10) × 2 + 10 = 770.
                g.Width = (行.尺寸.Width * 行.内列 + 10 + 行.框距.Left + 行.框距.Right) * 2 + 行.组距
                g.Height = 行.尺寸.Height * 行.内行 + 行.框距.Top + 行.框距.Bottom


            Case "千字文"
                ' 4 rows by 3 columns of 240. With 60-pixel cells, a 4-column box fills a 240
                ' column exactly.
                InitRows(4, g, 240)
                InitColumns(3, g, 240)
                NewStyle = "Qianziwen"
                For R = 0 To 3
                    For C = 0 To 2
                        Dim Li As New Li_Pbox
                        With Li.L
                            .锁定 = "0,1,2,3"
                            .内容 = " "
                            ' The row index picks the base: 田格2, 方格, 横中, and 空白 for the last row.
                            .底格 = New DLineS With {.Name = IIf(R = 0, "田格2", IIf(R = 1, "方格", IIf(R = 2, "横中", "空白")))}
                            ' The last row hides its frame by setting the frame opacity to 0.
                            .线框透明度 = IIf(R = 3, 0, 行.线框透明度)
                            .边框 = New Thickness(1)
                            .元素 = 模板.内容类型.词组
                            .重复 = 模板.重复类型.循环
                            ' Each box repeats the words twice with a span of 4, over 4 × 4 cells.
                            .循环次数 = 2
                            .循环跨度 = 4
                            .长度 = 4
                            .可调 = "-1"
                            .首行 = True
                            .首列 = True
                            .列数 = 4
                            .行数 = 4
                            .尺寸 = 行.尺寸

                        End With
                        Li.AddLen(False)
                        Li.SetBD("")
                        Ul.Add(Li)
                        g.Children.Add(Li)
                        SetColumn(Li, C)
                        SetRow(Li, R)
                    Next
                Next
                g.Width = Me.Width
                g.Height = Me.Height

            Case "M21052900" '在这个项目中称为“描红”


                ' Two UL_LI halves side by side, each covering half the characters on the page.
                InitColumns(2, g)
                NewStyle = "无"
                For K = 0 To 1
                    Dim u1 As New UL_LI
                    AddHandler u1.返回指令, New UL_LI.返回指令EventHandler(AddressOf 接收指令) : u1.Margin = New Thickness(0, 5, 0, 0)
                    UL_LI.Add(u1)
                    u1.特殊格 = 行.特殊格
                    g.Children.Add(u1) : SetColumn(u1, K)
                    u1.菜单 = 菜单 : u1.版本 = 版本
                    ' For example, 12 characters per page give start positions 0 and 6.
                    u1.U.起点 = K * 字数每页 / 2
                    u1.U.编号 = K : u1.U.组号 = K + 1
                    u1.U.组距 = 行.组距
                    u1.U.单元格尺寸 = 行.尺寸
                    u1.U.音画 = 行.音画
                    u1.U.字号 = 行.字号 : u1.U.字体 = 行.字体 : u1.U.字样 = 行.字样
                    u1.U.文字颜色 = 行.文字颜色 : u1.U.默认字色 = 行.默认字色
                    u1.U.外行 = 行.行数 : u1.U.列数 = 行.列数 : u1.U.内列 = 行.内列
                    u1.U.可调 = 行.可调 : u1.U.锁定 = 行.锁定
                    ' 12 per page with 3 outer rows gives a length of 12 / 3 / 2 = 2.
                    u1.U.单页 = 字数每页 : u1.U.长度 = 字数每页 / u1.U.外行 / 2
                    u1.U.底格 = New DLineS With {.Name = "DL_tormetia_Ge"}
                    u1.U.底格颜色 = 行.底格颜色
                    u1.U.线框颜色 = 行.线框颜色 : u1.U.文字颜色 = 行.文字颜色
                    u1.U.底格透明度 = 行.底格透明度
                    u1.U.线框透明度 = 行.线框透明度 : u1.U.文字透明度 = 行.文字透明度
                    ' The content and 音画 are set before AddLen builds the half in PinYin mode.
                    u1.U.内容 = 行.内容 : u1.U.音画 = 行.音画 : u1.AddLen("PinYin")
                    u1.SetDige()
                Next
                ' For example, a 60 cell and 组距 10 give 60 × 8 × 2 + 10 = 970 wide and 60 × 7 / 2
                ' × 3 + 5 = 635 high.
                g.Width = 行.尺寸.Width * 8 * 2 + 行.组距
                g.Height = 行.尺寸.Height * 7 / 2 * 3 + 5
            Case "M21060500"
                NewStyle = "无"

                Dim u1 As New UL_LI
                AddHandler u1.返回指令, New UL_LI.返回指令EventHandler(AddressOf 接收指令) : u1.Margin = New Thickness(0, 5, 0, 0)
                UL_LI.Add(u1)
                u1.特殊格 = 行.特殊格
                g.Children.Add(u1)
                u1.菜单 = 菜单 : u1.版本 = 版本
                u1.U.编号 = 0 : u1.U.组号 = 1 : u1.U.外间距 = 行.组距 : u1.U.单元格尺寸 = 行.尺寸 : u1.U.音画 = 行.音画 : u1.U.字号 = 行.字号 : u1.U.字体 = 行.字体
                ' A single UL_LI with one outer row per character and 行.列数 outer and inner
                ' columns.
                u1.U.外行 = 字数每页 : u1.U.外列 = 行.列数 : u1.U.内列 = 行.列数
                ' Each outer row holds one item, and a page holds 字数每页 items.
                u1.U.单页 = 字数每页 : u1.U.长度 = 1 : u1.U.底格 = New DLineS With {.Name = "DL_tormetia_Ge"}
                u1.U.底格颜色 = 行.底格颜色 : u1.U.线框颜色 = 行.线框颜色 : u1.U.文字颜色 = 行.文字颜色 : u1.U.底格透明度 = 行.底格透明度 : u1.U.线框透明度 = 行.线框透明度 : u1.U.文字透明度 = 行.文字透明度
                u1.AddLen("Auto")
                u1.SetDige()

                g.Width = Me.Width
                g.Height = Me.Height

        End Select
        设置坐标()
        ' The style lookup runs after every branch except the one that exits early.
        Try
            ' An empty NewStyle falls back to the layout name.
            Dim B As String = IIf(NewStyle = "", _Style, NewStyle)
            ' FindResource throws when the key is missing. TryCast gives Nothing when the resource
            ' is not a Style.
            BGLine.Style = TryCast(BGLine.FindResource(B), Style)
            ' The border, border colour and background are applied only when the lookup above
            ' succeeds.
            BGLine.BorderThickness = 行.边框
            BGLine.BorderBrush = 行.外框颜色
            BGLine.BgColor = 行.整体背色
        Catch ex As Exception
            ' On failure the lookup is retried with NewStyle alone. This retry is outside the Try,
            ' so a second failure leaves Intstyle with the exception.
            BGLine.Style = TryCast(BGLine.FindResource(NewStyle), Style)
        End Try
    End Sub

End Class
