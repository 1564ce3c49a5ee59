' Builds a page of character cells, one Cbox per grid slot, and fills each cell with one character
' of Text for the current page. Init discards and rebuilds rows, columns and cells from the size,
' border, font and opacity fields. SetTxt refills only the characters of the existing cells.
' Several setters only store a value, so the change reaches cells through Init (NewInt), SetTxt,
' SetFont, ModiShiti or ModiWeiyi. The grid is first built on Loaded.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class GridBox
    ''' <summary>
    ''' ReEve fires only with True, forwarded from a DoEvents helper, and RePnum reports the page
    ''' after each SetTxt pass.
    ''' </summary>
    Public Event ReEve(b As Boolean)
    Public Event RePnum(b As Integer)
    ''' <summary>
    ''' Page index used as an offset: page n starts after n × columns × rows characters. Setting it
    ''' refills the cell text without rebuilding the grid.
    ''' </summary>
    Dim _Pnum As Integer = 0
    Public Property Pnum As Integer
        Get
            Return _Pnum
        End Get
        Set(n As Integer)
            _Pnum = n
            SetTxt(_Text)
        End Set
    End Property
    ''' <summary>
    ''' Width is the column count and Height the row count, so the default is 12 columns by 16 rows,
    ''' 192 cells per page. Setting it rebuilds the grid at once.
    ''' </summary>
    Dim _XyNum As New System.Windows.Size(12, 16)
    Public Property XyNum As System.Windows.Size
        Get
            Return _XyNum
        End Get
        Set(value As System.Windows.Size)
            _XyNum = value
            Init(MainGrid)
        End Set
    End Property
    Dim DelColNum As Integer = 0
    Dim _Dige As New Dige With {.Border = New Thickness(1, 0, 0, 0), .Hui = Visibility.Visible, .Mi = Visibility.Visible, .Tian = Visibility.Visible}
    Public Property Dige As String
        Get
            Return _Dige.ToString
        End Get
        Set(value As String)
            ' Expects at least seven space-separated numbers: four border widths (left, top,
            ' right, bottom), then flags for the Hui, Mi and Tian lines. Abs(flag − 1) turns 1
            ' into 0 (Visible) and 0 into 1 (Hidden). Fewer items throw on indexing, and the new
            ' values reach cells only at the next Init.
            Dim str0 As Array = Split(value, " ")
            _Dige.Border = New Thickness(str0(0), str0(1), str0(2), str0(3))
            _Dige.Hui = Math.Abs(CInt(str0(4) - 1))
            _Dige.Mi = Math.Abs(CInt(str0(5) - 1))
            _Dige.Tian = Math.Abs(CInt(str0(6) - 1))
        End Set
    End Property
    Dim _Csize As New System.Windows.Size(60, 60)
    ''' <summary>
    ''' Setting the cell size does not rebuild the grid, so it takes effect at the next Init.
    ''' </summary>
    Public Property Csize As Size
        Get
            Return _Csize
        End Get
        Set(value As Size)
            _Csize = value
        End Set
    End Property
    Dim _Text As String
    ''' <summary>
    ''' Setting Text refills the existing cells only and leaves the layout untouched.
    ''' </summary>
    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
            SetTxt(value)
        End Set
    End Property
    Dim _FontF As New System.Windows.Media.FontFamily
    ''' <summary>
    ''' The font family reaches existing cells at once through SetFont, which also applies the
    ''' current FontSize.
    ''' </summary>
    Public Property FontFamily As FontFamily
        Get
            Return _FontF
        End Get
        Set(value As FontFamily)
            _FontF = value
            SetFont()
        End Set
    End Property
    Dim _Weiyi As New Thickness(0, 0, 0, 0)
    Public Property Weiyi As Thickness
        Get
            Return _Weiyi
        End Get
        Set(value As Thickness)
            _Weiyi = value
        End Set
    End Property
    Private Kongxinzi As New StrKongxin
    Dim _Fsize As Double = 60
    ''' <summary>
    ''' Setting FontSize alone leaves existing cells unchanged until SetFont or Init runs.
    ''' </summary>
    Public Property FontSize As Double
        Get
            Return _Fsize
        End Get
        Set(value As Double)
            _Fsize = value
        End Set
    End Property
    Dim _ShuXie As String = "横向书写"
    ''' <summary>
    ''' Only the exact string 横向书写 fills the page row by row. Any other value fills columns from
    ''' right to left, top to bottom within each column.
    ''' </summary>
    Public Property ShuXie As String
        Get
            Return _ShuXie
        End Get
        Set(value As String)
            _ShuXie = value
        End Set
    End Property
    Dim _Shiti As Boolean = True
    Public Property Shiti As Boolean
        Get
            Return _Shiti
        End Get
        Set(value As Boolean)
            _Shiti = value
            ' True means a zero outline with black text, False a 0.5 outline with white text.
            ' Cells pick this up only in ModiShiti or Init.
            If value Then
                Kongxinzi.KxLine = 0
                Kongxinzi.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
            Else
                Kongxinzi.KxLine = 0.5
                Kongxinzi.Foreground = New SolidColorBrush(Color.FromRgb(255, 255, 255))
            End If
        End Set
    End Property
    Dim _Dop As Integer = 100
    ''' <summary>
    ''' Dop is a percentage, so 100 becomes opacity 1.0. It also sets KuB's opacity, and the value
    ''' is applied to existing cells at once.
    ''' </summary>
    Public Property Dop As Integer
        Get
            Return _Dop
        End Get
        Set(value As Integer)
            _Dop = value
            KuB.Opacity = value / 100
            For Each b As Cbox In MainGrid.Children
                b.DigOpc = value / 100
            Next
        End Set
    End Property
    Dim _Wop As Integer = 100
    Public Property Wop As Integer
        Get
            Return _Wop
        End Get
        Set(value As Integer)
            _Wop = value
            For Each b As Cbox In MainGrid.Children
                b.WinOpc = value / 100
            Next
        End Set
    End Property
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        AddHandler Me.Loaded, AddressOf VirtualizingPagerPanelWindowLoaded
    End Sub


    ''' <summary>
    ''' Building on Loaded means the grid exists once the control is in the tree. Setting XyNum
    ''' earlier also triggers a build.
    ''' </summary>
    Private Sub VirtualizingPagerPanelWindowLoaded(sender As Object, e As RoutedEventArgs)
        Init(MainGrid)
    End Sub
    Private Sub InitRows(ByVal rowCount As Integer, ByVal g As Grid)
        For i As Integer = 0 To rowCount - 1
            Dim rd As New RowDefinition()
            ' A default GridLength is Auto, so each row, like each column, sizes to its cell.
            rd.Height = New GridLength()
            g.RowDefinitions.Add(rd)
        Next
    End Sub

    Private Sub InitColumns(ByVal colCount As Integer, ByVal g As Grid)
        For i As Integer = 0 To colCount - 1
            Dim cd As New ColumnDefinition()
            cd.Width = New GridLength()
            g.ColumnDefinitions.Add(cd)
        Next
    End Sub
    Private Sub Init(g As Grid, Optional d As Boolean = False)
        ' Runs the DoEvents helper before rebuilding, with its ReEv routed to DoE_ReEv.
        Dim de As New DoEvents
        AddHandler de.ReEv, AddressOf Me.DoE_ReEv
        de.DoEvents(True)
        g.RowDefinitions.Clear()
        g.ColumnDefinitions.Clear()
        g.Children.Clear()
        InitRows(_XyNum.Height, g)
        InitColumns(_XyNum.Width, g)
        ' Cell width is Csize.Height when the left border is 0, otherwise Csize.Width. Cell height
        ' is Csize.Height when the top border is 0, otherwise Csize.Width. The grid is the cell
        ' size times the counts, so 12 × 16 cells of 60 × 60 make 720 × 960.
        If _Dige.Border.Left = 0 Then '竖
            g.Width = _Csize.Height * _XyNum.Width
        Else
            g.Width = _Csize.Width * _XyNum.Width
        End If
        If _Dige.Border.Top = 0 Then '横
            g.Height = _Csize.Height * _XyNum.Height
        Else
            g.Height = _Csize.Width * _XyNum.Height
        End If


        For i As Integer = 0 To _XyNum.Height - 1
            For j As Integer = 0 To _XyNum.Width - 1
                ' An exception while building a cell is swallowed, and the loop moves on to the
                ' next cell.
                Try

                    Dim cbox As New Cbox
                    Dim G_Thick As Thickness = _Dige.Border
                    ' The first row gets a top edge of 1 and the last row a bottom edge of 1. With
                    ' a single row, Case 0 matches first, so only the top edge is forced. Columns
                    ' get the same treatment for their left and right edges.
                    Select Case i
                        Case 0
                            G_Thick = New Thickness(_Dige.Border.Left, 1, _Dige.Border.Right, _Dige.Border.Bottom)
                        Case CInt(_XyNum.Height - 1)
                            G_Thick = New Thickness(_Dige.Border.Left, _Dige.Border.Top, _Dige.Border.Right, 1)
                        Case Else
                            G_Thick = _Dige.Border
                    End Select
                    Select Case j
                        Case 0
                            G_Thick = New Thickness(1, G_Thick.Top, G_Thick.Right, G_Thick.Bottom)
                        Case CInt(_XyNum.Width - 1)
                            G_Thick = New Thickness(G_Thick.Left, G_Thick.Top, 1, G_Thick.Bottom)
                        Case Else
                            G_Thick = G_Thick
                    End Select
                    If _Dige.Border.Left = 0 Then
                        cbox.Width = _Csize.Height
                    Else
                        cbox.Width = _Csize.Width
                    End If
                    If _Dige.Border.Top = 0 Then
                        cbox.Height = _Csize.Height
                    Else
                        cbox.Height = _Csize.Width
                    End If
                    cbox.FontFamily = _FontF
                    cbox.FontSize = _Fsize
                    cbox.ShiTi = Not (Kongxinzi.KxLine = 0)
                    cbox.Foreground = Kongxinzi.Foreground
                    cbox.BorderThickness = G_Thick
                    ' Hui is half of Csize.Width in both directions, for example 30 × 30 for
                    ' 60-wide cells.
                    cbox.Hui = New Size(_Csize.Width / 2, _Csize.Width / 2)
                    cbox.Hixian = _Dige.Hui
                    cbox.Mixian = _Dige.Mi
                    cbox.Tixian = _Dige.Tian
                    cbox.DigOpc = _Dop / 100
                    cbox.WinOpc = _Wop / 100
                    cbox.FontFamily = _FontF
                    cbox.Weiyi = _Weiyi

                    MainGrid.Children.Add(cbox)
                    Grid.SetColumn(cbox, j)
                    Grid.SetRow(cbox, i)
                    ' Character number, 1-based for Mid. Horizontal: page offset + row × columns +
                    ' column + 1, so on page 1 of a 12 × 16 grid, row 2, column 3 gives 192 + 24 +
                    ' 3 + 1 = 220. Vertical: (columns − column − 1) × rows + row + 1, so on page 0
                    ' the rightmost column holds 1–16.
                    Dim num As Integer = 0
                    If _ShuXie = "横向书写" Then
                        num = _Pnum * _XyNum.Width * _XyNum.Height + Grid.GetRow(cbox) * MainGrid.ColumnDefinitions.Count + Grid.GetColumn(cbox) + 1
                    Else
                        num = _Pnum * _XyNum.Width * _XyNum.Height + (MainGrid.ColumnDefinitions.Count - Grid.GetColumn(cbox) - 1) * MainGrid.RowDefinitions.Count + Grid.GetRow(cbox) + 1

                    End If

                    ' Positions past the end of the text show a blank cell. Len of Nothing is 0,
                    ' so an unset Text blanks every cell.
                    If num > Len(_Text) Then
                        cbox.Str = ""
                    Else
                        cbox.Str = Mid(_Text, num, 1)
                    End If

                Catch ex As Exception
                End Try

            Next
        Next


    End Sub
    ''' <summary>
    ''' Pushes the current outline and foreground to existing cells without rebuilding.
    ''' </summary>
    Public Sub ModiShiti()
        For Each b As Cbox In MainGrid.Children
            b.ShiTi = Not (Kongxinzi.KxLine = 0)
            b.Foreground = Kongxinzi.Foreground
        Next
    End Sub
    ''' <summary>
    ''' The Weiyi setter leaves cells alone, and this applies the stored offset to the existing
    ''' ones.
    ''' </summary>
    Public Sub ModiWeiyi()
        For Each b As Cbox In MainGrid.Children
            b.Weiyi = _Weiyi
        Next
    End Sub
    Public Sub NewInt()
        ' Full rebuild, needed after setting Csize, Dige, FontSize, ShuXie or Shiti, whose setters
        ' do not rebuild.
        Init(MainGrid)
    End Sub
    Private Sub SetFont()
        For Each b As Cbox In MainGrid.Children
            b.FontSize = _Fsize
            b.FontFamily = _FontF
        Next
    End Sub
    ''' <summary>
    ''' Uses the same character formulas as Init but reads the str argument, which may differ from
    ''' Text, then raises RePnum.
    ''' </summary>
    Public Sub SetTxt(str As String)
        Dim i As New DoEvents
        AddHandler i.ReEv, AddressOf Me.DoE_ReEv
        For Each j As Cbox In MainGrid.Children
            Try
                Dim num As Integer = _Pnum * _XyNum.Width * _XyNum.Height
                If _ShuXie = "横向书写" Then
                    num = _Pnum * _XyNum.Width * _XyNum.Height + Grid.GetRow(j) * MainGrid.ColumnDefinitions.Count + Grid.GetColumn(j) + 1
                Else
                    num = _Pnum * _XyNum.Width * _XyNum.Height + (MainGrid.ColumnDefinitions.Count - Grid.GetColumn(j) - 1) * MainGrid.RowDefinitions.Count + Grid.GetRow(j) + 1

                End If
                If num > Len(str) Then
                    j.Str = ""
                Else
                    j.Str = Mid(str, num, 1)
                End If

            Catch ex As Exception
            End Try
        Next
        RaiseEvent RePnum(_Pnum)
    End Sub
    Private Sub DoE_ReEv(b As Boolean)

        ' False results are dropped, and only True is passed on as ReEve.
        If b Then
            RaiseEvent ReEve(b)
        End If
    End Sub
End Class
