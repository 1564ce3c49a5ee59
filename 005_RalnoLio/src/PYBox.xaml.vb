' Shows a content string as a paged grid of Pbox cells. Sty chooses how Con is cut into items: one
' per character or one per space-separated word. Ftyp chooses the layout: with "All" each cell
' holds its own item, otherwise each row repeats one item across its cells. Setting Con splits the
' text, reports the page count through RePage and fills the cells for page PNum, and setting PNum
' refills them. Cs must be set before Di, and Di before XYN, because SetCell sizes new cells from
' Cs and takes their guide values from the XArr that Di loads.
Imports CyvoTo
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media

Partial Public Class PYBox
    ''' <summary>
    ''' Holds the current stroke width, stroke and fill chosen by Shiti and Tcolor; ModiShiti copies
    ''' these onto the cells.
    ''' </summary>
    Private Kongxinzi As New StrKongxin With {.KxLine = 0, .Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))}
    Public Event ReSnum(i As Integer)
    ''' <summary>
    ''' Gives the page count and the one-based current page.
    ''' </summary>
    Public Event RePage(Pc As Integer, Pi As Integer)
    Public Event ReWorkArea(W As Thickness)
    Public Event 返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
    Private _XYN As Size = New Size(1, 1)
    ''' <summary>
    ''' Width is the column count and Height the row count; setting it rebuilds and re-enables the
    ''' cells at once.
    ''' </summary>
    Public Property XYN As Size
        Get
            Return _XYN
        End Get
        Set(value As Size)
            _XYN = value
            SetCell()
        End Set
    End Property
    ''' <summary>
    ''' Items per page: every cell in "All" mode, otherwise one item per row.
    ''' </summary>
    ReadOnly Property Psize() As Integer
        Get
            Select Case Ftyp
                Case "All"
                    Return XYN.Width * XYN.Height
                Case "Left"
                    Return XYN.Height
                Case Else
                    Return XYN.Height
            End Select
        End Get
    End Property
    Private _Cs As Size = New Size(100, 100)
    Public Property Cs() As Size
        Get
            Return _Cs
        End Get
        Set(value As Size)
            _Cs = value
        End Set
    End Property
    Private _Di As String
    ''' <summary>
    ''' Loads the guide set into Xa, using the current Cs as its size, so Cs must already be set.
    ''' </summary>
    Public Property Di() As String
        Get
            Return _Di
        End Get
        Set(value As String)
            _Di = value
            Pd.Bsize = _Cs
            Pd.Name = value
            Xa = Pd.Li
        End Set
    End Property
    Private _Ftyp As String = ""
    Public Property Ftyp() As String
        Get
            Return _Ftyp
        End Get
        Set(value As String)
            _Ftyp = value
        End Set
    End Property
    Private _Sty As String = ""
    Public Property Sty() As String
        Get
            Return _Sty
        End Get
        Set(value As String)
            _Sty = value
        End Set
    End Property
    Private _Con As String = ""
    ''' <summary>
    ''' Sty and Ftyp should be set first, since both SetCon and SetPage read them.
    ''' </summary>
    Public Property Con() As String
        Get
            Return _Con
        End Get
        Set(value As String)
            _Con = value
            SetCon()
            SetPage()
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds P.Li from Con; with a Sty other than "ZiMu" or "CiZu" the list stays empty, which
    ''' still reports one page.
    ''' </summary>
    Private Sub SetCon()
        '分配单页具体内容数组
        P.Li.Clear()
        Dim Ni As String = ""
        Select Case Sty
            Case "ZiMu"
                For i As Integer = 0 To _Con.Length - 1
                    Ni = Mid(_Con, i + 1, 1)
                    P.Li.Add(Ni)
                Next
            Case "CiZu"
                Dim vs As Array
                vs = Split(_Con, " ")
                For i As Integer = 0 To UBound(vs)
                    Ni = vs(i)
                    P.Li.Add(Ni)
                Next
        End Select
        Select Case Ftyp
            Case "All"
                _Snum = XYN.Width * XYN.Height
            Case "Left"
                _Snum = XYN.Height
        End Select
        Dim PP As Integer
        ' Division rounded up; for example, 10 items at 4 per page gives 3
        ' pages. _Snum keeps its last value when Ftyp is neither "All" nor "Left".
        PP = Int((P.Li.Count + _Snum - 1) / _Snum)
        If (PP <= 0) Then PP = 1
        RaiseEvent RePage(PP, _PNum + 1)
    End Sub
    ''' <summary>
    ''' Items per page as last computed by SetCon; it starts at 1 so the page division never divides
    ''' by zero.
    ''' </summary>
    Private _Snum As Integer = 1
    Private P As New OnePage
    ''' <summary>
    ''' Zero-based page index; RePage reports it plus one.
    ''' </summary>
    Private _PNum As Integer = 0
    Public Property PNum() As Integer
        Get
            Return _PNum
        End Get
        Set(value As Integer)
            _PNum = value
            SetPage()
        End Set
    End Property
    ''' <summary>
    ''' Maps each cell to an item: with "Left" and a 3×4 grid on page 1, the start is 4, and cell 7
    ''' gets item 4 + Int(7/3) = 6. An index past the end of P.Li throws, and the catch blanks that
    ''' cell.
    ''' </summary>
    Private Sub SetPage()
        Dim ULp As Integer
        Dim ULx As Integer
        ULp = XYN.Width * XYN.Height
        ULx = XYN.Width
        Select Case Ftyp
            Case "All"
                ULx = 1
                ULp = ULp
            Case "Left"
                ULx = XYN.Width
                ULp = XYN.Height
        End Select
        P.S = _PNum * ULp
        P.E = (_PNum + 1) * ULp - 1
        For i As Integer = 0 To Li.Count - 1
            Try
                Li(i).Str = P.Li(P.S + Int(i / ULx))
            Catch ex As Exception
                Li(i).Str = ""
            End Try
        Next
    End Sub
    Private _FontSize As Double = 40
    Public Property FontSize() As Double
        Get
            Return _FontSize
        End Get
        Set(value As Double)
            _FontSize = value
        End Set
    End Property
    Private _FontF As New FontFamily
    Public Property FontF() As FontFamily
        Get
            Return _FontF
        End Get
        Set(value As FontFamily)
            _FontF = value
            SetFont()
        End Set
    End Property
    ''' <summary>
    ''' Only enabled cells are updated, and setting FontSize alone does not call this, so FontSize
    ''' must be set before FontF or before a direct call.
    ''' </summary>
    Public Sub SetFont()
        Try
            For Each D As Pbox In Li
                If D.Enable Then
                    D.Fsize = _FontSize
                    D.FontFamily = _FontF
                End If
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Private _Shiti As Boolean = True
    Public Property Shiti() As Boolean
        Get
            Return _Shiti
        End Get
        Set(value As Boolean)
            ' Only Kongxinzi changes here: solid text with zero stroke, or a 0.5 outline filled
            ' with white; ModiShiti pushes the change to the cells.
            _Shiti = value
            If value Then
                Kongxinzi.KxLine = 0
                Kongxinzi.Stoke = _Tcolor
                Kongxinzi.Foreground = _Tcolor
            Else
                Kongxinzi.KxLine = 0.5
                Kongxinzi.Stoke = _Tcolor
                Kongxinzi.Foreground = New SolidColorBrush(Color.FromRgb(255, 255, 255))
            End If
        End Set
    End Property
    Private Pd As New PathDige
    Private Xa As New XArr
    Private Li As New List(Of Pbox)
    Public Sub ModiShiti()
        For Each Tb As Pbox In Li
            ' A cell gets True when the stroke width is nonzero, that is, when Shiti was last set
            ' False.
            Tb.ShiTi = Not (Kongxinzi.KxLine = 0)
            Tb.Stroke = Kongxinzi.Stoke
            Tb.Foreground = Kongxinzi.Foreground
        Next
    End Sub
    ''' <summary>
    ''' Grows Li up to index Cnt, then enables the cells from 0 to Cnt. The last loop hides index
    ''' Cnt and any later cell, so cells 0 to Cnt−1 end visible. Cells that start a row get Xa.Shi
    ''' with "Z" appended as their Dige.
    ''' </summary>
    Private Sub SetCell()
        Dim Cnt As Integer = XYN.Width * XYN.Height
        For i As Integer = Li.Count To Cnt
            Dim S As New Pbox
            AddHandler S.PreviewMouseDoubleClick, AddressOf Pbox_PreviewMouseDoubleClick
            S.Id = i
            S.Width = _Cs.Width
            S.Height = _Cs.Height
            S.BorderThickness = New Thickness(0)
            S.Background = 颜色.微透笔刷
            S.Xuge = Xa.Xu
            S.Dige = Xa.Shi
            S.Xuge1 = Xa.Xu1
            Li.Add(S)
            MainGrid.Children.Add(S)
        Next
        For i As Integer = 0 To Cnt
            Li(i).Enable = True
            Li(i).Visibility = Visibility.Visible
            If (i Mod XYN.Width) = 0 Then
                Li(i).Dige = Xa.Shi & "Z"
                Li(i).Xuge = Xa.Xu
                Li(i).Xuge1 = Xa.Xu1
            End If
        Next
        For i As Integer = Cnt To Li.Count - 1
            Li(i).Enable = False
            Li(i).Visibility = Visibility.Hidden
        Next
    End Sub
    Private Sub PYBox_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Me.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
    End Sub
    Public Property BColor() As Brush
        Get
            Return KuB.BorderBrush
        End Get
        Set(value As Brush)
            KuB.BorderBrush = value
            Try
                ' A child that is not a Pbox throws here, and the empty catch leaves the later
                ' children unchanged.
                For Each l As Pbox In MainGrid.Children
                    l.BorderBrush = value
                Next
            Catch ex As Exception
            End Try
        End Set
    End Property
    Private _Tcolor As Brush = New SolidColorBrush(Color.FromRgb(0, 0, 0))
    Public Property Tcolor() As Brush
        Get
            Return _Tcolor
        End Get
        Set(value As Brush)
            _Tcolor = value
            Try
                ' Every cell takes the new stroke; its fill is the new brush when Shiti is True,
                ' and white when it is False.
                For Each Tb As Pbox In Li
                    Tb.Stroke = value
                    If _Shiti Then
                        Tb.Foreground = value
                        Kongxinzi.KxLine = 0
                        Kongxinzi.Stoke = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                        Kongxinzi.Foreground = Tcolor
                    Else
                        Kongxinzi.KxLine = 0.5
                        Kongxinzi.Stoke = Tcolor
                        Kongxinzi.Foreground = New SolidColorBrush(Color.FromRgb(255, 255, 255))
                        Tb.Foreground = New SolidColorBrush(Color.FromRgb(255, 255, 255))
                    End If
                Next
            Catch ex As Exception
            End Try
        End Set
    End Property
    Private _Dop As Integer = 100
    Public Property Dop() As Integer
        Get
            Return _Dop
        End Get
        Set(value As Integer)
            _Dop = value
            ' Percent to opacity: 40 becomes 0.4 for KuB and for each child's DigOpc.
            KuB.Opacity = value / 100
            For Each l As Pbox In MainGrid.Children
                l.DigOpc = value / 100
            Next
        End Set
    End Property
    Private _Wop As Integer = 100
    Public Property Wop() As Integer
        Get
            Return _Wop
        End Get
        Set(value As Integer)
            _Wop = value
            For i As Integer = 0 To Li.Count - 1
                Dim Kb As Pbox = Li(i)
                Select Case Ftyp
                    Case "All"
                        Kb.WinOpc = value / 100
                    Case "Left"
                        ' In "Left" mode the first cell of each row keeps its opacity; any other
                        ' Ftyp changes no cell.
                        If (i Mod (XYN.Width)) <> 0 Then Kb.WinOpc = value / 100
                End Select

            Next
        End Set
    End Property
    Private Sub KuB_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        ' The Thickness carries the box's actual width and height in its Right and Bottom slots.
        RaiseEvent ReWorkArea(New Thickness(0, 0, KuB.ActualWidth, KuB.ActualHeight))
    End Sub

    Private Sub Pbox_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Dim T As Integer = TryCast(sender, Pbox).Id
        ' Gives the global item index, the same mapping as SetPage: with "Left", 3 columns, 4 per
        ' page, page 1 and cell 7, it is 4 + Int(7/3) = 6.
        Dim G As Integer = IIf(Ftyp = "All", PNum * _Snum + T, PNum * _Snum + Int(T / XYN.Width))
        Dim Ts As 模板.事件内容 = New 模板.事件内容
        Ts.编号 = G
        Ts.信息 = Sty
    End Sub
    Public Sub 取消多选()
    End Sub


End Class
