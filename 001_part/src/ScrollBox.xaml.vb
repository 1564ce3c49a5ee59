' Hosts one Template.MainPanel in CtrlBox and passes page settings to it: most properties only
' store a value, and a matching Modi method later copies the stored values onto every child panel
' and asks it to redraw. GetXy turns the page size, orientation, tool, Dige and Shuxie strings
' into a Size from the AppGlobals size table, which becomes both the panel's XYnum and GridCount,
' and GridCount forwards it into AppGlobals.NewP. A DoEvents helper and the panels update
' AppGlobals.IsEveing, and a background polling thread turns that flag into ShowLoading and
' HideLoading events on ReAction. Printing and saving walk the pages by re-rendering the panel for
' each page index through ModiConPrint and capturing its bitmap. On load the control also starts a
' file check whose collected result is posted to AppGlobals.Server.
Imports System.Windows.Controls.Primitives
Imports System.Printing
Imports System.Windows.Markup
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows
Imports System.Windows.Controls
Imports System.Collections.ObjectModel
Imports System.Windows.Threading

''' <summary>
''' Every update method walks CtrlBox.Children cast as Template.MainPanel, so the box is expected to
''' hold only such panels, and AddGp keeps it at one panel at a time.
''' </summary>
Public Class ScrollBox
    ''' <summary>
    ''' Prefix for the name a panel is registered under: AddGp with i = 2 registers the panel as
    ''' "P2".
    ''' </summary>
    Dim ChildrenType As String = "P"
    ''' <summary>
    ''' Last index passed to AddGp, which is 1-based, while the panel's own Pnum is stored one
    ''' lower.
    ''' </summary>
    Dim _pCount As Integer = 0
    ''' <summary>
    ''' EventHandler事件
    ''' </summary>
    Public Event ReAction(ByVal Act As String, ByVal msg As String)
    Public Event ReVip(ByVal Act As String)
    ''' <summary>
    ''' Raised by PrintPanel with "Over" when it finishes.
    ''' </summary>
    Public Event RePrint(ByVal typ As String, ByVal str As String)

    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
    End Sub

