' Lays out a printable sheet of character cells: a WPF Grid holding one CharBox per cell, plus a
' header, a footnote and a footer whose positions come from the paper size and the space the grid
' leaves free. Layout setters (cell counts, orientation, writing direction) rebuild every cell
' through Init. Style setters (font, size, outline, offset) update the existing cells in place.
' SetTxt spreads the text over the cells by turning each cell's row, column and the page number
' into a 1-based character position. DigeGrid, Kongxinzi, Dop and Wop hold the current style that
' new cells copy, and the save methods render NewRennovex to a bitmap.
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Media
Imports CyvoTo

<Serializable>
Public Class GridPanel : Inherits UserControl : Implements ICloneable
    ''' <summary>
    ''' Raised only with True, forwarded from each DoEvents helper created during rebuilds and
    ''' restyles, so listeners hear about every cell processed.
    ''' </summary>
    Public Event ReEve(ByVal b As Boolean) '报告重构文字
    Private _XyNum As New XYN(12, 16) '格子数
    ''' <summary>
    ''' Setting this rebuilds every cell through Init and refills the text, so any per-cell changes
    ''' not held in the fields are lost.
    ''' </summary>
    Public Property XyNum As XYN
        Set(ByVal value As XYN)
            _XyNum = value
            Init(MainGrid)
        End Set
        Get
            Return _XyNum
        End Get
    End Property

    Private _Psize As New Size(打印纸.A4().纵向.Width, 打印纸.A4().纵向.Height)
    ''' <summary>
    ''' The setter also resizes the control itself, then recomputes the title and footnote margins
    ''' through SetTag.
    ''' </summary>
    Public Property Psize As Size '纸张大小
        Set(ByVal value As Size) '设置纸张尺寸
            '设置控件的宽高,影响到打印纸。
            Me.Width = value.Width
            Me.Height = value.Height
            _Psize = value
            SetTag()
        End Set
        Get
            ' Returns the laid-out RenderSize rather than _Psize, so the value reflects WPF
            ' layout; before the first layout pass it can be zero.
            Return Me.RenderSize
        End Get
    End Property

    Private _FontF As New FontFamily
    Public Property FontF As FontFamily '设置字体
        Set(ByVal value As FontFamily)
            _FontF = value
            '设置所有控件的字体
            For Each ind As CharBox In MainGrid.Children
                ind.FontFamily = value
            Next
            SetTag()
        End Set
        Get
            Return _FontF
        End Get
    End Property

    Private _Csize As Size
    Public Property Csize As Size '格子大小
        Set(ByVal value As Size)
            _Csize = value
            For Each ind As CharBox In MainGrid.Children
                ' Cells are resized in place without a rebuild, and SetTag then reruns because the
                ' free margin depends on cell size times cell count.
                ind.Width = value.Width
                ind.Height = value.Height
            Next
            '设置纸张,控件的大小确定好后再设置纸张。
            SetTag()
        End Set
        Get
            Return _Csize
        End Get
    End Property

    Private _Weiyi As Thickness
    Public Property Weiyi As Thickness '文字微调
        Set(ByVal value As Thickness)
            _Weiyi = value
            For Each ind As CharBox In MainGrid.Children
                ' Only pushed to existing cells; Init does not copy _Weiyi, so cells built later
                ' keep their default offset.
                ind.Weiyi = value
            Next
        End Set
        Get
            Return _Weiyi
        End Get
    End Property

    ''' <summary>
    ''' Written by InitRows as the number of row definitions beyond the requested count, after rows
    ''' were added, so it is never negative.
    ''' </summary>
    Private DelColNum As Integer = 0 '删除的列数
    ''' <summary>
    ''' Holds the current outer and inner border thicknesses and overlay visibilities that Dige
    ''' computes and that each new CharBox copies.
    ''' </summary>
    Private DigeGrid As New GridBorder
    ''' <summary>
    ''' Holds the current outline width and foreground shared by all cells; Kongxin and the full
    ''' constructor fill it.
    ''' </summary>
    Private Kongxinzi As New StrKongxin
    Private _Pnum As Integer = 0 '第几页
    Public Property Pnum As Integer
        Get
            Return _Pnum
        End Get
        Set(ByVal value As Integer)
            _Pnum = value
            ' Reapplies the text so the cells show the slice for the new page, offset by Pnum
            ' times the cells per page.
            SetTxt(_Text)
        End Set
    End Property

    Private _Text As String
    Public Property Text As String '文字
        Set(ByVal value As String)

            _Text = value
            SetTxt(value)

        End Set
        Get
            Return _Text
        End Get
    End Property

    Private _Fangxiang As Boolean = True '方向
    Public Property Fangxiang As Boolean
        Set(ByVal value As Boolean)
            _Fangxiang = value
            ' True gives a landscape sheet: the larger paper side becomes the width and the larger
            ' cell count becomes Xnum. For example, 12x16 with True becomes 16x12.
            If value Then
                Psize = New Size(Math.Max(_Psize.Height, _Psize.Width), Math.Min(_Psize.Height, _Psize.Width))
                ' Psize is set first so SetTag runs with the new paper. Assigning XyNum then runs
                ' Init, which rebuilds the cells with the swapped counts.
                XyNum = New XYN(Math.Max(_XyNum.Xnum, _XyNum.Ynum), Math.Min(_XyNum.Xnum, _XyNum.Ynum))
            Else
                Psize = New Size(Math.Min(_Psize.Height, _Psize.Width), Math.Max(_Psize.Height, _Psize.Width))
                XyNum = New XYN(Math.Min(_XyNum.Xnum, _XyNum.Ynum), Math.Max(_XyNum.Xnum, _XyNum.Ynum))
            End If
            ' Reassigning Dige refreshes DigeGrid and the DigeRe flag after the rebuild.
            Me.Dige = _Dige
            SetTxt(_Text)
        End Set
        Get
            Return _Fangxiang
        End Get
    End Property

    Private _ShuXie As Boolean = True
    Public Property ShuXie As Boolean '书写方向
        Set(ByVal value As Boolean)
            _ShuXie = value
            ' Only style 3 depends on writing direction: vertical writing puts the divider on the
            ' left edge, horizontal writing puts it on the top edge.
            If _Dige = 3 Then
                If value = False Then
                    DigeGrid.Waixian = New Thickness(0, 1, 1, 1)
                    DigeGrid.Neixin = New Thickness(1, 0, 0, 0)
                Else
                    DigeGrid.Waixian = New Thickness(1, 0, 1, 1)
                    DigeGrid.Neixin = New Thickness(0, 1, 0, 0)
                End If
            End If
            ' Init rebuilds all cells so both the new divider and the new reading order in SetTxt
            ' take effect.
            Init(MainGrid)
        End Set
        Get
            Return _ShuXie
        End Get
    End Property

    ''' <summary>
    ''' OldDige and NewDige group styles into two kinds: 0 for styles 0, 1 and 2, and 1 for style 3.
    ''' DigeRe becomes True only when an assignment switches between the two kinds.
    ''' </summary>
    Private OldDige As Integer = 0
    Private NewDige As Integer = 0
    Private DigeRe As Boolean = False
    Private _Dige As Integer = 0
    Public Property Dige As Integer '底格
        Set(ByVal value As Integer)
            _Dige = value
            ' Values outside 0 to 3 match no case, so DigeGrid and NewDige keep their previous
            ' settings and DigeRe becomes False.
            Select Case value
                Case 1
                    '田字格
                    DigeGrid.Waixian = New Thickness(0, 0, 1, 1)
                    DigeGrid.Neixin = New Thickness(1, 1, 0, 0)
                    DigeGrid.Mige = System.Windows.Visibility.Visible
                    DigeGrid.Tiange = System.Windows.Visibility.Visible
                    NewDige = 0
                Case 0
                    '暗叉字格
                    DigeGrid.Waixian = New Thickness(0, 0, 1, 1)
                    DigeGrid.Neixin = New Thickness(1, 1, 0, 0)
                    DigeGrid.Mige = System.Windows.Visibility.Hidden
                    DigeGrid.Tiange = System.Windows.Visibility.Visible
                    NewDige = 0
                Case 2
                    '米字格
                    DigeGrid.Waixian = New Thickness(0, 0, 1, 1)
                    DigeGrid.Neixin = New Thickness(1, 1, 0, 0)
                    DigeGrid.Mige = System.Windows.Visibility.Hidden
                    DigeGrid.Tiange = System.Windows.Visibility.Hidden
                    NewDige = 0
                Case 3
                    '日字格左
                    If _ShuXie Then
                        DigeGrid.Waixian = New Thickness(1, 0, 1, 1)
                        DigeGrid.Neixin = New Thickness(0, 1, 0, 0)
                        DigeGrid.Mige = System.Windows.Visibility.Hidden
                        DigeGrid.Tiange = System.Windows.Visibility.Hidden
                    Else
                        '日字格左
                        DigeGrid.Waixian = New Thickness(0, 1, 1, 1)
                        DigeGrid.Neixin = New Thickness(1, 0, 0, 0)
                        DigeGrid.Mige = System.Windows.Visibility.Hidden
                        DigeGrid.Tiange = System.Windows.Visibility.Hidden
                    End If
                    NewDige = 1
            End Select
            If OldDige = NewDige Then DigeRe = False Else DigeRe = True
            OldDige = NewDige
        End Set
        Get
            Return _Dige
        End Get
    End Property

    Private _Fsize As Double = 60 '文字大小
    Public Property Fsize As Double
        Set(ByVal value As Double)
            _Fsize = value
            ' Only existing cells are changed; Init reads _Fsize, so rebuilt cells get the same
            ' size.
            For Each ind As CharBox In MainGrid.Children
                ind.FontSize = value
            Next
        End Set
        Get
            Return _Fsize
        End Get
    End Property

    Private _Kongxin As Boolean = False
    Public Property Kongxin As Boolean '空心
        Set(ByVal value As Boolean)
            _Kongxin = value
            ' True produces outlined characters: a 0.3 outline with a white fill. False removes
            ' the outline and fills with black.
            If value = True Then
                Kongxinzi.KxLine = 0.3
                Kongxinzi.Foreground = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
            Else
                Kongxinzi.KxLine = 0
                Kongxinzi.Foreground = New SolidColorBrush(Color.FromArgb(255, 0, 0, 0))
            End If

            Dim de As New DoEvents
            AddHandler de.ReEv, AddressOf DoE_ReEv

            For Each ind As CharBox In MainGrid.Children
                ind.Kongxin = Kongxinzi.KxLine
                ind.Foreground = Kongxinzi.Foreground
                ' One helper call per cell, so ReEve fires once for each cell restyled.
                de.DoEvents(True)
            Next
        End Set
        Get
            Return _Kongxin
        End Get
    End Property

    ''' <summary>
    ''' Opacity percentages, nominally 0 to 100. Init and the full constructor divide them by 100
    ''' for each new cell, so opacity set through SetDigeOP or SetWenziOP survives a rebuild.
    ''' </summary>
    Private Dop As Integer = 100
    Private Wop As Integer = 100
    Private Sub InitRows(ByVal rowCount As Integer, ByVal g As Grid)
        Dim d As Integer = g.RowDefinitions.Count
        ' Adds rows only when the grid has fewer than requested. The loop is empty when d is
        ' already at least rowCount.
        For i As Integer = d To rowCount - 1
            Dim rowDefinition As New RowDefinition
            rowDefinition.Height = New GridLength()
            g.RowDefinitions.Add(rowDefinition)
        Next i

        DelColNum = g.RowDefinitions.Count - rowCount
        If g.RowDefinitions.Count > rowCount Then
            ' VB evaluates the upper bound once, so this removes exactly Count minus rowCount rows
            ' from the front. For example, 16 rows trimmed to 12 runs i from 13 to 16, which is
            ' four removals.
            For i As Integer = rowCount + 1 To g.RowDefinitions.Count
                g.RowDefinitions.RemoveAt(0)
            Next
        End If

    End Sub

    Private Sub InitColumns(ByVal colCount As Integer, ByVal g As Grid)
        Dim d As Integer = g.ColumnDefinitions.Count
        '行列数定义
        For i As Integer = d To colCount - 1
            Dim columnDefinition As New ColumnDefinition
            columnDefinition.Width = New GridLength()
            g.ColumnDefinitions.Add(columnDefinition)
        Next i
        If g.ColumnDefinitions.Count > colCount Then
            ' Same trimming as InitRows: Count minus colCount columns are removed from index 0.
            For i As Integer = colCount + 1 To g.ColumnDefinitions.Count
                g.ColumnDefinitions.RemoveAt(0)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Resizes the row and column definitions, discards every cell and builds a fresh Ynum by Xnum
    ''' set from the stored style fields. It then refreshes the margins and the text. With d False,
    ''' Dige is reapplied first so DigeGrid matches the current ShuXie.
    ''' </summary>
    Private Sub Init(ByVal g As Grid, Optional ByVal d As Boolean = False)
        '行列数定义
        InitRows(_XyNum.Ynum, g)
        InitColumns(_XyNum.Xnum, g)

        g.Children.Clear()

        If d = False Then Me.Dige = _Dige
        ' The outer frame takes DigeGrid's outer thickness, while each cell below takes the inner
        ' thickness.
        Neixian.BorderThickness = DigeGrid.Waixian


        For i As Integer = 0 To _XyNum.Ynum - 1
            For j As Integer = 0 To _XyNum.Xnum - 1
                Dim tx = New CharBox
                tx.Width = _Csize.Width
                tx.Height = _Csize.Height
                tx.FontFamily = _FontF
                tx.FontSize = _Fsize
                tx.Kongxin = Kongxinzi.KxLine
                tx.Foreground = Kongxinzi.Foreground
                tx.BorderThickness = DigeGrid.Neixin
                tx.Mige = DigeGrid.Mige
                tx.Tiange = DigeGrid.Tiange
                ' Dop and Wop are percentages, so 100 becomes full opacity 1.0.
                tx.Dige = Dop / 100
                tx.WenziOp = Wop / 100
                MainGrid.Children.Add(tx)
                Grid.SetColumn(tx, j)
                Grid.SetRow(tx, i)
                '重绘事件，为了面板控件的重绘
                Dim d2 As New DoEvents
                AddHandler d2.ReEv, AddressOf DoE_ReEv
                d2.DoEvents(True)
            Next
        Next

        '重绘事件
        Dim d1 As New DoEvents
        AddHandler d1.ReEv, AddressOf DoE_ReEv
        d1.DoEvents(True)

        SetTag()
        ' Text runs last because SetTxt indexes cells by their row and column, which are assigned
        ' above.
        SetTxt(_Text)
    End Sub
    ''' <summary>
    ''' Removes only the first row definition; cells and their row indices are left as they are.
    ''' </summary>
    Public Sub DelRow()
        '删除行
        MainGrid.RowDefinitions.RemoveAt(0)
    End Sub

    ''' <summary>
    ''' Takes the text as a parameter but reads the page and reading order from the fields. Cells
    ''' past the end of the text become empty.
    ''' </summary>
    Public Sub SetTxt(str As String)
        Neixian.BorderThickness = DigeGrid.Waixian
        '设置要书写的文字
        For Each ind As CharBox In MainGrid.Children

            Try
                Dim c As Integer = 0
                If _ShuXie = True Then
                    ' Horizontal order reads row by row, left to right. For 12 columns by 16 rows
                    ' on page 1, the cell at row 0, column 2 gets position 1*192 + 0 + 2 + 1 =
                    ' 195.
                    c = Pnum * _XyNum.Xnum * _XyNum.Ynum + Grid.GetRow(ind) * MainGrid.ColumnDefinitions.Count + Grid.GetColumn(ind) + 1
                Else
                    ' Vertical order reads columns from the right, each from top to bottom. With
                    ' 12 columns and 16 rows on page 0, column 11 row 0 gives 1, and column 10 row
                    ' 3 gives 1*16 + 3 + 1 = 20.
                    c = Pnum * _XyNum.Xnum * _XyNum.Ynum + (MainGrid.ColumnDefinitions.Count - Grid.GetColumn(ind) - 1) * MainGrid.RowDefinitions.Count + Grid.GetRow(ind) + 1
                End If
                If c > Len(str) Then
                    ind.Input = ""
                Else
                    ' Mid is 1-based, which is why the position formulas add 1.
                    ind.Input = Mid(str, c, 1)
                End If
            Catch ex As Exception

            End Try
            '重绘事件，为了面板控件的重绘
            Dim d2 As New DoEvents
            AddHandler d2.ReEv, AddressOf DoE_ReEv
            d2.DoEvents(True)
        Next
    End Sub


    ''' <summary>
    ''' Forwards only True reports, so ReEve is never raised with False.
    ''' </summary>
    Private Sub DoE_ReEv(ByVal b As Boolean)
        If b Then
            RaiseEvent ReEve(b)
        End If
    End Sub

    ''' <summary>
    ''' v is a percentage: cell overlays get v/100, and both borders get black with alpha v/100*255.
    ''' For example, v = 50 gives 127.5, which CByte rounds to 128.
    ''' </summary>
    Public Sub SetDigeOP(v As Integer)
        For Each ind As CharBox In MainGrid.Children
            Try
                ' Dop is stored inside the loop, so the value is only kept when the grid has at
                ' least one cell.
                Dop = v
                ind.Dige = v / 100
                '设置最外层边框的颜色
                MainBorder.BorderBrush = New SolidColorBrush(Color.FromArgb(CByte(v / 100 * 255), 0, 0, 0))
                Neixian.BorderBrush = New SolidColorBrush(Color.FromArgb(CByte(v / 100 * 255), 0, 0, 0))
            Catch ex As Exception

            End Try
        Next
    End Sub

    Public Sub SetWenziOP(v As Integer)
        For Each ind As CharBox In MainGrid.Children
            Try
                ' As with SetDigeOP, Wop is only stored when at least one cell exists.
                Wop = v
                ind.WenziOp = v / 100
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' Sets an A4 portrait size, 60x60 cells and style 0, but none of these setters call Init, so
    ''' no cells exist until a layout setter such as XyNum runs.
    ''' </summary>
    Public Sub New()

        MyBase.New()
        InitializeComponent()
        Me.Width = 打印纸.A4().纵向.Width
        Me.Height = 打印纸.A4().纵向.Height
        Me.Csize = New Size(60, 60)
        Me.Dige = 0
    End Sub


    ''' <summary>
    ''' Builds a complete panel in one pass by writing the backing fields directly, which avoids the
    ''' repeated rebuilds the property setters would cause. It creates the grid, the cells and their
    ''' characters inline.
    ''' </summary>
    Public Sub New(ByVal paper As Size, ByVal Xy As XYN, ByVal Dg As Integer, ByVal Sx As Boolean, ByVal Kx As Boolean, ByVal Bo As Integer, ByVal Cs As Size, ByVal Ff As FontFamily, ByVal Fs As Double, ByVal Wo As Integer, ByVal Tx As String)

        '初始化组件
        InitializeComponent()
        _Psize = paper
        _Text = Tx
        _XyNum = Xy
        _FontF = Ff
        Dop = Bo
        Wop = Wo
        '设置控件的宽高,影响到打印纸。
        Me.Width = paper.Width
        Me.Height = paper.Height

        ' Rows and columns must exist before Me.Dige and the cell loop, which rely on the grid's
        ' definition counts when computing positions.
        InitRows(Xy.Ynum, MainGrid)
        InitColumns(Xy.Xnum, MainGrid)

        _ShuXie = Sx
        _Csize = Cs
        _Fsize = Fs
        Me.Dige = Dg
        Neixian.BorderThickness = DigeGrid.Waixian
        '设置最外层边框的颜色
        MainBorder.BorderBrush = New SolidColorBrush(Color.FromArgb(CByte(Bo / 100 * 255), 0, 0, 0))
        Neixian.BorderBrush = New SolidColorBrush(Color.FromArgb(CByte(Bo / 100 * 255), 0, 0, 0))
        ' Here Kx False selects the 0.3 white outline style and Kx True the plain black style.
        If Kx = False Then
            Kongxinzi.KxLine = 0.3
            Kongxinzi.Foreground = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
        Else
            Kongxinzi.KxLine = 0
            Kongxinzi.Foreground = New SolidColorBrush(Color.FromArgb(255, 0, 0, 0))
        End If
        For i As Integer = 0 To Xy.Ynum - 1
            For j As Integer = 0 To Xy.Xnum - 1
                Dim box = New CharBox With {
                  .Width = Cs.Width,
                  .Height = Cs.Height,
                  .FontFamily = Ff,
                  .FontSize = Fs,
                  .Kongxin = Kongxinzi.KxLine,
                  .Foreground = Kongxinzi.Foreground,
                  .BorderThickness = DigeGrid.Neixin,
                  .Mige = DigeGrid.Mige,
                  .Dige = Bo / 100,
                  .Tiange = DigeGrid.Tiange,
                  .WenziOp = Wo / 100
                }
                MainGrid.Children.Add(box)
                Grid.SetColumn(box, j)
                Grid.SetRow(box, i)


                Dim cs1 As Integer = 0 '计算行列位置
                If Sx = True Then
                    ' Pnum is still 0 at this point, so the constructor always fills page 0. The
                    ' formulas match SetTxt.
                    cs1 = Pnum * Xy.Xnum * Xy.Ynum + Grid.GetRow(box) * MainGrid.ColumnDefinitions.Count + Grid.GetColumn(box) + 1
                Else

                    cs1 = Pnum * Xy.Xnum * Xy.Ynum + (MainGrid.ColumnDefinitions.Count - Grid.GetColumn(box) - 1) * MainGrid.RowDefinitions.Count + Grid.GetRow(box) + 1

                End If
                Dim s1 As String = ""
                If cs1 > Len(Tx) Then
                    s1 = ""
                Else
                    s1 = Mid(Tx, cs1, 1)
                End If

                box.Input = s1


                Dim d2 As New DoEvents
                AddHandler d2.ReEv, AddressOf DoE_ReEv
                d2.DoEvents(True)
            Next
        Next


    End Sub
    ''' <summary>
    ''' 深复制,对象要声明为Serializable
    ''' </summary>
    ''' <returns></returns>
    Public Function DeepClone() As GridPanel
        ' Round-trips the whole object through BinaryFormatter in memory. TryCast returns Nothing
        ' if the result is not a GridPanel, and any serialization exception propagates to the
        ' caller.
        Using stream As Stream = New MemoryStream()
            Dim formatter As IFormatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return TryCast(formatter.Deserialize(stream), GridPanel)
        End Using
    End Function

    ''' <summary>
    ''' 浅复制,不要用...
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        ' Shallow copy: the clone shares the same grid, cells and style objects with the original.
        Return Me.MemberwiseClone()
    End Function
    Public Sub SaveImg(ByVal id As Integer)
        Dim k2 = Format(Now(), "yyyyMMddHHmmss")
        '保存格式
        Dim gridPngWriter As New GridToBmp

        ' Zero or negative ids write nothing; positive ids render NewRennovex to a PNG named by
        ' the current time to the second, in a folder under the application base directory.
        If id <= 0 Then
            '书法 测试用 不保存本地.
        Else
            gridPngWriter.RenderVisaulToBitmap(AppDomain.CurrentDomain.BaseDirectory & "我的字帖\" + k2 + ".png ", NewRennovex, 300)
        End If
    End Sub

    Public Function SaveMem() As System.Drawing.Bitmap
        Dim gridPngWriter1 As New GridToBmp
        ' Renders to an in-memory bitmap instead of a file, passing the same 300 as the
        ' file-saving methods.
        Return gridPngWriter1.BitmapImage2Bitmap(NewRennovex, 300)
    End Function

    Public Sub SaveBtm(ByVal p As String, path As String)
        Dim gridPngWriter1 As New GridToBmp

        Dim dirMaker As New Ford
        ' The target folder is passed to Ford before writing; the file is named p inside path.
        dirMaker.BulidMoreFord(path)
        gridPngWriter1.RenderVisaulToBitmap(path & "\" & p & ".png ", NewRennovex, 300)

    End Sub
    Private _SetLab As String = ""
    Public Property SetLab As String
        Get
            Return _SetLab
        End Get
        Set(value As String)
            _SetLab = value
            ' The label appears in the footnote text, so the layout is rerun.
            SetTag()
        End Set
    End Property
    Private Sub SetTag()
        '设置顶底部标题
        Dim 底部x = (_Psize.Width - _XyNum.Xnum * _Csize.Width - 20) / 2
        Dim 底部y = (_Psize.Height - _XyNum.Ynum * _Csize.Height - 20) / 2
        ' A narrower side margin than top margin, as in the 30 versus 60 example, selects
        ' horizontal header and footer text in the top and bottom bands. Otherwise the labels go
        ' vertically in the side bands.
        If 底部x < 底部y Then
            HeadTitle.HorizontalAlignment = HorizontalAlignment.Center
            HeadTitle.Margin = New Thickness(0, 底部y / 2, 0, 0)
            HeadTitle.FontFamily = _FontF
            HeadTitle.FontSize = 24
            HeadTitle.Width = HeadTitle.FontSize * 12
            HeadTitle.Height = HeadTitle.FontSize * 1.5
            Footnote.FontFamily = _FontF
            Footnote.FontSize = 18
            Footnote.Width = Footnote.FontSize * 10
            Footnote.Height = Footnote.FontSize * 1.5
            Footnote.HorizontalAlignment = HorizontalAlignment.Left
            ' The bottom margin is the free band minus twice the footnote size, which raises the
            ' footnote into the band below the grid.
            Footnote.Margin = New Thickness(底部x, 0, 0, 底部y - Footnote.FontSize * 2)
            Footnote.Text = "本页字体：" + _SetLab
            Footnote.VerticalAlignment = VerticalAlignment.Bottom
            FootUrl.HorizontalAlignment = HorizontalAlignment.Right
            FootUrl.VerticalAlignment = VerticalAlignment.Bottom
            FootUrl.FontSize = 12
            FootUrl.Margin = New Thickness(0, 0, 底部x, 底部y - Footnote.FontSize * 2)
            Dim rT As RotateTransform = New RotateTransform(0)
            FootUrl.RenderTransform = rT
        Else
            HeadTitle.HorizontalAlignment = HorizontalAlignment.Right
            HeadTitle.Margin = New Thickness(0, 底部y, 底部x / 2 - HeadTitle.FontSize / 2, 0)
            HeadTitle.FontFamily = _FontF
            HeadTitle.FontSize = 30
            HeadTitle.Height = HeadTitle.FontSize * 20
            HeadTitle.Width = HeadTitle.FontSize * 1.2
            Footnote.FontFamily = _FontF
            Footnote.FontSize = 20
            Footnote.Width = Footnote.FontSize * 1.5
            Footnote.Height = Footnote.FontSize * 12
            Footnote.HorizontalAlignment = HorizontalAlignment.Left
            Footnote.Margin = New Thickness(底部x - Me.FontSize * 2, 0, 0, 底部y)
            Footnote.Text = "本页字体" + _SetLab

            FootUrl.Margin = New Thickness(0, 0, 底部x - FootUrl.Width - FootUrl.Height, 底部y + FootUrl.Width)
            ' The footer is rotated 90 degrees to run along the side band; the horizontal branch
            ' resets it to 0 so switching layouts does not leave it turned.
            Dim rT As RotateTransform = New RotateTransform(90)
            FootUrl.RenderTransform = rT

        End If


    End Sub

    Private Sub GridPanel_TargetUpdated(sender As Object, e As DataTransferEventArgs) Handles Me.TargetUpdated

    End Sub
End Class
