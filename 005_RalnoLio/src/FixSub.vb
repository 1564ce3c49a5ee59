' Builds a grid of cells on F.Grid from the settings held in a FixClass. Each public routine sizes
' the grid and appends Row by Column auto-sized definitions. It then visits every cell while
' counting a 1-based Num in visiting order, and CellElist and CellHlist refer to cells by that
' number. Columns listed in ColNull become empty columns that can carry glyphs made by ToCN. Each
' new cell is added both to the grid and to a list on F (Pblist or DWBLI), so callers can reach
' the cells later in creation order.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports CyvoTo
Public Class FixSub
    Public Sub X_Y(F As FixClass)
        F.Grid.Width = F.GridSize.Width
        F.Grid.Height = F.GridSize.Height
        ' Definitions are appended to any already on the grid, so the grid should start with none;
        ' the last-cell test further down reads the definition counts.
        InitRows(F.Row, F.Grid)
        InitColumns(F.Column, F.Grid)
        Dim tk As New PathDige
        tk.Bsize = F.CellSize
        tk.Name = F.CellType
        ' ss is worked out once from CellSize and CellType and shared by every cell's Dige; empty
        ' and hidden cells clear it afterwards.
        Dim ss As String = tk.Di

        Dim i As New 循环
        Dim j As New 循环
        ' With HengXie, i walks rows top to bottom and j walks columns left to right, so Num runs
        ' row by row. Otherwise i walks columns right to left and j walks rows, so with Column=3
        ' and Row=4, column 2 gets Num 1 to 4 and column 1 gets 5 to 8. Num±1 is then the cell
        ' below or above, and Num-Row is the same row one column to the right.
        If F.HengXie Then
            i.开始 = 0
            i.结束 = F.Row - 1
            i.步进 = 1
            j.开始 = 0
            j.结束 = F.Column - 1
            j.步进 = 1
        Else
            i.开始 = F.Column - 1
            i.结束 = 0
            i.步进 = -1
            j.开始 = 0
            j.结束 = F.Row - 1
            j.步进 = 1
        End If
        Dim Num As Integer = 0
        ' In Jinmi mode cells touch, so each cell draws only some of its edges and neighbours
        ' supply the rest, which avoids doubled lines.
        If F.Jinmi Then
            For u As Integer = i.开始 To i.结束 Step i.步进
                ' This loop reads only j.开始 and j.结束; it steps by the default of 1.
                For v As Integer = j.开始 To j.结束
                    ' An exception in one cell is logged through Tlog.输出 and the loop goes on to
                    ' the next cell, so a cell that fails before being added is simply absent.
                    Try
                        Dim PB As New Pbox
                        PB.Width = F.CellSize.Width
                        PB.Height = F.CellSize.Height
                        PB.Dige = ss
                        PB.IsPath = F.IsPath
                        Num += 1
                        If Inlist(Num, F.CellElist) Then
                            PB.Enable = False
                        End If


                        ' In HengXie mode u is a row index, so ColNull is matched against rows
                        ' here. Empty cells grow by Move and show no Dige. With KuoHao, the first
                        ' and last cells along the inner loop get a ToCN glyph, double font size
                        ' and IboxStyle, and they are disabled.
                        If Inlist(u, F.ColNull) Then
                            PB.Width += F.Move
                            PB.Dige = ""
                            If v = 0 Then
                                PB.BorderThickness = New Thickness(0, 1, 1, 0)
                                If F.KuoHao Then
                                    PB.Str = ToCN("F2E3")
                                    PB.FontSize = F.FontSize * 2
                                    PB.Style = TryCast(PB.FindResource("IboxStyle"), Style)
                                    PB.Enable = False
                                End If
                            ElseIf v = If(F.HengXie, F.Grid.ColumnDefinitions.Count, F.Grid.RowDefinitions.Count) - 1 Then
                                PB.BorderThickness = New Thickness(0, 0, 1, 1)
                                If F.KuoHao Then
                                    PB.Str = ToCN("F2E4")
                                    PB.FontSize = F.FontSize * 2
                                    PB.Style = TryCast(PB.FindResource("IboxStyle"), Style)
                                    PB.Enable = False
                                End If
                            Else
                                PB.BorderThickness = New Thickness(0, 0, 1, 0)
                            End If
                        Else
                            If PB.Enable Then
                                PB.Dige = ss
                            End If
                            ' Ordinary cells draw their right and bottom edges. The first cell of
                            ' each run adds the outer edge: the left edge in HengXie (first
                            ' column), or the top edge otherwise (first row).
                            If v = 0 Then
                                If F.HengXie Then
                                    PB.BorderThickness = New Thickness(1, 0, 1, 1)
                                Else
                                    PB.BorderThickness = New Thickness(0, 1, 1, 1)
                                End If

                            Else
                                PB.BorderThickness = New Thickness(0, 0, 1, 1)
                            End If
                        End If
                        ' Hidden cells lose their border and Dige. They get a bottom edge unless
                        ' the next Num is also hidden or v is at Row-1. The test below can then
                        ' give them a right edge as well.
                        If Inlist(Num, F.CellHlist) Then
                            PB.BorderThickness = New Thickness(0, 0, 0, 0)
                            PB.Dige = ""
                            If Not (Inlist(Num + 1, F.CellHlist) Or v >= F.Row - 1) Then
                                PB.BorderThickness = New Thickness(0, 0, 0, 1)
                            End If
                            If Not (Inlist(Num - F.Row, F.CellHlist)) Then
                                ' F.Column / 2 is floating division, so Column=5 gives 2.5 and u
                                ' values 0, 1 and 2 pass.
                                If u < (F.Column / 2) Then
                                    If u > 0 And v < (F.Row / 2) Then
                                        PB.BorderThickness = New Thickness(0, 0, 1, 1)
                                    Else
                                        PB.BorderThickness = New Thickness(0, 0, 1, 0)
                                    End If
                                End If
                            End If
                        Else
                            ' u=0 is the top row under HengXie or the leftmost column otherwise,
                            ' and it gets that outer edge. When the previous Num is hidden it gets
                            ' both left and top, because that neighbour draws nothing.
                            If u = 0 Then

                                If Inlist(Num - 1, F.CellHlist) Then
                                    PB.BorderThickness = New Thickness(1, 1, PB.BorderThickness.Right, PB.BorderThickness.Bottom)
                                Else
                                    If F.HengXie Then
                                        PB.BorderThickness = New Thickness(PB.BorderThickness.Left, 1, PB.BorderThickness.Right, PB.BorderThickness.Bottom)
                                    Else
                                        PB.BorderThickness = New Thickness(1, PB.BorderThickness.Top, PB.BorderThickness.Right, PB.BorderThickness.Bottom)
                                    End If

                                End If
                            End If
                        End If
                        PB.ShiTi = F.Shiti
                        PB.Foreground = F.Foreground
                        ' Disabled cells skip this, so bracket cells keep the doubled size set
                        ' above.
                        If PB.Enable Then PB.FontSize = F.FontSize
                        PB.BorderBrush = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                        F.Pblist.Add(PB)
                        F.Grid.Children.Add(PB)
                        ' Under HengXie, u is the row and v is the column; otherwise the reverse.
                        If F.HengXie Then
                            Grid.SetColumn(PB, v)
                            Grid.SetRow(PB, u)
                        Else
                            Grid.SetColumn(PB, u)
                            Grid.SetRow(PB, v)
                        End If
                    Catch ex As Exception
                        Tlog.输出(ex)
                    End Try
                Next
            Next
        Else
            ' Without Jinmi, HengXie is ignored: columns always run right to left and every cell
            ' is spaced by a margin and draws all four edges. Empty columns are padded by a
            ' horizontal margin of Move instead of extra width.
            For u As Integer = F.Column - 1 To 0 Step -1
                For v As Integer = 0 To F.Row - 1
                    Dim PB As New Pbox
                    PB.Width = F.CellSize.Width
                    PB.Height = F.CellSize.Height
                    PB.Dige = ss
                    PB.FontSize = F.FontSize
                    Num += 1
                    If Inlist(u, F.ColNull) Then
                        PB.Margin = New Thickness(F.Move, 0, F.Move, 0)
                        PB.Dige = ""
                        If v = 0 Then
                            PB.BorderThickness = New Thickness(1, 1, 1, 0)
                            If F.KuoHao Then
                                PB.Str = ToCN("F2E3")
                                PB.FontSize = F.FontSize * 2
                                PB.Style = TryCast(PB.FindResource("IboxStyle"), Style)
                                PB.Enable = False
                            End If
                        ElseIf v = F.Row - 1 Then
                            PB.BorderThickness = New Thickness(1, 0, 1, 1)
                            If F.KuoHao Then
                                PB.Style = TryCast(PB.FindResource("IboxStyle"), Style)
                                PB.Str = ToCN("F2E4")
                                PB.FontSize = F.FontSize * 2
                                PB.Enable = False
                            End If
                        Else
                            PB.BorderThickness = New Thickness(1, 0, 1, 0)
                        End If

                    Else
                        PB.Width = F.CellSize.Width
                        PB.Height = F.CellSize.Height
                        PB.Margin = New Thickness(1, 1, 1, 1)
                        PB.BorderThickness = New Thickness(1, 1, 1, 1)
                    End If
                    ' Entries convert to Integer with no Try around them here, so a non-numeric
                    ' entry throws out of X_Y; empty entries are skipped.
                    For x As Integer = 0 To F.CellElist.Count - 1
                        If Not F.CellElist(x) = "" Then
                            Dim s As Integer = F.CellElist(x)
                            If Num = s Then
                                PB.Enable = False
                                PB.Dige = ""
                            End If
                        End If
                    Next
                    ' Hidden cells are disabled as well as cleared, and their borders are removed.
                    For x As Integer = 0 To F.CellHlist.Count - 1
                        If Not F.CellHlist(x) = "" Then
                            Dim s As Integer = F.CellHlist(x)
                            If Num = s Then
                                PB.BorderThickness = New Thickness(0, 0, 0, 0)
                                PB.Enable = False
                                PB.Dige = ""
                            End If
                        End If
                    Next
                    PB.ShiTi = F.Shiti
                    PB.Foreground = F.Foreground
                    PB.FontFamily = F.FontFamily
                    PB.BorderBrush = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                    F.Pblist.Add(PB)
                    F.Grid.Children.Add(PB)
                    Grid.SetColumn(PB, u)
                    Grid.SetRow(PB, v)
                Next
            Next

        End If
    End Sub
    ''' <summary>
    ''' Whatever HengXie holds, cells are visited from the rightmost column leftwards and top to
    ''' bottom within each column. All cell settings go into DW.M before the DW.Set calls.
    ''' </summary>
    Public Sub X_Y_DWB(F As FixClass)  '单位板，用于新的诗词教案

        F.Grid.Width = F.GridSize.Width
        F.Grid.Height = F.GridSize.Height
        InitRows(F.Row, F.Grid)
        InitColumns(F.Column, F.Grid)
        Dim i As New 循环
        Dim j As New 循环
        If F.HengXie Then
            i.开始 = 0
            i.结束 = F.Row - 1
            i.步进 = 1
            j.开始 = 0
            j.结束 = F.Column - 1
            j.步进 = 1
        Else
            i.开始 = F.Column - 1
            i.结束 = 0
            i.步进 = -1
            j.开始 = 0
            j.结束 = F.Row - 1
            j.步进 = 1
        End If
        Dim Num As Integer = 0
        ' OF is the gap between cells. It is 0 in Jinmi mode, so edges are shared and computed at
        ' the border line below; otherwise it is 间距, and each cell draws a full frame.
        Dim [OF] As Integer = IIf(F.Jinmi, 0, F.间距)
        For u As Integer = F.Column - 1 To 0 Step -1
            For v As Integer = 0 To F.Row - 1
                Dim DW As New DWB
                DW.M.底格 = DLineS.FromData(F.CellType)
                DW.M.尺寸 = F.CellSize
                DW.M.字体 = F.FontFamily
                DW.M.字号 = F.FontSize
                DW.M.锁定 = 模板.锁定状态.可调
                Num += 1
                ' Empty-column cells draw no frame of their own; a single Border per column is
                ' added after the loops. With KuoHao, the first and last rows get a locked ToCN
                ' glyph in the M图标 font.
                If Inlist(u, F.ColNull) Then
                    DW.Margin = New Thickness(F.Move, 0, F.Move, 0)
                    DW.M.底格 = New DLineS With {.Name = ""}
                    If v = 0 Then
                        DW.M.边框 = New Thickness(0)
                        If F.KuoHao Then
                            DW.M.卡片.汉字 = ToCN("F2E3")
                            DW.M.字号 = F.FontSize * 2
                            DW.M.字体 = 模板.字库.M图标
                            DW.M.锁定 = 模板.锁定状态.锁定
                        Else
                            DW.M.锁定 = 模板.锁定状态.底格
                        End If
                    ElseIf v = F.Row - 1 Then
                        DW.M.边框 = New Thickness(0)
                        If F.KuoHao Then
                            DW.M.卡片.汉字 = ToCN("F2E4")
                            DW.M.字号 = F.FontSize * 2
                            DW.M.字体 = 模板.字库.M图标
                            DW.M.锁定 = 模板.锁定状态.锁定
                        Else
                            DW.M.锁定 = 模板.锁定状态.底格
                        End If
                    Else
                        DW.M.锁定 = 模板.锁定状态.底格
                    End If
                Else
                    DW.Margin = New Thickness([OF])
                    ' With no gap, the left and bottom edges are always drawn. The top edge is
                    ' drawn on row 0 or below a hidden cell. The right edge is drawn on the
                    ' rightmost column, beside a hidden cell on the right, or before an empty
                    ' column. For example, with Row=4 and Column=3, cell u=2, v=1 has Num 2 and
                    ' gets Thickness(1,0,1,1) unless Num 1 is hidden.
                    DW.M.边框 = IIf([OF] > 0, New Thickness(1), New Thickness(1, IIf(Inlist(Num - 1, F.CellHlist), 1, IIf(v = 0, 1, 0)), IIf(Inlist(Num - F.Row, F.CellHlist) Or u = F.Column - 1 Or Inlist(u + 1, F.ColNull), 1, 0), 1))
                End If

                For x As Integer = 0 To F.CellElist.Count - 1
                    If Not F.CellElist(x) = "" Then
                        Dim s As Integer = F.CellElist(x)
                        If Num = s Then
                            DW.M.锁定 = 模板.锁定状态.锁定
                            DW.M.卡片.汉字 = " "
                        End If
                    End If
                Next
                ' Visibility.Hidden keeps the cell's grid slot, so neighbouring cells stay in
                ' place while their edges toward it are drawn by the rules above.
                For x As Integer = 0 To F.CellHlist.Count - 1
                    If Not F.CellHlist(x) = "" Then
                        Dim s As Integer = F.CellHlist(x)
                        If Num = s Then
                            DW.M.边框 = New Thickness(0)
                            DW.M.锁定 = 模板.锁定状态.锁定
                            DW.Visibility = Visibility.Hidden
                            DW.M.底格 = New DLineS With {.Name = ""}
                        End If
                    End If
                Next
                DW.M.字样 = F.Shiti
                DW.M.文字颜色 = F.Foreground

                ' Locked cells keep their current font, so glyph cells keep the M图标 font; all
                ' other cells take F.FontFamily.
                DW.M.字体 = IIf(DW.M.锁定 = 模板.锁定状态.锁定, DW.M.字体, F.FontFamily)
                DW.M.线框颜色 = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                F.DWBLI.Add(DW)
                F.Grid.Children.Add(DW)
                Grid.SetColumn(DW, u)
                Grid.SetRow(DW, v)
                DW.SetCon("")
                DW.SetT()
                DW.SetSize(False)
                DW.SetBD()
            Next
        Next
        ' Each ColNull column gets one Border spanning all rows, giving an unbroken outline.
        F.BDLi.Clear()
        For Each aa As Integer In F.ColNull
            Dim dwn As New Border
            ' In Jinmi mode, the Border draws its left edge only at column 0 or after another
            ' empty column. In other cases the cells to its left already draw their right edge. It
            ' draws its right edge only on the last column, since cells to its right draw their
            ' own left edge.
            dwn.BorderThickness = IIf(F.Jinmi, New Thickness(IIf(aa = 0 Or Inlist(aa - 1, F.ColNull), 1, 0), 1, IIf(aa = F.Column - 1, 1, 0), 1), New Thickness(1))
            dwn.BorderBrush = 颜色.黑色笔刷
            dwn.Width = F.CellSize.Width
            ' When 定高 is not positive, the height is left unset, so the Border follows the spanned
            ' rows.
            If F.定高 > 0 Then dwn.Height = F.定高
            F.Grid.Children.Add(dwn)
            Grid.SetColumn(dwn, aa)
            Grid.SetRow(dwn, 0)
            Grid.SetRowSpan(dwn, F.Row)
        Next
    End Sub
    ''' <summary>
    ''' The column order matches X_Y's Jinmi path without HengXie. In empty columns, however, the
    ''' opening glyph sits on row 2, shifted by Weiyi, and rows 0 and 1 are filled black.
    ''' </summary>
    Public Sub X__Y(F As FixClass)  '内部妙妙字差异绘制
        F.Grid.Width = F.GridSize.Width
        F.Grid.Height = F.GridSize.Height
        InitRows(F.Row, F.Grid)
        InitColumns(F.Column, F.Grid)
        Dim tk As New PathDige
        tk.Bsize = F.CellSize
        tk.Name = F.CellType
        Dim ss As String = tk.Di
        Dim Num As Integer = 0
        For u As Integer = F.Column - 1 To 0 Step -1
            For v As Integer = 0 To F.Row - 1
                Try
                    Dim PB As New Pbox
                    PB.Width = F.CellSize.Width
                    PB.Height = F.CellSize.Height
                    PB.Dige = ss
                    Num += 1
                    If Inlist(Num, F.CellElist) Then
                        PB.Enable = False
                    End If

                    If Inlist(u, F.ColNull) Then
                        PB.Width += F.Move
                        PB.Dige = ""
                        ' v=2 is tested before the last row, so with Row=3 the cell at row 2 gets
                        ' only the opening glyph and no closing one.
                        If v = 2 Then
                            PB.BorderThickness = New Thickness(0, 1, 1, 0)
                            PB.Str = ToCN("F2E3")
                            PB.FontSize = F.FontSize * 2
                            PB.Enable = False
                            PB.Style = TryCast(PB.FindResource("IboxStyle"), Style)
                            PB.Weiyi = New Thickness(0, -55, 0, 0)
                        ElseIf v = F.Grid.RowDefinitions.Count - 1 Then
                            PB.BorderThickness = New Thickness(0, 0, 1, 1)
                            PB.Str = ToCN("F2E4")
                            PB.FontSize = F.FontSize * 2
                            PB.Enable = False
                            PB.Style = TryCast(PB.FindResource("IboxStyle"), Style)
                            PB.Weiyi = New Thickness(0, 30, 0, 0)
                        ElseIf v = 0 Or v = 1 Then
                            PB.BorderThickness = New Thickness(0, 1, 1, 0)
                            PB.BorderBrush = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                            PB.Background = New SolidColorBrush(Color.FromRgb(0, 0, 0))

                        Else
                            PB.BorderThickness = New Thickness(0, 0, 1, 0)
                        End If
                    Else
                        If PB.Enable Then
                            PB.Dige = ss
                        End If

                        If v = 0 Then
                            PB.BorderThickness = New Thickness(0, 1, 1, 1)
                        Else
                            PB.BorderThickness = New Thickness(0, 0, 1, 1)
                        End If
                    End If
                    ' Hidden-cell edges follow the same rules as in X_Y's Jinmi path.
                    If Inlist(Num, F.CellHlist) Then
                        PB.BorderThickness = New Thickness(0, 0, 0, 0)

                        If Not (Inlist(Num + 1, F.CellHlist) Or v >= F.Row - 1) Then
                            PB.BorderThickness = New Thickness(0, 0, 0, 1)
                        End If
                        If Not (Inlist(Num - F.Row, F.CellHlist)) Then
                            If u < (F.Column / 2) Then
                                If u > 0 And v < (F.Row / 2) Then
                                    PB.BorderThickness = New Thickness(0, 0, 1, 1)
                                Else
                                    PB.BorderThickness = New Thickness(0, 0, 1, 0)
                                End If
                            End If
                        End If
                    Else
                        ' The leftmost column adds a left edge, plus a top edge when the cell
                        ' above is hidden.
                        If u = 0 Then
                            If Inlist(Num - 1, F.CellHlist) Then
                                PB.BorderThickness = New Thickness(1, 1, PB.BorderThickness.Right, PB.BorderThickness.Bottom)
                            Else
                                PB.BorderThickness = New Thickness(1, PB.BorderThickness.Top, PB.BorderThickness.Right, PB.BorderThickness.Bottom)
                            End If
                        End If
                    End If

                    ' Only enabled cells are styled and put in Pblist. Disabled cells, including
                    ' the glyph cells, are still placed on the grid and keep the doubled font
                    ' size.
                    If PB.Enable Then
                        PB.ShiTi = F.Shiti
                        PB.Foreground = F.Foreground
                        PB.FontSize = F.FontSize
                        PB.BorderBrush = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                        F.Pblist.Add(PB)
                    End If


                    F.Grid.Children.Add(PB)
                    Grid.SetColumn(PB, u)
                    Grid.SetRow(PB, v)
                Catch ex As Exception
                    Tlog.输出(ex)
                End Try
            Next
        Next
    End Sub
    ''' <summary>
    ''' Both helpers leave size at Auto when no length is given, as every call in this class does; a
    ''' nonzero length gives fixed pixel sizes.
    ''' </summary>
    Private Sub InitRows(rowCount As Integer, g As Grid, Optional h As Double = 0)
        For i As Integer = 0 To rowCount - 1
            Dim row As New RowDefinition
            If h = 0 Then
                row.Height = New GridLength()
            Else
                row.Height = New GridLength(h)
            End If
            g.RowDefinitions.Add(row)
        Next
    End Sub
    Private Sub InitColumns(colCount As Integer, g As Grid, Optional w As Double = 0)
        For i As Integer = 0 To colCount - 1
            Dim col As New ColumnDefinition
            If w = 0 Then
                col.Width = New GridLength()
            Else
                col.Width = New GridLength(w)
            End If
            g.ColumnDefinitions.Add(col)
        Next
    End Sub
    ''' <summary>
    ''' Empty entries are skipped; every other entry must convert to a number, and a non-numeric
    ''' entry throws. An empty list gives False.
    ''' </summary>
    Private Function Inlist(s As Integer, Li As List(Of String)) As Boolean
        Dim ss As Boolean = False
        For i As Integer = 0 To Li.Count - 1
            ' Int floors the converted entry, so "3.7" matches 3. Exit For stops at the first
            ' match, so duplicate entries change nothing.
            If Li(i) <> "" AndAlso s = Int(Li(i)) Then ss = True : Exit For
        Next
        Return ss
    End Function
    ''' <summary>
    ''' Reads four hex digits as one UTF-16 code unit. For "1234", byte 1 is 0x12 and byte 0 is
    ''' 0x34, and the little-endian decode gives U+1234.
    ''' </summary>
    Private Function ToCN(srcText As String) As String
        Dim [cStr] As String = srcText '16进制的中文字符串,(始终是4个字符为一个字)

        Dim fTwoThreeChar() As Byte = New Byte(1) {} '一个汉字两个字节
        ' Substring(2) takes everything after the first two digits, so a longer input whose value
        ' exceeds 255 makes Byte.Parse throw.
        fTwoThreeChar(1) = Byte.Parse((Int32.Parse([cStr].Substring(0, 2), System.Globalization.NumberStyles.HexNumber)).ToString)
        fTwoThreeChar(0) = Byte.Parse((Int32.Parse([cStr].Substring(2), System.Globalization.NumberStyles.HexNumber)).ToString)
        Return System.Text.Encoding.Unicode.GetString(fTwoThreeChar)
    End Function
End Class
''' <summary>
''' Holds start, end and step values for a For loop; the constructor sets them to 0, 0 and 1.
''' </summary>
Public Class 循环
    Sub New()
        开始 = 0
        结束 = 0
        步进 = 1
    End Sub
    Private _开始 As Integer
    Public Property 开始 As Integer
        Get
            Return _开始
        End Get
        Set(value As Integer)
            _开始 = value
        End Set
    End Property
    Private _结束 As Integer
    Public Property 结束 As Integer
        Get
            Return _结束
        End Get
        Set(value As Integer)
            _结束 = value
        End Set
    End Property
    Private _步进 As Integer
    Public Property 步进 As Integer
        Get
            Return _步进
        End Get
        Set(value As Integer)
            _步进 = value
        End Set
    End Property
End Class