#Region "页面属性设置"
    '当前页面设置
    Private _Page As String = "A4" '目前支持A3，A4，后期自定义
    ''' <summary>
    ''' Setting Page changes nothing on screen until ModiPageSize copies it onto the panels; GetXy
    ''' returns the default empty Size for any value other than "A4" or "A3".
    ''' </summary>
    Property Page() As String
        Get
            Return _Page
        End Get
        Set(ByVal value As String)
            _Page = value
        End Set
    End Property
    '方向
    Private _Fx As String = "纵向"
    ''' <summary>
    ''' Backed by _Fx, which GetXy reads to choose between its 纵向 and 横向 branches and which DoPrint
    ''' maps to a Portrait or Landscape print ticket.
    ''' </summary>
    Property Orientation() As String
        Get
            Return _Fx
        End Get
        Set(ByVal value As String)
            _Fx = value
        End Set
    End Property
    '页面类型，练习或展示
    Private _Style As String = ""
    ''' <summary>
    ''' Shadows the WPF Style property, so code holding a ScrollBox reference reaches this string
    ''' while code holding a FrameworkElement reference still reaches the base Style.
    ''' </summary>
    Shadows Property Style() As String
        Get
            Return _Style
        End Get
        Set(ByVal value As String)
            _Style = value
        End Set
    End Property
    ''' <summary>
    ''' Walks Page, then _Fx, _Tool, _Dige and _Shuxie, and returns a Size read from the AppGlobals
    ''' table for that combination. Any _Dige other than "线格" takes the Grid entry, while "线格" goes
    ''' on to pick the X or Y entry by _Shuxie. With the defaults (A4, 硬笔, 回字格) and _Fx set to 横向,
    ''' the result is Size(A4ZyGridSize.Height, A4ZyGridSize.Width). A combination that no branch
    ''' matches falls off the end and returns the default Size, zero by zero.
    ''' </summary>
    Private Function GetXy() As Size
        ' Logs every input that steers the selection, so a zero-size result can be traced back to
        ' the string that matched no branch.
        Trace.WriteLine("_Page=" & _Page & " _Fx=" & _Fx & " _Tool=" & _Tool & " _Dige=" & _Dige & " _Shuxie=" & _Shuxie)
        Select Case _Page
            Case "A4"
                Select Case _Fx
                    Case "纵向"
                        Select Case _Tool
                            Case "硬笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie
                                            Case "纵向书写"
                                                Return New Size(AppGlobals.A4ZyYSize.Width, AppGlobals.A4ZyYSize.Height)
                                            Case "横向书写"
                                                Return New Size(AppGlobals.A4ZyXSize.Width, AppGlobals.A4ZyXSize.Height)
                                        End Select
                                    Case Else
                                        Return New Size(AppGlobals.A4ZyGridSize.Width, AppGlobals.A4ZyGridSize.Height)
                                End Select
                            Case "软笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(AppGlobals.A4ZrXSize.Width, AppGlobals.A4ZrXSize.Height)
                                            Case "纵向书写"
                                                Return New Size(AppGlobals.A4ZrYSize.Width, AppGlobals.A4ZrYSize.Height)
                                        End Select
                                    Case Else
                                        Return New Size(AppGlobals.A4ZrGridSize.Width, AppGlobals.A4ZrGridSize.Height)
                                End Select
                            Case "毛笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(AppGlobals.A4ZmXSize.Width, AppGlobals.A4ZmXSize.Height)
                                            Case "纵向书写"
                                                Return New Size(AppGlobals.A4ZmYSize.Width, AppGlobals.A4ZmYSize.Height)
                                        End Select
                                    Case Else
                                        Return New Size(AppGlobals.A4ZmGridSize.Width, AppGlobals.A4ZmGridSize.Height)
                                End Select
                        End Select
                    ' Landscape reuses the portrait table entries with Width and Height transposed
                    ' instead of reading separate landscape entries.
                    Case "横向"
                        Select Case _Tool
                            Case "硬笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(AppGlobals.A4ZyYSize.Height, AppGlobals.A4ZyYSize.Width)
                                            Case "纵向书写"
                                                Return New Size(AppGlobals.A4ZyXSize.Height, AppGlobals.A4ZyXSize.Width)
                                        End Select
                                    Case Else
                                        Return New Size(AppGlobals.A4ZyGridSize.Height, AppGlobals.A4ZyGridSize.Width)
                                End Select
                            Case "软笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(AppGlobals.A4ZrYSize.Height, AppGlobals.A4ZrYSize.Width)
                                            Case "纵向书写"
                                                Return New Size(AppGlobals.A4ZrXSize.Height, AppGlobals.A4ZrXSize.Width)
                                        End Select
                                    Case Else
                                        Return New Size(AppGlobals.A4ZrGridSize.Height, AppGlobals.A4ZrGridSize.Width)
                                End Select
                            Case "毛笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(AppGlobals.A4ZmXSize.Height, AppGlobals.A4ZmXSize.Width)
                                            Case "纵向书写"
                                                Return New Size(AppGlobals.A4ZmYSize.Height, AppGlobals.A4ZmYSize.Width)
                                        End Select
                                    Case Else
                                        Return New Size(AppGlobals.A4ZmGridSize.Height, AppGlobals.A4ZmGridSize.Width)
                                End Select
                        End Select
                End Select
            ' A3 follows the same nesting; in its 硬笔 and 软笔 线格 cases, one side comes from the X or
            ' Y entry and the other side comes from the Grid entry.
            Case "A3"
                Select Case _Fx
                    Case "纵向"
                        Select Case _Tool
                            Case "硬笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(AppGlobals.A3ZyXSize.Width, AppGlobals.A3ZyGridSize.Height)
                                            Case "纵向书写"
                                                Return New Size(AppGlobals.A3ZyGridSize.Width, AppGlobals.A3ZyYSize.Height)
                                        End Select
                                    Case Else
                                        Return New Size(AppGlobals.A3ZyGridSize.Width, AppGlobals.A3ZyGridSize.Height)
                                End Select
                            Case "软笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(AppGlobals.A3ZrXSize.Width, AppGlobals.A3ZrGridSize.Height)
                                            Case "纵向书写"
                                                Return New Size(AppGlobals.A3ZrGridSize.Width, AppGlobals.A3ZrYSize.Height)
                                        End Select
                                    Case Else
                                        Return New Size(AppGlobals.A3ZrGridSize.Width, AppGlobals.A3ZrGridSize.Height)
                                End Select
                            Case "毛笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(AppGlobals.A3ZmXSize.Width, AppGlobals.A3ZmXSize.Height)
                                            Case "纵向书写"
                                                Return New Size(AppGlobals.A3ZmYSize.Width, AppGlobals.A3ZmYSize.Height)
                                        End Select
                                    Case Else
                                        Return New Size(AppGlobals.A3ZmGridSize.Width, AppGlobals.A3ZmGridSize.Height)
                                End Select
                        End Select
                    Case "横向"
                        Select Case _Tool
                            Case "硬笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(AppGlobals.A3ZyYSize.Height, AppGlobals.A3ZyGridSize.Width)
                                            Case "纵向书写"
                                                Return New Size(AppGlobals.A3ZyGridSize.Height, AppGlobals.A3ZyXSize.Width)
                                        End Select
                                    Case Else
                                        Return New Size(AppGlobals.A3ZyGridSize.Height, AppGlobals.A3ZyGridSize.Width)
                                End Select
                            Case "软笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(AppGlobals.A3ZrYSize.Height, AppGlobals.A3ZrGridSize.Width)
                                            Case "纵向书写"
                                                Return New Size(AppGlobals.A3ZrGridSize.Height, AppGlobals.A3ZrXSize.Width)
                                        End Select
                                    Case Else
                                        Return New Size(AppGlobals.A3ZrGridSize.Height, AppGlobals.A3ZrGridSize.Width)
                                End Select
                            Case "毛笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(AppGlobals.A3ZmXSize.Height, AppGlobals.A3ZmXSize.Width)
                                            Case "纵向书写"
                                                Return New Size(AppGlobals.A3ZmYSize.Height, AppGlobals.A3ZmYSize.Width)
                                        End Select
                                    Case Else
                                        Return New Size(AppGlobals.A3ZmGridSize.Height, AppGlobals.A3ZmGridSize.Width)
                                End Select
                        End Select
                End Select
        End Select

    End Function
    ''' <summary>
    ''' Both GetXy and GetFont branch on "硬笔", "软笔" and "毛笔"; any other value makes GetXy return the
    ''' empty Size and makes GetFont leave the font and sizes unchanged.
    ''' </summary>
    Private _Tool As String = "硬笔"
    Property Tool() As String
        Get
            Return _Tool
        End Get
        Set(ByVal value As String)
            _Tool = value
        End Set
    End Property
    '笔尖大小
    Private _Fsize As Double = 50
    ''' <summary>
    ''' GetFont overwrites this value whenever it runs, so a value set here lasts only until the
    ''' next ModiTool.
    ''' </summary>
    Property Fsize() As Double
        Get
            Return _Fsize
        End Get
        Set(ByVal value As Double)
            _Fsize = value
        End Set
    End Property
    '书体
    Private _Shuti As String = "楷书"
    ''' <summary>
    ''' Selects the font file inside GetFont; an unrecognised value keeps the previous _Font, and
    ''' this text is also what GetFont's error message names.
    ''' </summary>
    Property Shuti() As String
        Get
            Return _Shuti
        End Get
        Set(ByVal value As String)
            _Shuti = value
        End Set
    End Property
    '行列数
    Private _XYNUM As New Size(3, 3)
    Property GridCount() As Size  '行列数
        Get
            Return _XYNUM
        End Get
        Set(ByVal value As Size)
            _XYNUM = value
            ' Mirrors the count into the shared AppGlobals.NewP so that code outside this control
            ' sees the same grid.
            AppGlobals.NewP.XYN = value
            ' Only in "Auto" mode is Snum derived from the grid: a 3 by 4 Size gives Snum 12.
            ' Other modes keep whatever Snum was set elsewhere, and ModiCon and ModiPath then hand
            ' that Snum to the panels.
            If AppGlobals.NewP.Type = "Auto" Then
                AppGlobals.NewP.Snum = AppGlobals.NewP.XYN.Width * AppGlobals.NewP.XYN.Height
                Trace.WriteLine("NewP.Snum =" & AppGlobals.NewP.Snum)
            End If

        End Set
    End Property
    '每个梯形格字体大小
    Private _Csize As New Size(60, 60)
    ''' <summary>
    ''' GetFont overwrites this per tool (60×55, 90×70 or 240×240), and ModiTool pushes it to the
    ''' panels as 单元尺寸.
    ''' </summary>
    Property Csize() As Size
        Get
            Return _Csize
        End Get
        Set(ByVal value As Size)
            _Csize = value
        End Set
    End Property
    '字体
    Private _Font As FontFamily
    ''' <summary>
    ''' Stays Nothing until GetFont loads a font file, so ModiFont run before any ModiTool hands the
    ''' panels Nothing.
    ''' </summary>
    Property Font() As FontFamily
        Get
            Return _Font
        End Get
        Set(ByVal value As FontFamily)
            _Font = value
        End Set
    End Property
    '标配
    Private _Dige As String = "回字格"
    ''' <summary>
    ''' The default "回字格" is not "线格", so GetXy takes the Grid branch until this is set to "线格".
    ''' </summary>
    Property Dige() As String
        Get
            Return _Dige
        End Get
        Set(ByVal value As String)
            _Dige = value
        End Set
    End Property
    '书写
    Private _Shuxie As String = "横向书写"
    ''' <summary>
    ''' GetXy consults this only when Dige is "线格", and the only two values it tests are "横向书写" and
    ''' "纵向书写".
    ''' </summary>
    Property Shuxie() As String
        Get
            Return _Shuxie
        End Get
        Set(ByVal value As String)
            _Shuxie = value
        End Set
    End Property
    '设置行透明度
    Private _Dop As Integer = 100
    Property Dop() As Integer
        Get
            Return _Dop
        End Get
        Set(ByVal value As Integer)
            _Dop = value
        End Set
    End Property
    '设置字透明度
    Private _Wop As Integer = 100
    Property Wop() As Integer
        Get
            Return _Wop
        End Get
        Set(ByVal value As Integer)
            _Wop = value
        End Set
    End Property
    Private _Ziyang As String = "实心"
    ''' <summary>
    ''' ModiZiyang parses this text as a member name of RalnoLio.模板.实心字样, so it must match one of
    ''' that enum's names exactly or the panels are not updated.
    ''' </summary>
    Property PaperFinish() As String
        Get
            Return _Ziyang
        End Get
        Set(ByVal value As String)
            _Ziyang = value
        End Set
    End Property
    '页面内容
    Private _Content As String
    ''' <summary>
    ''' 内容
    ''' </summary>
    Property Content() As String
        Get
            Return _Content
        End Get
        Set(ByVal value As String)
            _Content = value
        End Set
    End Property
    '自定义汉字路径
    Private _Path As List(Of CyvoTo.Hanzi)
    ''' <summary>
    ''' 路径
    ''' </summary>
    Property Path As List(Of CyvoTo.Hanzi)
        Get
            Return _Path
        End Get
        Set(value As List(Of CyvoTo.Hanzi))
            _Path = value
        End Set
    End Property


    'Start页面设置
    Private _Weiyi As New Thickness(0, 0, 0, 0)
    Public Property Weiyi() As Thickness
        Get
            Return _Weiyi
        End Get
        Set(ByVal value As Thickness)
            _Weiyi = value
        End Set
    End Property
    '梯形田格影响面板大小，需要重新计算
    Private _LTG As New Size(0, 0)
    ''' <summary>
    ''' 设置梯形格
    ''' </summary>
    Public Property LTG() As Size
        Get
            Return _LTG
        End Get
        Set(ByVal value As Size)
            _LTG = value
        End Set
    End Property
    '背景
    Private _Bli As New List(Of RalnoLio.Bgpic)
    ''' <summary>
    ''' 设置背景
    ''' </summary>
    Public Property Bli() As List(Of RalnoLio.Bgpic)
        Get
            Return _Bli
        End Get
        Set(ByVal value As List(Of RalnoLio.Bgpic))
            _Bli = value
        End Set
    End Property
    Private _Ptyp As String
    Public Property Ptyp() As String '要显示的笔画类型
        Get
            Return _Ptyp
        End Get
        Set(ByVal value As String)
            _Ptyp = value
        End Set
    End Property
    ''' <summary>
    ''' Timestamp in yyyyMMddHHmmss form that names saved images; SavePanel resets it at the start
    ''' of each save, so btn_RePnum and the all-pages folder use the same name.
    ''' </summary>
    Private NowPath As String = Format(Now, "yyyyMMddHHmmss")
    ''' <summary>
    ''' SavePanel sets this flag and SaveAct before rendering; btn_RePnum writes a bitmap only while
    ''' SaveAct is True and SaveAll is False, which is the single-page save.
    ''' </summary>
    Private SaveAll As Boolean = False
    Private SaveAct As Boolean = False
