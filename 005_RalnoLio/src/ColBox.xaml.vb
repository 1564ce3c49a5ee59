' Shows a text as a column of Pbox cells, one character per cell. setLen grows the cell list Li to
' Len and restyles the visible cells from the current size, font, glyph style and opacity; cells
' past Len are hidden rather than removed. SetCon then places the text into the cells. The
' opacity, Dige, colour and Shiti setters push each change to the existing cells at once through
' PboxSet.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Media

''' <summary>
''' ColBox.xaml 的交互逻辑
''' </summary>
Partial Public Class ColBox


    Public Property Len As Integer = 10 '列包含的单元数量
    Public Property Csize As New Size(60, 60) '每个单元的大小

    Public Property Content As String = "" '列显示的内容
    Public Property Fsize As Double = 48 '"汉字的大小"
    Public Property FontF As New FontFamily("Kaiti")

    Public Property Weiyi As New Thickness(0, 0, 0, 0) '汉字的微移
    Dim _Dop As Integer = 100
	''' <summary>
	''' Dop and Wop are percentages: setLen divides them by 100, so 50 becomes an opacity of 0.5.
	''' </summary>
	Public Property Dop As Integer
		Get
			Return _Dop
		End Get
		Set(value As Integer)
			_Dop = value
			PboxSet.Dop(Li, value)
		End Set
	End Property

    Dim _Wop As Integer = 100
	Public Property Wop As Integer
		Get
			Return _Wop
		End Get
		Set(value As Integer)
			_Wop = value
			PboxSet.Wop(Li, value)
		End Set
	End Property

    Dim Li As New List(Of Pbox)

    Dim _Dige As New PathDige With {.Bsize = Csize}
	Public Property Dige As String
		Get
			Return _Dige.Name
		End Get
		Set(value As String)
			_Dige.Name = value
            ' Bsize is refreshed from the current cell size, because Csize may have changed since
            ' _Dige was created.
            _Dige.Bsize = _Csize
            PboxSet.Dige(Li, _Dige)
		End Set
	End Property

	Public Property HAlignment As HorizontalAlignment = HorizontalAlignment.Center
    Public Sub setLen()
        Dim i = Li.Count
        For t = i To Len - 1
            Dim a = New Pbox With {.IsHitTestVisible = False}
            Main.Children.Add(a)
            Li.Add(a)
        Next
        For t = 0 To Li.Count - 1
            Dim p = Li(t)
            If t < Len Then
                p.Visibility = Windows.Visibility.Visible
                p.BorderThickness = New Thickness(0)
                p.HorizontalAlignment = HAlignment
                Dim d As New XArr
                d = _Dige.Li
                p.Dige = d.Shi
                p.Xuge = d.Xu
                p.Xuge1 = d.Xu1
                p.Width = Csize.Width
                p.Height = Csize.Height
                p.FontFamily = _FontF
                p.Fsize = _Fsize
                p.IsPath = False
                ' Cells are drawn solid whenever the stored StrKongxin has a non-zero KxLine.
                p.ShiTi = Not Me.Kongxinzi.KxLine = 0
                p.Stroke = Me.Kongxinzi.Stoke
                p.Foreground = Me.Kongxinzi.Foreground
                p.DigOpc = _Dop / 100.0
                p.WinOpc = _Wop / 100.0
                p.Weiyi = _Weiyi
            Else
                Li(t).Visibility = Windows.Visibility.Hidden
            End If
        Next
    End Sub

    ''' <summary>
    ''' With a positive id, the whole Content goes into that one cell; otherwise Content is spread
    ''' out one character per cell.
    ''' </summary>
    Public Sub SetCon(Optional ByVal id As Integer = -1)
        If id > 0 Then
            Try
                Li(id).Str = Me.Content
            Catch ex As Exception
                Trace.WriteLine(ex.ToString)

            End Try
        Else
            For l = 0 To Len - 1
                Try
                    ' Mid returns an empty string past the end of Content, so cells beyond the
                    ' text are blanked. An index beyond Li throws, and the guard in the catch
                    ' skips it.
                    Li(l).Str = Mid(Me.Content, l + 1, 1)
                    Li(l).FontFamily = Me.FontF
                    Li(l).Fsize = Me.Fsize
                Catch ex As Exception
                    If l < Li.Count Then Li(l).Str = ""
                End Try
            Next
        End If
    End Sub

    Private Sub ColBox_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded

    End Sub

    ''' <summary>
    ''' Holds the result of the latest Tcolor or Shiti change; setLen copies its stroke, foreground
    ''' and solid flag into each cell.
    ''' </summary>
    Dim Kongxinzi As New StrKongxin
	Public Property Tcolor As Brush
		Get
			Return _Tcolor
		End Get
		Set(value As Brush)
			_Tcolor = value
            Kongxinzi = PboxSet.Foreground(Li, Me.Shiti, value)
        End Set
	End Property
    Dim _Tcolor As Brush = New SolidColorBrush(Color.FromRgb(0, 0, 0))

    Dim _Shiti As Boolean = True
	Public Property Shiti As Boolean
		Get
			Return _Shiti
		End Get
		Set(value As Boolean)
            _Shiti = value
            Kongxinzi = PboxSet.Shiti(Li, value, Tcolor)
		End Set
	End Property

End Class
