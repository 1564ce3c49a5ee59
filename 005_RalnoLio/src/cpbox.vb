' Provides a WPF card control with an upper box and a lower box, filled from a Card value and laid
' out from named grid templates. The Type string and the Lock flag decide which box each property
' setter touches. Those setters apply only at the moment they run, so Type and Lock should be set
' before Val, Line, Stroke and Foreground. On resize, the upper box gets one third of the height
' and the lower box two thirds, and each rebuilds its grid paths from PathDige. A click on the
' upper box moves the stored Card on and raises ReHy.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports CyvoTo
Imports System.Windows.Controls
Public Class CpBox
    Delegate Sub HanziHandler(h As Card)

    Property Id As Integer = 0

    ''' <summary>
    ''' The default of 1 reaches Bord only once the Border property is assigned.
    ''' </summary>
    Private _Border As Thickness = New Thickness(1)

    ''' <summary>
    ''' 外边框
    ''' </summary>
    ''' <returns></returns>
    Property Border As Thickness
    Get
        Return _Border
    End Get
    Set(value As Thickness)
            _Border = value
            Bord.BorderThickness = value
    End Set
    End Property


    ''' <summary>
    ''' This is the grid template name for the upper box; it is read on each SizeChanged, so
    ''' changing it takes effect at the next resize.
    ''' </summary>
    Public Property TopDige As String = "DL_两线三_Ge"

    Private _Dige As String = "田字格"

    Public Property Dige As String
    Get
        Return _Dige
    End Get
    Set(value As String)
        _Dige = value
        ' SetBot rebuilds the lower grid from the current Width and Height.
        SetBot()
    End Set
    End Property

    ''' <summary>
    ''' 是否被控制，常用于在面板上有多个选字（像试题单一样，所以设成Lock）
    ''' </summary>
    ''' <returns></returns>
    Public Property Lock As Boolean = False

    Private _Line As Double = 0.1

    Private Hz As New Card

    Public Property Val As Card
    Set(value As Card)
            Hz = value
        ' For the listed type codes, the upper text is refreshed only when Lock is true; any other
        ' type always refreshes it. The lower box always shows the character.
        Select Case Type
            Case "1H", "1K", "2H", "2K", "1HK", "2HK", "1BH"
                If Lock = True Then
                    TopBox.Str = Hz.读音
                End If
            Case Else
                TopBox.Str = Hz.读音
        End Select
        BotBox.Str = Hz.汉字
    End Set
    Get
        Return Hz
    End Get
    End Property

    Public Property Line As Double
    Set(value As Double)
            _Line = value
        ' For the listed codes, the upper KLine is forced to 0 and the bottom is left alone, so
        ' the stored value only comes back through the getter.
        Select Case Type
            Case "Han"
                BotBox.KLine = value
            Case "1H", "1K", "2H", "2K", "1HK", "2HK", "1BH"
                TopBox.KLine = 0
            Case Else
                TopBox.KLine = value
        End Select
    End Set

    Get
        Return _Line
    End Get
    End Property

    Private _Stroke As New SolidColorBrush(Color.FromRgb(0, 0, 0))
    Property Stroke As SolidColorBrush
    Set(value As SolidColorBrush)
            _Stroke = value
        Select Case Type
            Case "Han"
                BotBox.Stroke = value
                TopBox.Foreground = value
            Case "1H", "1K", "2H", "2K", "1HK", "2HK", "1BH"
                TopBox.Stroke = value
                ' Under Lock, the lower stroke is pinned to black whatever value is passed.
                If Lock = True Then
                    BotBox.Stroke = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                Else
                    BotBox.Stroke = value
                End If
            Case Else
                TopBox.Stroke = value
                BotBox.Foreground = value
        End Select
    End Set
    Get
        Return _Stroke
    End Get
    End Property

    ''' <summary>
    ''' This starts as Nothing until the setter runs.
    ''' </summary>
    Private _Foreground As SolidColorBrush
    Public Property Foreground As SolidColorBrush
    Set(value As SolidColorBrush)
            _Foreground = value
        ' "Han" colours only the lower box, and other unlisted types only the upper box. The
        ' listed codes with Lock force both boxes to black and ignore the value.
        Select Case Type
            Case "Han"
                BotBox.Foreground = value
            Case "1H", "1K", "2H", "2K", "1HK", "2HK", "1BH"
                If Lock = True Then
                    TopBox.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                    BotBox.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
                Else
                    BotBox.Foreground = value
                End If
            Case Else
                TopBox.Foreground = value
        End Select
    End Set
    Get
        Return _Foreground
    End Get
    End Property

    Private _Bcolor As SolidColorBrush
    Public Property Bcolor As SolidColorBrush
    Set(value As SolidColorBrush)
            _Bcolor = value
            TopBox.BorderBrush = value
            Bord.BorderBrush = value
            BotBox.BorderBrush = value
    End Set
    Get
        Return _Bcolor
    End Get
    End Property

    Private _Con As String = ""
    Public Property Con As String
    Set(value As String)
            _Con = value
            ' This discards the current Card, so a later click on the upper box steps through a
            ' fresh Card rather than the old one.
            Hz = New Card
            BotBox.Str = value
    End Set
    Get
        Return _Con
    End Get
    End Property
    Public Property Type As String = "Han"

    Private _Wop As Double = 100
    Public Property Wop As Double
    Set(value As Double)
            _Wop = value
        ' The listed codes route here exactly like "Han"; only unlisted types set the upper box.
        Select Case Type
            Case "Han"
                BotBox.WinOpc = value
            Case "1H", "1K", "2H", "2K", "1HK", "2HK", "1BH"
                BotBox.WinOpc = value
            Case Else
                TopBox.WinOpc = value
        End Select
    End Set
    Get
        Return _Wop
    End Get
    End Property

    Private _Dop As Double = 100
    Public Property Dop As Double
    Set(value As Double)
            _Dop = value
            ' The same value drives the border opacity and the grid opacity of both boxes.
            Bord.Opacity = value
            BotBox.DigOpc = value
            TopBox.DigOpc = value
    End Set
    Get
        Return _Dop
    End Get
    End Property


    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Try
            ' If the font lookup throws, the upper box falls back to this control's own font.
            TopBox.FontFamily = 模板.字库.拼音
        Catch ex As Exception
            TopBox.FontFamily = Me.FontFamily
        End Try

    End Sub
    ''' <summary>
    ''' When false, SetBot sets the lower border to zero each time it runs.
    ''' </summary>
    Property MLine As Boolean = True
    Private Pid As Integer = 0

    Private Sub CpBox_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        Try
            ' Example: with Width 100 and Height 150, the upper row is 50 high and its template is
            ' built at 100×50, while SetBot builds the lower one at 100×100.
            Me.Tbox.Height = New GridLength(Me.Height / 3)
            Dim x As New PathDige(New Size(Me.Width, Me.Height / 3))
            x.Name = TopDige
            Dim kk As XArr = x.Li()
            TopBox.Dige = kk.Shi
            TopBox.Xuge = kk.Xu
            TopBox.Xuge1 = kk.Xu1
            SetBot()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetBot()
        If MLine = False Then
            BotBox.BorderThickness = New Thickness(0)
        End If
        Dim x As New PathDige(New Size(Me.Width, Me.Height / 3 * 2))
        x.Name = _Dige
        Dim kk As XArr = x.Li()
        BotBox.Dige = kk.Shi
        BotBox.Xuge = kk.Xu
        BotBox.Xuge1 = kk.Xu1

    End Sub


    ''' <summary>
    ''' 重新选择汉字事件
    ''' </summary>
    ''' <param name="h"></param>
    Delegate Sub ReHyEventHandler(ByVal h As Card)
    Public Event ReHy As ReHyEventHandler

    Private Sub CpBox_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Tfsize's initializer runs before any size is set, so it is normally NaN. Here it is
        ' derived instead: Height 150 and Width 100 give (150−100)×4/5 = 40.
        If Double.IsNaN(Tfsize) Then
            Tfsize = (Me.Height - Me.Width) * 4 / 5
        End If
        TopBox.Fsize = Tfsize
    End Sub

    ''' <summary>
    ''' This sets the font size of this control and of the lower box only; the upper box uses
    ''' Tfsize.
    ''' </summary>
    Public Property Fsize As Double
    Get
        Return Me.FontSize
    End Get
    Set(ByVal value As Double)
            Me.FontSize = value
            BotBox.Fsize = value
    End Set
    End Property

    Public Property Font As FontFamily
    Get
        Return Me.FontFamily
    End Get
    Set(ByVal value As FontFamily)
            Me.FontFamily = value
            BotBox.FontFamily = value
    End Set
    End Property
    Public Property Tfsize As Double = (Me.Height - Me.Width) * 4 / 5

    ''' <summary>
    ''' 将所有的声调（描改）隐藏
    ''' </summary>
    Public Sub AllShiti()
        TopBox.KLine = 0
        BotBox.KLine = 0
    End Sub

    Public Sub ModiXY(ByVal p As Point)
        BotBox.X = p.X
        BotBox.Y = p.Y
    End Sub

    Private Sub TopBox_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        ' Next advances the shared Card in place, and ReHy hands that same object to listeners.
        TopBox.Str = Hz.Next()
        RaiseEvent ReHy(Hz)
    End Sub

End Class