#End Region

    ''' <summary>
    ''' Replaces whatever CtrlBox holds with panel o, registers it under ChildrenType &amp; i, and
    ''' wires its events. For example, AddGp(o, 1) stores Pnum 0, registers "P1" and sets _pCount to
    ''' 1. Any exception is swallowed, which leaves the box possibly empty and skips the ModiOk
    ''' event.
    ''' </summary>
    Public Sub AddGp(ByVal o As Template.MainPanel, ByVal i As Integer)
        Try
            ' Runs the DoEvents helper, whose ReEv callback becomes AppGlobals.IsEveing, the flag
            ' the polling thread reports as a loading message.
            Dim DoE As New RalnoLio.DoEvents
            AddHandler DoE.ReEv, AddressOf DoE_ReEv
            DoE.DoEvents()

            Dim y As String
            y = ChildrenType & i 'name为P+Integer组成
            ' Clearing comes before unregistering, so the children are removed even when
            ' UnregisterName throws because nothing was registered under y; that exception is
            ' ignored.
            Try
                CtrlBox.Children.Clear()
                CtrlBox.UnregisterName(y)
            Catch ex As Exception

            End Try

            ' Guards against registering the same name twice, which RegisterName would reject.
            If Not TypeOf (CtrlBox.FindName(y)) Is Template.MainPanel Then
                o.Pnum = i - 1
                ' AddHandler attaches again on every call, so passing the same panel a second time
                ' subscribes these handlers twice.
                AddHandler o.ReEve, AddressOf o_ReEve
                AddHandler o.RePr, AddressOf o_RePr
                AddHandler o.RePnum, AddressOf btn_RePnum
                CtrlBox.Children.Add(o)
                Me.CtrlBox.RegisterName(ChildrenType & i, o)
                ' The shared footer is copied once on insertion; later footer changes reach the
                ' panel only through ModFoot.
                o.Footer = AppGlobals.MyFooter
            End If

            _pCount = i
            RaiseEvent ReAction("ModiOk", "") '告诉页面，修改成功这个参数没啥用

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Lets a panel set or clear the busy flag that Tout reports as ShowLoading or HideLoading.
    ''' </summary>
    Private Sub o_ReEve(ByVal s As Boolean)
        AppGlobals.IsEveing = s
    End Sub
    '修改纸张大小
    Public Sub ModiPageSize()
        Try
            ' For each panel, copies page size and orientation, recomputes its grid from GetXy,
            ' and updates GridCount (which in Auto mode also resets NewP.Snum) before the panel
            ' redraws. An exception from any panel ends the loop silently, so later panels keep
            ' their old settings.
            For Each cp As Template.MainPanel In CtrlBox.Children
                If cp IsNot Nothing Then
                    cp.Page = _Page
                    cp.Fx = _Fx
                    cp.XYnum = GetXy()
                    GridCount = GetXy()
                    Trace.WriteLine("XYNUM=" & GridCount.ToString)
                    cp.ModiPage() '修改页面显示
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    '修改页脚
    Public Sub ModFoot()
        Try
            ' Pushes the current AppGlobals.MyFooter to each panel after the footer has changed.
            For Each cp As Template.MainPanel In CtrlBox.Children
                cp.Footer = AppGlobals.MyFooter
            Next
        Catch ex As Exception

        End Try
    End Sub
    '标配
    Public Sub ModiTool()
        Try
            ' GetFont runs first because it resets _Font, _Fsize and _Csize for the current tool
            ' and style, and those are the values the loop then copies to each panel and to
            ' AppGlobals.NewP.
            Call GetFont()
            For Each cp As Template.MainPanel In CtrlBox.Children
                If cp IsNot Nothing Then
                    cp.Tool = _Tool
                    cp.XYnum = GetXy()
                    GridCount = GetXy()
                    cp.单元尺寸 = _Csize
                    cp.字号 = _Fsize
                    cp.字体 = _Font
                    AppGlobals.NewP.Csize = _Csize
                    AppGlobals.NewP.Fsize = _Fsize
                    cp.ModiAll()
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Loads the font file matching _Tool and _Shuti from the Fonts folder under the application
    ''' directory and sets the sizes that go with the tool. 硬笔 uses a 60×55 cell with size 50, or 35
    ''' for 行书; 软笔 uses 90×70 with 70; 毛笔 uses 240×240 with 200. An unmatched _Shuti leaves _Font as
    ''' it was but still applies the tool's sizes, and the chosen font is also written to
    ''' AppGlobals.NewP.Font.
    ''' </summary>
    Public Sub GetFont()
        Try
            Select Case _Tool
                Case "硬笔"
                    Select Case _Shuti
                        Case "楷书"
                            ' Fonts.GetFontFamilies reads the families defined in that font file,
                            ' and (0) takes the first of them.
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\硬楷.TTF")(0)
                            _Fsize = 50
                        Case "行书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\硬行.TTF")(0)
                            _Fsize = 35
                        Case "行楷书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\硬行楷.TTF")(0)
                            _Fsize = 50
                        Case "隶书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\隶书.TTF")(0)
                            _Fsize = 50
                        Case "瘦金"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\瘦金.TTF")(0)
                            _Fsize = 50
                    End Select
                    _Csize = New Size(60, 55)
                Case "软笔"
                    Select Case _Shuti
                        Case "楷书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\软楷.TTF")(0)
                        Case "行书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\软行.TTF")(0)
                        Case "行楷书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\软行楷.TTF")(0)
                        Case "隶书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\隶书.TTF")(0)
                        Case "瘦金"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\瘦金.TTF")(0)
                    End Select
                    '软笔的字大小应该是70,70
                    _Csize = New Size(90, 70)
                    _Fsize = 70
                Case "毛笔"
                    Select Case _Shuti
                        Case "楷书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\毛楷.TTF")(0)
                        Case "行书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\毛行.TTF")(0)
                        Case "行楷书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\毛行楷.TTF")(0)
                        Case "隶书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\隶书.TTF")(0)
                        Case "瘦金"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\瘦金.TTF")(0)
                    End Select
                    _Csize = New Size(240, 240)
                    _Fsize = 200
            End Select
            AppGlobals.NewP.Font = _Font
        Catch ex As Exception
            ' A failure while loading jumps here, which skips the size assignments after it and
            ' the NewP.Font update, then tells the user that the font file for _Shuti is damaged
            ' or missing.
            MsgBox("当前所需字体文件：" & _Shuti & "损坏或不存在，程序目前无法自动修复，请到官网重新下载软件后覆盖，谢谢合作。")
        End Try

    End Sub
    ''' <summary>
    ''' Sends only the current _Font and _Fsize to the panels and does not call GetFont, so it
    ''' reflects whatever the last GetFont call or the Font and Fsize setters left.
    ''' </summary>
    Public Sub ModiFont()
        Try
            Doevent()
            For Each cp As Template.MainPanel In CtrlBox.Children

                If cp IsNot Nothing Then
                    cp.字体 = _Font
                    cp.字号 = _Fsize
                    cp.ModiFont()
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    Public Sub ModiWeiyi()
        Try
            Doevent()
            For Each cp As Template.MainPanel In CtrlBox.Children
                If cp IsNot Nothing Then
                    cp.Weiyi = _Weiyi
                    cp.ModiWeiyi()
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub
    Public Sub ModiLTG()
        Try
            Doevent()
            For Each cp As Template.MainPanel In CtrlBox.Children
                If cp IsNot Nothing Then
                    cp.表格偏移 = New Point(_LTG.Width, _LTG.Height)
                    cp.ModiLTG()
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub
    Public Sub ModiDige()
        Try
            Doevent()
            For Each cp As Template.MainPanel In CtrlBox.Children
                If cp IsNot Nothing Then
                    ' Changing Dige can switch GetXy between the Grid entry and the X or Y
                    ' entries, so the grid is recomputed before the panel redraws.
                    cp.底格 = _Dige
                    cp.XYnum = GetXy()
                    GridCount = GetXy()
                    cp.ModiDige()
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub
    Public Sub ModiShuxie()
        Try
            Doevent()
            For Each cp As Template.MainPanel In CtrlBox.Children
                If cp IsNot Nothing Then
                    ' Shuxie affects GetXy only under "线格", but the grid is recomputed on every
                    ' call so that XYnum and GridCount always match the current settings.
                    cp.书写 = _Shuxie
                    cp.XYnum = GetXy()
                    GridCount = GetXy()
                    cp.ModiShuxie()
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub
    Public Sub ModiZiyang()
        Try
            Doevent()
            For Each cp As Template.MainPanel In CtrlBox.Children
                If cp IsNot Nothing Then
                    ' Enum.Parse is case-sensitive and throws when _Ziyang names no member; the
                    ' catch then ends the loop, and no panel from that point on is updated.
                    cp.字样 = [Enum].Parse(GetType(RalnoLio.模板.实心字样), _Ziyang)
                    cp.ModiShiti()
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Takes the text opacity from the argument v rather than from the stored Wop, and ModiObj
    ''' applies it.
    ''' </summary>
    Public Sub ModiPageWop(v As Integer)
        Try
            Doevent()
            For Each cp As Template.MainPanel In CtrlBox.Children
                If cp IsNot Nothing Then
                    cp.文字透明 = v
                    cp.ModiObj()
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Like ModiPageWop, takes the grid opacity from v rather than from the stored Dop.
    ''' </summary>
    Public Sub ModiPageDop(v As String)
        Try
            Doevent()
            For Each cp As Template.MainPanel In CtrlBox.Children
                If cp IsNot Nothing Then
                    cp.底格透明 = v
                    cp.ModiObj()
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Passes _Content as it stands and calls SetCon, without the empty-text substitution or the
    ''' page index used by the overload below.
    ''' </summary>
    Public Sub ModiCon()
        Try
            Doevent()
            For Each cp As Template.MainPanel In CtrlBox.Children
                If cp IsNot Nothing Then
                    cp.内容 = _Content
                    cp.SetCon()

                End If

            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' p is the page index the panel is asked to show; the panel itself decides how that index maps
    ''' to its content.
    ''' </summary>
    Public Sub ModiCon(ByVal p As Integer) '换页面由Panel自己决定
        Try
            Doevent()
            For Each cp As Template.MainPanel In CtrlBox.Children
                If cp IsNot Nothing Then
                    ' Nothing compares equal to "" in Visual Basic, so both an unset and an empty
                    ' Content become a single space before any panel sees them.
                    If _Content = "" Then Content = " "
                    cp.内容 = _Content
                    ' Snum comes from AppGlobals.NewP, which the GridCount setter fills in Auto
                    ' mode.
                    cp.sNum = AppGlobals.NewP.Snum
                    cp.ModiCon(p)

                End If

            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other update methods it has no Try block, so an exception from a panel reaches
    ''' the caller. It hands each panel the custom Path, NewP.Snum and AppGlobals.PageCount before
    ''' ModiCon(p), and p defaults to 1.
    ''' </summary>
    Public Sub ModiPath(Optional ByVal p As Integer = 1)
        For Each cp As Template.MainPanel In CtrlBox.Children
            If cp IsNot Nothing Then
                If _Content = "" Then Content = " "
                cp.Path = _Path
                cp.sNum = AppGlobals.NewP.Snum
                cp.总页数 = AppGlobals.PageCount
                cp.ModiCon(p)

            End If

        Next
    End Sub
    ''' <summary>
    ''' Renders page index p, which is 0-based because PrintPanel and SavePanel pass id - 1, with
    ''' content, Path, Snum and the total page count all refreshed. Any failure is shown in a
    ''' message box rather than swallowed.
    ''' </summary>
    Public Sub ModiConPrint(ByVal p As Integer) '换页面由Panel自己决定
        Try
            Doevent()
            For Each cp As Template.MainPanel In CtrlBox.Children
                If cp IsNot Nothing Then
                    cp.内容 = _Content
                    cp.Path = _Path
                    cp.sNum = AppGlobals.NewP.Snum
                    cp.总页数 = AppGlobals.PageCount
                    cp.ModiConPrint(p)
                End If

            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Errors are written to the trace output, and panels after the failing one are not updated.
    ''' </summary>
    Public Sub ModiBg()
        Try
            For Each cp As Template.MainPanel In CtrlBox.Children
                If cp IsNot Nothing Then
                    cp.Bli = _Bli
                    cp.ModiBg()
                End If

            Next
        Catch ex As Exception
            Trace.Write(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Only stores the new total page count on each panel; no redraw method is called here.
    ''' </summary>
    Public Sub ModiPcount(ByVal n As Integer)
        Try
            For Each cp As Template.MainPanel In CtrlBox.Children

                If cp IsNot Nothing Then
                    cp.总页数 = n
                End If

            Next
        Catch ex As Exception
            Trace.Write(ex.Message)
        End Try
    End Sub
    Private Sub DoE_ReEv(ByVal b As Boolean)
        AppGlobals.IsEveing = b
    End Sub

    Private Sub ScrollBox_LayoutUpdated(sender As Object, e As EventArgs) Handles Me.LayoutUpdated

    End Sub

    ''' <summary>
    ''' Holds the polling thread once it has started; because this is no longer Nothing, ToutTh does
    ''' not start a second thread on a later Loaded.
    ''' </summary>
    Private _toutThread As System.Threading.Thread

    Private Sub ToutTh()
        Try
            If _toutThread IsNot Nothing Then Return
            Dim thd As New System.Threading.Thread(AddressOf Tout)
            ' A background thread does not keep the process alive, so the endless loop in Tout
            ' ends when the application exits.
            thd.IsBackground = True
            _toutThread = thd
            thd.Start()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Polls AppGlobals.IsEveing once per second, forever. A set flag is cleared and turned into
    ''' ShowLoading, so the message stays until a tick finds the flag still clear; while idle,
    ''' HideLoading is raised every second. Both events are raised on this worker thread, so
    ''' handlers that touch WPF elements must go through the dispatcher.
    ''' </summary>
    Private Sub Tout()
        While True
            If AppGlobals.IsEveing Then
                AppGlobals.IsEveing = False
                RaiseEvent ReAction("ShowLoading", "页面生成中，请等待……")
            Else
                RaiseEvent ReAction("HideLoading", "")
            End If

            System.Threading.Thread.Sleep(1000)
        End While

    End Sub

    ''' <summary>
    ''' Loaded fires each time the control enters a visual tree, and each time it starts another
    ''' file check. The polling thread is started only on the first load.
    ''' </summary>
    Private Sub ScrollBox_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ToutTh()
        Call ModiCheck()
    End Sub

    ''' <summary>
    ''' Configures a CyvoTo.CheckClass with the check file path, AppGlobals.MyElite and the file to
    ''' check (both paths under the application directory) and runs its run method on a new thread,
    ''' so Loaded returns at once. That thread is not marked as background, so it can keep the
    ''' process alive until run returns.
    ''' </summary>
    Private Sub ModiCheck()
        Try
            Dim port As New CyvoTo.CheckClass
            AddHandler port.ReCheck, AddressOf Check_ReCheck
            port.Check = AppDomain.CurrentDomain.BaseDirectory & AppGlobals.CheckF
            port.Elite = AppGlobals.MyElite
            port.File = AppDomain.CurrentDomain.BaseDirectory & AppGlobals.MyCheck
            Dim th1 As New System.Threading.Thread(AddressOf port.run)
            th1.Start()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Every message except "CheckOver" is appended to AppGlobals.CheckStr in square brackets, so
    ''' results "a" then "b" build "[a][b]". "CheckOver" then posts that accumulated string, with
    ''' the action name and AppGlobals.ClientId, to AppGlobals.Server on a separate thread.
    ''' </summary>
    Private Sub Check_ReCheck(re As String)
        If re = "CheckOver" Then
            Dim q As New List(Of KeyValuePair(Of String, String))
            q.Add(New KeyValuePair(Of String, String)("Action", "CheckFile"))
            q.Add(New KeyValuePair(Of String, String)("Cid", AppGlobals.ClientId))
            q.Add(New KeyValuePair(Of String, String)("File", AppGlobals.CheckStr))
            Dim hp As New CyvoTo.HttpPost(AppGlobals.Server, q)
            AddHandler hp.ReGet, AddressOf post_ReGet
            Dim th3 As New System.Threading.Thread(AddressOf hp.Send)
            th3.Start()
        Else
            AppGlobals.CheckStr &= "[" & re & "]"
        End If
    End Sub
    Private Sub post_ReGet(s As String)

    End Sub

    ''' <summary>
    ''' Used by most Modi methods before their loops: runs a fresh DoEvents helper and routes its
    ''' ReEv result into AppGlobals.IsEveing, the flag Tout watches.
    ''' </summary>
    Private Sub Doevent()
        Dim DoE As New RalnoLio.DoEvents
        AddHandler DoE.ReEv, AddressOf DoE_ReEv
        DoE.DoEvents()
    End Sub
#Region "打印部分"
    ''' <summary>
    ''' Signature used to queue DoPrint on the dispatcher together with its dialog and paginator
    ''' arguments.
    ''' </summary>
    Private Delegate Sub DoPrintMethod(pdlg As PrintDialog, paginator As DocumentPaginator)
    ''' <summary>
    ''' id &lt;= 0 prints every page; otherwise only page id, counted from 1, is printed. Each page
    ''' is rendered through ModiConPrint, and its bitmap is captured with SaveMem into
    ''' AppGlobals.BitmapList, which is cleared first so images from an earlier job are not reused.
    ''' For id = 2, only index 1 is rendered and one bitmap is queued.
    ''' </summary>
    Public Sub PrintPanel(id As Integer, ByVal FX As Boolean)

        Dim defaultPrintSize As PageMediaSize
        AppGlobals.BitmapList.Clear()

        ' Reads the default printer's A4 media size; FirstOrDefault yields Nothing when the
        ' printer lists no A4. This runs outside the Try, so a failure to reach the default print
        ' queue throws to the caller.
        Dim MediaCapabilties As ReadOnlyCollection(Of PageMediaSize) = LocalPrintServer.GetDefaultPrintQueue().GetPrintCapabilities().PageMediaSizeCapability
        defaultPrintSize = MediaCapabilties.FirstOrDefault(Function(x) x.PageMediaSizeName = PageMediaSizeName.ISOA4)


        Try

            Dim main As PrintDialog
            If id <= 0 Then
                For Each MainPanel As Template.MainPanel In CtrlBox.Children
                    ' Each panel's own Psize replaces the A4 default, so the last panel in CtrlBox
                    ' decides the page size handed to the preview.
                    defaultPrintSize = New PageMediaSize(MainPanel.Psize.Width, MainPanel.Psize.Height)

                    For i1 As Integer = 0 To AppGlobals.PageCount - 1
                        RaiseEvent ReAction("ShowLoading", "正在生成第" & i1 + 1 & "页")
                        ' ModiConPrint is called twice per page, with a progress message between
                        ' the calls, and the bitmap is captured only after the second call.
                        ModiConPrint(i1)
                        RaiseEvent ReAction("ShowLoading", "正在将第" & i1 + 1 & "页载入打印队列")
                        ModiConPrint(i1)
                        AppGlobals.BitmapList.Add(MainPanel.SaveMem)
                    Next
                Next
            Else
                ModiConPrint(id - 1)
                ModiConPrint(id - 1)

                For Each MainPanel As Template.MainPanel In CtrlBox.Children
                    defaultPrintSize = New PageMediaSize(MainPanel.Psize.Width, MainPanel.Psize.Height)
                    AppGlobals.BitmapList.Add(MainPanel.SaveMem)
                Next

            End If
            ' The dialog appears only after all bitmaps are collected, so cancelling it discards
            ' that rendering work.
            main = New PrintDialog()
            If main.ShowDialog() = True Then
                Dim win As New PrintPreviewWindow("control/allpage.xaml", defaultPrintSize, AppGlobals.BitmapList, New ImageRender())
                Dim doc As FlowDocument = win.LoadDocumentAndRender("control/allpage.xaml", AppGlobals.BitmapList, New ImageRender())
                ' DoPrint is queued at ApplicationIdle priority, so it runs only after pending
                ' layout and rendering work and after this method has returned.
                Me.Dispatcher.BeginInvoke(New DoPrintMethod(AddressOf DoPrint), DispatcherPriority.ApplicationIdle, main, CType(doc, IDocumentPaginatorSource).DocumentPaginator)

            End If
            ' Raised whether the dialog was confirmed or cancelled, and before the queued DoPrint
            ' has run.
            RaiseEvent RePrint("Over", "")

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub DoPrint(ByVal pdlg As PrintDialog, ByVal paginator As DocumentPaginator)
        'Note: The following line will invoke printing directly
        '      without showing a printing dialog.
        '      If it is undesirable, add a button or some other
        '      UI elment to let user click on to trigger this
        '      method
        Select Case _Fx
            ' The ticket orientation follows _Fx; any other value leaves the dialog's orientation
            ' as it was.
            Case "横向"
                pdlg.PrintTicket.PageOrientation = PageOrientation.Landscape
            Case "纵向"
                pdlg.PrintTicket.PageOrientation = PageOrientation.Portrait
        End Select

        pdlg.PrintTicket.PageBorderless = PageBorderless.Unknown


        '直接由xaml实现页面转化
        pdlg.PrintDocument(paginator, "易字帖")

    End Sub

#End Region
    '修改页面
    Private Sub o_RePr(ByVal r As String)
        Select Case r
            Case "Next"
        End Select
    End Sub
    ''' <summary>
    ''' Handles a panel's RePnum event. It writes each panel's bitmap only during a single-page save
    ''' (SaveAct True, SaveAll False), into the 我的字帖 folder under the application directory, named
    ''' from NowPath. At any other time the event changes nothing.
    ''' </summary>
    Private Sub btn_RePnum(id As Integer)

        For Each CB As Template.MainPanel In CtrlBox.Children
            If SaveAct Then
                Dim p1, p2 As String
                p1 = ""
                If SaveAll = False Then
                    p2 = AppDomain.CurrentDomain.BaseDirectory & "我的字帖"
                    CB.SaveBtm(NowPath, p2)
                End If

            End If

        Next

    End Sub
    ''' <summary>
    ''' With id &lt;= 0, every page index from 0 to AppGlobals.PageCount - 1 is rendered and written
    ''' by SaveBtm into a new folder named after NowPath, with page numbers starting at 1. With id
    ''' &gt; 0, only index id - 1 is rendered, and the file is written in btn_RePnum. Afterwards the
    ''' user may open the saved location, page 0 is rendered again, and ReAction "Over" is raised,
    ''' carrying the error message when the save failed.
    ''' </summary>
    Public Sub SavePanel(ByVal id As Integer)
        Try
            ' SaveAct must be True before rendering so that btn_RePnum writes files; it is reset
            ' after the prompt and also in the catch.
            SaveAct = True
            ' A fresh timestamp for each save keeps a later save from reusing an earlier save's
            ' name, unless both start within the same second.
            NowPath = Format(Now, "yyyyMMddHHmmss")
            Dim h As Boolean = False
            Dim pp1, pp2 As String
            If id <= 0 Then
                SaveAll = True
                pp1 = AppDomain.CurrentDomain.BaseDirectory & "\我的字帖\" & NowPath
                ' pp2 points to 1.png inside the new folder, and that path is what
                ' FordOpen.SelectFile receives if the user confirms.
                pp2 = pp1 & "\1.png"

                For Each MainPanel As Template.MainPanel In CtrlBox.Children
                    For i1 As Integer = 0 To AppGlobals.PageCount - 1
                        RaiseEvent ReAction("ShowLoading", "正在生成第" & i1 + 1 & "页")
                        ModiConPrint(i1)
                        RaiseEvent ReAction("ShowLoading", "正在保存第" & i1 + 1 & "页")
                        ModiConPrint(i1)
                        MainPanel.SaveBtm(i1 + 1, pp1)
                    Next
                Next
            Else
                SaveAll = False
                RaiseEvent ReAction("ShowLoading", "正在生成第" & id & "页")
                ModiConPrint(id - 1)
                pp1 = AppDomain.CurrentDomain.BaseDirectory & "我的字帖"
                ' pp2 is built from the same NowPath that btn_RePnum passes to SaveBtm for the
                ' single-page save.
                pp2 = pp1 & "\" & NowPath & ".png"
                RaiseEvent ReAction("ShowLoading", "正在保存第" & id & "页")
                ModiConPrint(id - 1)
            End If

            If MsgBox("字帖已经保存图片路径到：" & pp1 & "。是否打开路径查看？", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                h = True
            Else
                h = False
            End If
            SaveAct = False
            If h Then
                Dim F2 As New CyvoTo.FordOpen
                F2.SelectFile(pp2)
            End If
            ' Page index 0 is rendered again, twice as during saving, so the panel is left showing
            ' the first page after the save.
            ModiConPrint(0)
            ModiConPrint(0)
            RaiseEvent ReAction("Over", "")

        Catch ex2 As Exception
            System.Diagnostics.Trace.WriteLine(ex2.ToString)
            SaveAct = False
            RaiseEvent ReAction("Over", ex2.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the family name stored for the zh-cn language in the font's FamilyNames, or "UnKnow"
    ''' when the font carries no entry for that language.
    ''' </summary>
    Private Function GetFontName(ByVal f As Media.FontFamily) As String
        Dim ld As Media.LanguageSpecificStringDictionary = f.FamilyNames

        If ld.ContainsKey(XmlLanguage.GetLanguage("zh-cn")) Then
            Dim name As String = Nothing
            If ld.TryGetValue(XmlLanguage.GetLanguage("zh-cn"), name) Then
                Return name
            Else
                Return "UnKnow"
            End If
        Else
            Return "UnKnow"
        End If
    End Function


End Class
