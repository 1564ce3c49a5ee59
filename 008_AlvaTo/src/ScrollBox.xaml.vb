' Hosts one Template.MainPanel inside CtrlBox, scaled by ScVY inside Gbox and scrolled by VBox. It
' pushes page settings from 页参 and its own properties into that panel, and relays the panel's
' events to the host. Each Modi method copies values and then calls the panel's matching redraw
' method, and Gbox is kept the same size as the panel. Export and printing are driven by 打印, which
' runs on the thread pool and calls back through 返回任务. Each callback is marshalled to the UI
' thread, where 操作任务 turns pages and collects or writes images. Setting MoP shows a
' mouse-capturing overlay, and a left click inside the page raises 返回指令 with the placement point.
Imports System.Printing
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading
Imports FenmetraControls
Imports Newtonsoft.Json

Public Class ScrollBox
    ''' <summary>
    ''' Shared page-parameter object. GetXy and GetWh write its Psize, the XYNUM setter writes XYN
    ''' and Snum, and GetFont fills Font, Fsize and Csize. Every Modi method reads from it when
    ''' updating the panel.
    ''' </summary>
    Public Property 页参 As New RalnoLio.Page
    ''' <summary>
    ''' Prefix for the panel's registered name. With AddGp(o, 1) the name is "P1", which is the name
    ''' 主面板 looks up.
    ''' </summary>
    Private ChildrenType As String = "P"
    Public Property uInfo As CyvoTo.User
    Public Property 版本 As CyvoTo.软件版本 = Nothing
    Private Chli As New List(Of CyvoTo.Hanzi)
    Private ShowMsg As String = ""
    Private _pCount As Integer = 0
    Public Event ReAction(Act As String, msg As String)
    Public Event 返回指令(指令 As RalnoLio.模板.单元事件, 编号 As RalnoLio.模板.事件内容)
    Public Event ReVip(Act As String)
    Public Event RePrint(typ As String, str As String)
    Public Event Recard(c As CyvoTo.CardLI)
    Public Property Page() As String = "A4"
    Public Property Pnum() As Integer = 1
    Public Property Fx() As String = "纵向"
    Private _Style As String = ""
    Public Property Sty() As String
        Get
            Return _Style
        End Get
        Set(ByVal value As String)
            _Style = value
        End Set
    End Property
    ''' <summary>
    ''' Picks the page's grid size through nested selects on paper (_Page), orientation (_Fx),
    ''' 页参.Tool, then _Dige and 书写. Any _Page other than "A3" takes the A4 branch. A Tool that
    ''' matches no case keeps the A4ZY_Y default. Example: A4, 纵向, 硬笔, 线格, 横向书写 gives
    ''' Size(A4ZY_Y.Width, A4ZY_Y.Height); the same case in 横向 swaps to (A4ZY_Y.Height,
    ''' A4ZY_Y.Width). The result is also stored in 页参.Psize.
    ''' </summary>
    Private Function GetXy() As Size
        Dim s As New Size(A4ZY_Y.Width, A4ZY_Y.Height)
        Select Case _Page
            Case "A3"
                Select Case _Fx
                    Case "纵向"
                        Select Case 页参.Tool
                            Case "硬笔"
                                ' IIf evaluates both branches, so every candidate Size is built
                                ' and then one is chosen. The outer IIf separates 线格 from every
                                ' other _Dige, and the inner IIf selects by writing direction.
                                s = CType(IIf(_Dige = "线格", CType(IIf(书写 = "横向书写", New Size(A3ZY_X.Width, A3ZY_G.Height), New Size(A3ZY_G.Width, A3ZY_Y.Height)), Size), New Size(A3ZY_G.Width, A3ZY_G.Height)), Size)
                            Case "软笔"
                                s = CType(IIf(_Dige = "线格", CType(IIf(书写 = "横向书写", New Size(A3ZR_X.Width, A3ZR_G.Height), New Size(A3ZR_G.Width, A3ZR_Y.Height)), Size), New Size(A3ZR_G.Width, A3ZR_G.Height)), Size)
                            Case "毛笔"
                                s = CType(IIf(_Dige = "线格", CType(IIf(书写 = "横向书写", New Size(A3ZM_X.Width, A3ZM_X.Height), New Size(A3ZM_Y.Width, A3ZM_Y.Height)), Size), New Size(A3ZM_G.Width, A3ZM_G.Height)), Size)
                        End Select
                    Case "横向"
                        Select Case 页参.Tool
                            Case "硬笔"
                                s = CType(IIf(_Dige = "线格", CType(IIf(书写 = "横向书写", New Size(A3ZY_Y.Height, A3ZY_G.Width), New Size(A3ZY_G.Height, A3ZY_X.Width)), Size), New Size(A3ZY_G.Height, A3ZY_G.Width)), Size)
                            Case "软笔"
                                s = CType(IIf(_Dige = "线格", CType(IIf(书写 = "横向书写", New Size(A3ZR_Y.Height, A3ZR_G.Width), New Size(A3ZR_G.Height, A3ZR_X.Width)), Size), New Size(A3ZR_G.Height, A3ZR_G.Width)), Size)
                            Case "毛笔"
                                s = CType(IIf(_Dige = "线格", CType(IIf(书写 = "横向书写", New Size(A3ZM_X.Height, A3ZM_X.Width), New Size(A3ZM_Y.Height, A3ZM_Y.Width)), Size), New Size(A3ZM_G.Height, A3ZM_G.Width)), Size)
                        End Select
                End Select
            Case Else
                Select Case _Fx
                    Case "纵向"
                        Select Case 页参.Tool
                            Case "硬笔"
                                s = CType(IIf(_Dige = "线格", CType(IIf(书写 = "横向书写", New Size(A4ZY_Y.Width, A4ZY_Y.Height), New Size(A4ZY_X.Width, A4ZY_X.Height)), Size), New Size(A4ZY_G.Width, A4ZY_G.Height)), Size)

                            Case "软笔"
                                s = CType(IIf(_Dige = "线格", CType(IIf(书写 = "横向书写", New Size(A4ZR_X.Width, A4ZR_X.Height), New Size(A4ZR_Y.Width, A4ZR_Y.Height)), Size), New Size(A4ZR_G.Width, A4ZR_G.Height)), Size)
                            Case "毛笔"
                                s = CType(IIf(_Dige = "线格", CType(IIf(书写 = "横向书写", New Size(A4ZM_X.Width, A4ZM_X.Height), New Size(A4ZM_Y.Width, A4ZM_Y.Height)), Size), New Size(A4ZM_G.Width, A4ZM_G.Height)), Size)
                        End Select
                    Case "横向"
                        Select Case 页参.Tool
                            Case "硬笔"
                                s = CType(IIf(_Dige = "线格", CType(IIf(书写 = "横向书写", New Size(A4ZY_Y.Height, A4ZY_Y.Width), New Size(A4ZY_X.Height, A4ZY_X.Width)), Size), New Size(A4ZY_G.Height, A4ZY_G.Width)), Size)
                            Case "软笔"
                                s = CType(IIf(_Dige = "线格", CType(IIf(书写 = "横向书写", New Size(A4ZR_Y.Height, A4ZR_Y.Width), New Size(A4ZR_X.Height, A4ZR_X.Width)), Size), New Size(A4ZR_G.Height, A4ZR_G.Width)), Size)
                            Case "毛笔"
                                s = CType(IIf(_Dige = "线格", CType(IIf(书写 = "横向书写", New Size(A4ZM_X.Height, A4ZM_X.Width), New Size(A4ZM_Y.Height, A4ZM_Y.Width)), Size), New Size(A4ZM_G.Height, A4ZM_G.Width)), Size)

                        End Select

                End Select

        End Select

        页参.Psize = s
        Return s
    End Function
    ''' <summary>
    ''' Size for the Drag layout, which depends only on paper and orientation. 纵向 takes the _Y size
    ''' and any other orientation takes the _X size. A _Page that is neither A4 nor A3 keeps the A4
    ''' portrait default.
    ''' </summary>
    Private Function GetWh() As Size
        Dim s As Size = New Size(A4ZY_Y.Width, A4ZY_Y.Height)
        Select Case _Page
            Case "A4"
                Select Case _Fx
                    Case "纵向"
                        s = New Size(A4ZY_Y.Width, A4ZY_Y.Height)
                    Case Else
                        s = New Size(A4ZY_X.Width, A4ZY_X.Height)
                End Select
            Case "A3"
                Select Case _Fx
                    Case "纵向"
                        s = New Size(A3ZY_Y.Width, A3ZY_Y.Height)
                    Case Else
                        s = New Size(A3ZY_X.Width, A3ZY_X.Height)
                End Select
        End Select
        页参.Psize = s
        Return s
    End Function

    Private _XYNUM As Size = New Size(3, 3)
    ''' <summary>
    ''' Setting the grid also mirrors it into 页参.XYN. For Auto and Drag the cell count follows the
    ''' grid, so 3×3 gives 页参.Snum = 9. Rows and any other Ptyp leave Snum unchanged.
    ''' </summary>
    Public Property XYNUM() As Size
        Set(value As Size)
            _XYNUM = value
            页参.XYN = value
            Select Case Ptyp
                Case "Auto", "Drag"
                    页参.Snum = CInt(页参.XYN.Width * 页参.XYN.Height)
                Case "Rows"

            End Select

        End Set
        Get
            Return _XYNUM
        End Get
    End Property
    Public Property Dige() As String = "回字格"

    Public Property 书写() As String = "横向书写"
    Public Property Dop() As Integer = 100
    Public Property Wop() As Integer = 100

    Public Property Ziyang() As String = "实心"
    Public Property Content() As String
    Public Property Path() As List(Of CyvoTo.Hanzi)
    Public Property Weiyi() As Thickness = New Thickness(0, 0, 0, 0)
    ''' <summary>
    ''' Cell count handed to the panel as sNum by ModiConPrint. It is separate from 页参.Snum, which
    ''' the XYNUM setter keeps.
    ''' </summary>
    Public Property Snum() As Integer = 0
    Private _Pdpi As Integer = 200
    ''' <summary>
    ''' A new DPI goes to every panel as soon as it is set. The For Each casts children to
    ''' MainPanel, so any other child type in CtrlBox would throw an InvalidCastException.
    ''' </summary>
    Public Property Pdpi As Integer
        Get
            Return _Pdpi
        End Get
        Set(value As Integer)
            _Pdpi = value
            For Each p As Template.MainPanel In CtrlBox.Children
                p.Pdpi = value
            Next
        End Set
    End Property


    Public Sub New()

        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Gives each panel a fresh, empty 标注 and re-applies it with SetSign(False). 打印输出 calls this
    ''' for 基础版 Auto pages so the title labels fall back to their defaults.
    ''' </summary>
    Private Sub ModiTag()
        Try
            For Each p As Template.MainPanel In CtrlBox.Children
                p.Sign = New RalnoLio.标注
                p.SetSign(False)
            Next
        Catch ex As Exception
            CyvoTo.Tlog.Msg(ex, "ModiTag")
        End Try

    End Sub
    ''' <summary>
    ''' Replaces whatever panel CtrlBox holds with o. The old children are removed and the name is
    ''' unregistered first. UnregisterName throws when the name was never registered, and the empty
    ''' Catch absorbs that on the first call.
    ''' </summary>
    Public Sub AddGp(o As Template.MainPanel, i As Integer)
        Try
            Doevent("新页面加载中……")
            Dim CN As String = ChildrenType & i
            Try
                CtrlBox.Children.Clear()
                CtrlBox.UnregisterName(CN)
            Catch ex As Exception

            End Try
            ' After the unregister, FindName finds nothing under CN, so the new panel is wired up
            ' and added. Its handlers are attached afresh to o on each call.
            If Not TypeOf CtrlBox.FindName(CN) Is Template.MainPanel Then
                Doevent("新页面创建中……")
                ' The panel's index is zero-based, so i = 1 gives Pnum 0.
                o.Pnum = i - 1
                AddHandler o.ReEve, AddressOf o_ReEve
                AddHandler o.RePr, AddressOf o_RePr
                AddHandler o.RePnum, AddressOf btn_RePnum
                AddHandler o.ReAction, AddressOf btn_ReAction
                AddHandler o.返回指令, AddressOf 接收指令
                AddHandler o.返回操作, AddressOf 接收操作
                AddHandler o.RePage, AddressOf O_RePage
                AddHandler o.Recard, AddressOf O_Recard
                AddHandler o.SizeChanged, AddressOf MP_SizeChanged
                CtrlBox.Children.Add(o)
                CtrlBox.RegisterName(ChildrenType & i, o)
                ' Gbox takes the panel's size so the scroll extent matches the page.
                ' MP_SizeChanged keeps the two sizes equal afterwards.
                Gbox.Height = o.Height
                Gbox.Width = o.Width
            End If
            ' "ModiOk" is raised only when nothing above threw; the outer Catch swallows errors
            ' silently.
            RaiseEvent ReAction("ModiOk", "")
        Catch ex As Exception

        End Try

    End Sub


    Private Sub 接收指令(事件 As RalnoLio.模板.单元事件, 内容 As RalnoLio.模板.事件内容)
        ' The page's cell commands go on to the host, which opens the picker that answers them.
        RaiseEvent 返回指令(事件, 内容)
    End Sub

    Public Event 返回操作(指令 As RalnoLio.模板.操作类型, 控件 As RalnoLio.模板.控件)
    Private Sub 接收操作(指令 As RalnoLio.模板.操作类型, 控件 As RalnoLio.模板.控件)
        Trace.WriteLine("指令==================" & 指令.ToString)
        RaiseEvent 返回操作(指令, 控件)
    End Sub
    ''' <summary>
    ''' Editor and picker requests are passed on to the host unchanged. Any other action string is
    ''' treated as a progress message and shown through Doevent.
    ''' </summary>
    Private Sub btn_ReAction(a As Object, s As Object)
        Select Case a
            Case "ShowEditor", "BH_SELECT_SHOW", "LI_INPUT_SHOW", "BS_SELECT_SHOW", "HS_SELECT_SHOW", "CI_SELECT_SHOW", "PY_SELECT_SHOW"
                RaiseEvent ReAction(a, s)
            Case Else
                IsEveing = True
                ShowMsg = s
                Doevent(s)
        End Select
    End Sub
    Private Sub O_Recard(c As CyvoTo.CardLI)
        RaiseEvent Recard(c)
    End Sub
    Private Sub o_ReEve(s As Boolean)
        IsEveing = s
        ShowMsg = "页面生成中，请等待……"
    End Sub
    ''' <summary>
    ''' Pushes paper and orientation to the panel. Auto recomputes the grid with GetXy and Drag with
    ''' GetWh, while Wrap and other layouts keep the current XYNUM. Assigning XYNUM through the
    ''' property also updates 页参.XYN and Snum. After ModiPage the panel may have resized, so Gbox is
    ''' resized to match.
    ''' </summary>
    Public Sub ModiPageSize()
        Try
            For Each p As Template.MainPanel In CtrlBox.Children
                If Not p Is Nothing Then
                    p.Page = _Page
                    p.Fx = _Fx
                    Select Case Ptyp
                        Case "Auto"
                            XYNUM = GetXy()
                            p.XYnum = XYNUM

                        Case "Drag"
                            XYNUM = GetWh()
                            p.XYnum = XYNUM

                        Case "Wrap"
                    End Select

                    p.ModiPage()
                    Gbox.Height = p.Height
                    Gbox.Width = p.Width
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub
    Public Sub 页尺寸()

    End Sub

    ''' <summary>
    ''' Forces a given grid on the panel. 卡组分页 runs before ModiPage so the page is laid out with the
    ''' card groups already split for the new grid.
    ''' </summary>
    Public Sub ModiXySize(xy As Size)
        Try
            For Each p As Template.MainPanel In CtrlBox.Children
                If Not p Is Nothing Then
                    p.XYnum = xy
                    XYNUM = xy
                    p.卡组分页()
                    p.ModiPage()
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The panel takes MyLogo as a whole, and the Sign's logo takes only the picture and the show
    ''' switch. Exceptions are only traced.
    ''' </summary>
    Public Sub ModiLogo()
        Try
            For Each p As Template.MainPanel In CtrlBox.Children
                If Not p Is Nothing Then
                    p.Logo = MyLogo
                    ' The page draws its Sign's logo: it takes the picked picture and switch, keeps its place and size.
                    p.Sign.Logo.Img = MyLogo.Img : p.Sign.Logo.IsShow = MyLogo.IsShow
                    ' LoadSub writes the logo's entry only while it is shown (and shows it then): a logo switched off leaves the page here.
                    If Not MyLogo.IsShow Then p.模组.控件库.FindAll(Function(c) c.类型 = RalnoLio.模板.控件类型.SignImg).ForEach(Sub(c) c.隐藏 = True)
                    p.SetSign()
                End If
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Copies the pen tool, cell size, font size and font from 页参, then redraws everything with
    ''' ModiAll. For Auto layouts the cell and font sizes copied here are the ones GetFont sets for
    ''' the current tool.
    ''' </summary>
    Public Sub ModiTool()
        Try
            Doevent()
            For Each p As Template.MainPanel In CtrlBox.Children
                If Not p Is Nothing Then
                    p.Tool = 页参.Tool
                    ' Only the Auto page takes the pen's grid; fixed layouts keep their own XYN.
                    If Ptyp = "Auto" Then
                        p.XYnum = GetXy()
                        XYNUM = GetXy()
                    End If
                    p.单元尺寸 = 页参.Csize
                    p.字号 = 页参.Fsize
                    p.字体 = 页参.Font
                    p.ModiAll()
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Fills 页参.Font from 页参.Shuti, and styles not listed fall back to 正楷. For Auto layouts it also
    ''' sets the font and cell sizes per tool: 硬笔 gets 50 in 60×60 cells, 软笔 70 in 90×90, and 毛笔 200
    ''' in 240×240. Other tools and other layouts leave the sizes as they are.
    ''' </summary>
    Public Sub GetFont()
        Try
            If JsonConvert.SerializeObject(页参.Font) = "" Then
                Select Case 页参.Shuti
                    Case "楷书"
                        页参.Font = RalnoLio.模板.字体库.正楷
                    Case "行书"
                        页参.Font = RalnoLio.模板.字体库.行书
                    Case "行楷书"
                        页参.Font = RalnoLio.模板.字体库.行楷
                    Case "隶书"
                        页参.Font = RalnoLio.模板.字体库.隶书
                    Case "笔画"
                        页参.Font = RalnoLio.模板.字库.单笔
                    Case Else
                        页参.Font = RalnoLio.模板.字体库.正楷
                End Select
            End If
            If Ptyp = "Auto" Then
                Select Case 页参.Tool

                    Case "硬笔"
                        页参.Fsize = 50.00
                        页参.Csize = New Size(60, 60)
                    Case "软笔"
                        页参.Csize = New Size((90), (90))
                        页参.Fsize = 70.00
                    Case "毛笔"
                        页参.Csize = New Size((240), (240))
                        页参.Fsize = 200.00
                End Select
            End If
        Catch ex As Exception
            CyvoTo.Tlog.Msg(ex, "易字帖")
        End Try
    End Sub
    ''' <summary>
    ''' Pushes font, size, element type, glyph style (converted from 页参.Ziyang) and the cell event
    ''' derived from 元素. When the element is 手写体, 全部手写 runs before ModiFont, so the redraw starts
    ''' from the handwritten state.
    ''' </summary>
    Public Sub ModiFont()
        Try
            Doevent()
            For Each p As Template.MainPanel In CtrlBox.Children
                If Not p Is Nothing Then
                    p.字体 = 页参.Font
                    p.字号 = 页参.Fsize
                    p.元素 = 页参.元素
                    p.字样 = RalnoLio.模板.字样转换(页参.Ziyang)
                    p.事件 = RalnoLio.模板.内容类型转单元事件(页参.元素)
                    CyvoTo.mFont.Name(p.字体)
                    If p.元素 = RalnoLio.模板.内容类型.手写体 Then
                        p.全部手写()
                    End If
                    p.ModiFont()
                End If
            Next
        Catch ex As Exception
            CyvoTo.Tlog.Msg(ex, "易字帖")
        End Try
    End Sub
    ''' <summary>The page's text colour (页参.Tcolor) goes to each panel, which draws its cells again (ModiMain).</summary>
    Public Sub ModiColor()
        Try
            For Each p As Template.MainPanel In CtrlBox.Children
                If Not p Is Nothing Then
                    p.TColor = 页参.Tcolor
                    p.ModiMain()
                End If
            Next
        Catch ex As Exception
            CyvoTo.Tlog.Msg(ex, "易字帖")
        End Try
    End Sub
    ''' <summary>
    ''' Pushes the offset held in _Weiyi and lets the panel redraw only the shifted content.
    ''' </summary>
    Public Sub ModiWeiyi()
        Try
            Doevent()
            For Each p As Template.MainPanel In CtrlBox.Children
                If Not p Is Nothing Then
                    p.Weiyi = _Weiyi
                    p.ModiWeiyi()
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Passes the text position to every panel child; failures are swallowed.
    ''' </summary>
    Public Sub 文字坐标(p As Point)
        Try
            For Each pa As Template.MainPanel In CtrlBox.Children
                pa.文字坐标(p)
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Zooms the view by scaling ScVY by p on both axes. Gbox is resized from the panel's actual
    ''' size so the scrollbars follow the zoom: an 800×1100 panel at p = 0.5 gives Gbox 400×550.
    ''' </summary>
    Public Sub ModiView(p As Double, 坐标 As Point)

        Try
            ScVY.ScaleX = p
            ScVY.ScaleY = p
            Gbox.Height = CtrlBox.ActualHeight * p
            Gbox.Width = CtrlBox.ActualWidth * p
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Copies the table offset 页参.LTG to the panel and redraws only that part.
    ''' </summary>
    Public Sub ModiLTG()
        Try
            Doevent()
            For Each p As Template.MainPanel In CtrlBox.Children
                If Not p Is Nothing Then
                    p.表格偏移 = 页参.LTG
                    p.ModiLTG()
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 强刷 is passed through unchanged to the panel's ModiDige.
    ''' </summary>
    Public Sub ModiDige(Optional 强刷 As Boolean = False)
        Try
            Doevent()
            For Each p As Template.MainPanel In CtrlBox.Children
                If Not p Is Nothing Then
                    p.底格 = _Dige
                    ' Only the Auto page takes the pen's grid, as in ModiTool; fixed layouts keep their own XYN.
                    ' GetXy runs before ModiDige so the panel is redrawn with the grid size for
                    ' the new cell type.
                    If Ptyp = "Auto" Then
                        p.XYnum = GetXy()
                        XYNUM = GetXy()
                    End If
                    p.ModiDige(强刷)
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Pumps pending UI work, then pushes the content text and total page count before the panel
    ''' rebuilds its cells.
    ''' </summary>
    Public Sub SetCon(Optional 提示 As String = "")
        Try
            For Each p As Template.MainPanel In CtrlBox.Children
                If Not p Is Nothing Then
                    Doevent()
                    p.内容 = _Content
                    p.总页数 = Pnum
                    p.SetCon()
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Has no Try, so an exception from the panel reaches the caller.
    ''' </summary>
    Public Sub SetTit(t As List(Of String))
        For Each p As Template.MainPanel In CtrlBox.Children
            If Not p Is Nothing Then
                Doevent()
                p.标题 = t
                p.SetTit()
            End If
        Next
    End Sub
    ''' <summary>
    ''' p is the page index the panel should show. 操作任务 passes 打印's zero-based page number here when
    ''' turning pages.
    ''' </summary>
    Public Sub ModiCon(p As Integer)
        Try
            Trace.WriteLine("ModiCon====" & p)
            For Each pa As Template.MainPanel In CtrlBox.Children
                If Not pa Is Nothing Then
                    pa.总页数 = Pnum

                    pa.ModiCon(p)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Replaces an empty Content with a single space and then shows page p like ModiCon, with p
    ''' defaulting to 1 and without a Try.
    ''' </summary>
    Public Sub ModiPath(Optional p As Integer = 1)
        For Each pa As Template.MainPanel In CtrlBox.Children
            If Not pa Is Nothing Then
                If _Content = "" Then
                    Content = " "
                End If
                pa.总页数 = Pnum

                pa.ModiCon(p)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Like ModiCon, but also hands Snum to the panel before building the print version of page p.
    ''' Errors are shown in a message box instead of being swallowed.
    ''' </summary>
    Public Sub ModiConPrint(p As Integer)
        Try
            Trace.WriteLine("ModiConPrint:::::" & Snum)

            For Each pa As Template.MainPanel In CtrlBox.Children
                If Not pa Is Nothing Then
                    pa.总页数 = Pnum
                    pa.sNum = Snum
                    pa.ModiConPrint(p)
                End If
            Next
        Catch ex As Exception
            MsgBox("ex.Message.ToString===" & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Pumps UI work without the loading notice, then scrolls only when y lies below the visible
    ''' area. With offset 100, viewport 500 and y = 700 it scrolls so y becomes the top; with y =
    ''' 550 nothing moves.
    ''' </summary>
    Public Sub 垂直定位(y As Single)
        DoE.DoEvents(False)
        If VBox.VerticalOffset + VBox.ViewportHeight < y Then
            VBox.ScrollToVerticalOffset(y)
        End If
    End Sub

    ''' <summary>
    ''' Only a True notice from DoE becomes a "ShowLoading" action for the host.
    ''' </summary>
    Private Sub DoE_ReEv(b As Boolean)
        If b Then RaiseEvent ReAction("ShowLoading", "页面生成中，请等待……")
    End Sub
    ''' <summary>
    ''' Loaded can fire more than once when the control re-enters the visual tree. Removing each
    ''' handler before adding it keeps DoE and 打印 from calling back twice. 打印输出 depends on the 返回任务
    ''' handler attached here.
    ''' </summary>
    Private Sub ScrollBox_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        RemoveHandler DoE.ReEv, AddressOf DoE_ReEv
        AddHandler DoE.ReEv, AddressOf DoE_ReEv
        RemoveHandler 打印.返回任务, AddressOf 打印_返回任务
        AddHandler 打印.返回任务, AddressOf 打印_返回任务
    End Sub
    ''' <summary>
    ''' Reads the print timings from the "print" settings section. A conversion failure shows a
    ''' message box and leaves that field, and those read after it, at their previous values.
    ''' </summary>
    Private Sub Getini()
        Try
            Ltime = Int(CyvoTo.Setting.Read("print", "Ltime", ""))
            Stime = Int(CyvoTo.Setting.Read("print", "Stime", ""))
            Rtime = Int(CyvoTo.Setting.Read("print", "Rtime", ""))
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Print and export worker, shared across runs. Its callbacks arrive through 打印_返回任务.
    ''' </summary>
    Private 打印 As New CyvoTo.打印休眠
    ''' <summary>
    ''' Default pause values handed to 打印 as 翻页间隔, 保存间隔 and 重复刷新 until Getini replaces them.
    ''' </summary>
    Private Ltime As Double = 500
    Private Stime As Double = 200
    Private Rtime As Integer = 0
    Private _SaleId As String = ""
    ''' <summary>
    ''' Setting the id starts a check run at once.
    ''' </summary>
    Public Property SaleId As String
        Get
            Return _SaleId
        End Get
        Set(value As String)
            _SaleId = value
            ModiCheck()
        End Set
    End Property
    ''' <summary>
    ''' Configures a CheckClass with paths under the application base directory and runs its Over
    ''' method on a new thread. Results arrive through Check_ReCheck.
    ''' </summary>
    Private Sub ModiCheck()
        Try
            Dim Check As New CyvoTo.CheckClass
            AddHandler Check.ReCheck, AddressOf Check_ReCheck
            Check.Check = AppDomain.CurrentDomain.BaseDirectory & CheckF
            Check.Elite = MyElite
            Check.File = AppDomain.CurrentDomain.BaseDirectory & MyCheck
            Dim t As New Thread(AddressOf Check.Over)
            t.Start()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' "CheckOver" posts Action=CheckFile, Cid and File=SaleId to Para.Server on another thread.
    ''' Any other message is appended in brackets to CheckStr, so "x" adds "[x]".
    ''' </summary>
    Private Sub Check_ReCheck(re As String)
        Try
            If re = "CheckOver" Then
                Dim l As New List(Of KeyValuePair(Of String, String))
                l.Add(New KeyValuePair(Of String, String)("Action", "CheckFile"))
                l.Add(New KeyValuePair(Of String, String)("Cid", Cid))
                l.Add(New KeyValuePair(Of String, String)("File", SaleId))
                Dim hp As New CyvoTo.HttpPost(Para.Server, l)
                AddHandler hp.ReGet, AddressOf post_ReGet
                Dim t As New Thread(AddressOf hp.Send)

                t.Start()
            Else
                CheckStr += "[" & re & "]"
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
    Private Sub post_ReGet(s As String)
    End Sub
    ''' <summary>
    ''' Pumps the UI with DoE.DoEvents(True) and records the message. A True notice from DoE is what
    ''' DoE_ReEv turns into "ShowLoading".
    ''' </summary>
    Private Sub Doevent(Optional s As String = "页面生成中，请等待……")
        DoE.DoEvents(True)
        ShowMsg = s
    End Sub
    Private DoE As New RalnoLio.DoEvents

    Private MPdf As New CyvoTo.FENMETRA_PDF
    Private PDF24 As New CyvoTo.PDF2024
    ''' <summary>
    ''' Page images collected by 存PDF steps for 合成PDF; ILi holds the bitmaps collected by 存内存 steps
    ''' for printing.
    ''' </summary>
    Private MLi As New List(Of CyvoTo.Pimg)
    Private ILi As New List(Of System.Drawing.Bitmap)
    ''' <summary>
    ''' Panel that 操作任务 captures from CtrlBox on each step; it is the panel every save and print
    ''' call uses.
    ''' </summary>
    Private Mp As New Template.MainPanel
    Private NowPath As String = Format(Now, "yyyyMMddHHmmss")
    Private SaveAll As Boolean = False
    Private SaveAct As Boolean = False
    ''' <summary>
    ''' Output folder is the timestamped subfolder of 我的字帖 under the application directory, renewed
    ''' by each 打印输出 run. SelPath is the last file path that SavePic reports.
    ''' </summary>
    Private ThePath As String = System.AppDomain.CurrentDomain.BaseDirectory & "我的字帖\" & NowPath
    Private SelPath As String = ThePath & "\1.png"
    ''' <summary>
    ''' Layout kind. The code compares it with "Auto", "Drag", "Rows", "Wrap" and "Div".
    ''' </summary>
    Public Property Ptyp As String
    ''' <summary>
    ''' Gates export by 版本, then configures 打印 and starts it. 基础版 with Auto shows a warning, resets
    ''' the labels with ModiTag and continues. 基础版 with any other layout always stops, raising 返回指令
    ''' 基础版 only if the user agrees. 家庭版 warns when special cells exist and always stops for Div,
    ''' opening the upgrade dialog on agreement. 专业版 passes straight through.
    ''' </summary>
    Public Sub 打印输出(任务 As CyvoTo.打印休眠.任务类型, 内容 As RalnoLio.模板.事件内容)
        Dim Page As Integer = 内容.编号
        ' Only the DPI of the deserialized 生成打印 is used.
        Dim 模板 = JsonConvert.DeserializeObject(Of RalnoLio.模板.生成打印)(内容.信息)
        Select Case 版本
            Case CyvoTo.软件版本.基础版
                Select Case Ptyp
                    Case "Auto"
                        Msg.Warning("基础版用户授权的客户端，将无法使用修改后的标题标注信息，此信息将自动恢复到默认信息，谢谢合作", 200, Nothing, 12)
                        ModiTag()
                    Case Else

                        If Msg.询问("该模块为高级模板，是作者的辛勤劳动成果，暂不对基础版用户提供，请尊重作者的辛苦劳作，谢谢合作，谢谢体谅。", 200, Nothing, 12) Then
                            RaiseEvent 返回指令(RalnoLio.模板.单元事件.基础版, New RalnoLio.模板.事件内容(0))
                            Exit Sub
                        Else

                            Exit Sub
                        End If

                End Select
            Case CyvoTo.软件版本.家庭版
                If 主面板().特殊格.Count > 0 Then
                    Msg.Warning("家庭版仅支持打印输出常规设置和固定格式,自由排版和特殊单元格设置将无法打印,请知晓", 200, Nothing, 14)
                End If
                Select Case Ptyp
                    Case "Div"

                        If Msg.询问("家庭版暂时不具有自由排版的打印和生成功能，是否升级到专业版", 200, Nothing, 14) Then
                            Dim d As New donate
                            d.Width = 1000
                            d.Height = 600
                            d.Title = "版本介绍"
                            d.版本 = 版本
                            d.Type = donate.类型.升级
                            d.ShowDialog()
                            Exit Sub
                        Else

                            Exit Sub
                        End If
                End Select
            Case CyvoTo.软件版本.专业版
        End Select


        ' Clears the previous run's images and picks a new timestamped folder so outputs of
        ' separate runs never mix.
        MLi.Clear()
        NowPath = Format(Now, "yyyyMMddHHmmss")
        ThePath = System.AppDomain.CurrentDomain.BaseDirectory & "我的字帖\" & NowPath
        ILi.Clear()
        Getini()
        ' Page ≤ 0 means all pages, so 总页 is Pnum − 1 and 页码 is 0: with Pnum 5 that covers 0 to 4.
        ' Page 3 sets both to 2, a single page.
        Trace.WriteLine("Ltime===" & Ltime & "     Stime==" & Stime & "    Ritme===" & Rtime)
        打印.总页 = IIf(Page <= 0, Pnum - 1, Page - 1)
        打印.页码 = IIf(Page <= 0, 0, Page - 1)
        打印.翻页间隔 = Ltime
        打印.保存间隔 = Stime
        打印.重复刷新 = Rtime

        打印.任务 = 任务
        打印.分辨率 = 模板.DPI
        ' Runs on a pool thread. Every step comes back through 返回任务, which the Loaded handler
        ' attached.
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf 打印.运行)
    End Sub

    ''' <summary>
    ''' Signature that BeginInvoke uses to start DoPrint later on the UI thread.
    ''' </summary>
    Private Delegate Sub DoPrintMethod(pdlg As PrintDialog, paginator As DocumentPaginator)
    Public Delegate Sub 打印句柄(P As Integer, D As Integer, R As CyvoTo.打印休眠.操作状态)

    ''' <summary>
    ''' Runs on 打印's thread, so RePrint handlers are called from that thread. Dispatcher.Invoke
    ''' blocks until 操作任务 finishes on the UI thread, so the worker waits for each page step before
    ''' its next pause.
    ''' </summary>
    Private Sub 打印_返回任务(P As Integer, D As Integer, R As CyvoTo.打印休眠.操作状态)
        Dim 句柄 As 打印句柄
        RaiseEvent RePrint("SavePdf", "正在生成第" & P + 1 & "页")
        句柄 = New 打印句柄(AddressOf 操作任务)
        Me.Dispatcher.Invoke(句柄, New Object() {P, D, R})
    End Sub
    ''' <summary>
    ''' The loop leaves Mp as the last panel in CtrlBox and sets its DPI to D. R then selects one
    ''' step: turn to page P, save an image to MLi or ILi, write a file, build the PDF, print, or
    ''' finish. File names are one-based, so P = 0 writes "1.tiff" or "1.png".
    ''' </summary>
    Private Sub 操作任务(P As Integer, D As Integer, R As CyvoTo.打印休眠.操作状态)
        Try
            For Each pa As Template.MainPanel In CtrlBox.Children
                Mp = pa
                Mp.Pdpi = D
            Next
            Select Case R
                Case CyvoTo.打印休眠.操作状态.翻页
                    Dim 提示 As String = "正在进入第" & P + 1 & "页"
                    打印.中断 = True
                    ModiCon(P)
                    RaiseEvent RePrint("SavePdf", 提示)
                    打印.中断 = False
                Case CyvoTo.打印休眠.操作状态.存PDF
                    Dim 提示 As String = "正在生成第" & P + 1 & "页"
                    Dim 图 As iTextSharp.text.Image
                    Dim 页图 As CyvoTo.Pimg
                    RaiseEvent RePrint("SavePdf", 提示)
                    图 = Mp.SavePDF()
                    页图 = New CyvoTo.Pimg(图)
                    MLi.Add(页图)
                Case CyvoTo.打印休眠.操作状态.存内存
                    Dim 提示 As String = "正在生成第" & P + 1 & "页"
                    Dim 位图 As System.Drawing.Bitmap
                    RaiseEvent RePrint("SavePdf", 提示)
                    位图 = Mp.SaveMem()
                    ILi.Add(位图)
                Case CyvoTo.打印休眠.操作状态.存TIFF
                    Dim 提示 As String = "正在生成第" & P + 1 & "页"
                    RaiseEvent RePrint("SavePdf", 提示)
                    SelPath = ThePath & "\" & P + 1 & ".tiff"
                    ' The folder is created before saving because the TIFF is written directly to
                    ' SelPath.
                    Call New CyvoTo.Ford().BulidMoreFord(ThePath)
                    Mp.SaveTIFF().Save(SelPath, System.Drawing.Imaging.ImageFormat.Tiff)
                Case CyvoTo.打印休眠.操作状态.存图片
                    Dim 提示 As String = "正在生成第" & P + 1 & "页"
                    RaiseEvent RePrint("SavePdf", 提示)
                    Mp.SaveMem()
                    ' SelPath is updated so SavePic can name the folder, while SaveBtm writes the
                    ' file itself.
                    SelPath = ThePath & "\" & P + 1 & ".png"
                    Mp.SaveBtm(CStr(P + 1), ThePath)
                Case CyvoTo.打印休眠.操作状态.合成PDF
                    ' The PDF page takes the panel's WPF size, cast to Single, so each image fills
                    ' one page. Clearing 自锁 on the P1 panel ends the run.
                    MPdf.Psize = New iTextSharp.text.Rectangle(CSng(Mp.Width), CSng(Mp.Height))
                    MPdf.Ilist = MLi
                    MPdf.LiToPDF()
                    主面板().自锁 = False
                Case CyvoTo.打印休眠.操作状态.打印
                    Dim 尺寸 As New PageMediaSize(Mp.Width, Mp.Height)
                    PDialog(尺寸, ILi)
                Case CyvoTo.打印休眠.操作状态.完成
                    SavePic()
                    主面板().自锁 = False
            End Select
        Catch ex As Exception
            日志.警告存档(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Only a confirmed print dialog goes further. The preview builds a FlowDocument from the
    ''' bitmaps with PrPage.xaml, and the actual printing is deferred to ApplicationIdle so the UI
    ''' finishes first. "Over" is raised whether or not the user confirmed.
    ''' </summary>
    Private Sub PDialog(psize As PageMediaSize, li As List(Of System.Drawing.Bitmap))
        Try
            Dim pd As New PrintDialog
            Dim doc As FlowDocument
            If pd.ShowDialog() = True Then
                Dim 预览 As New PrintPreviewWindow("/Page/PrPage.xaml", psize, li, New ImageRender)
                doc = 预览.LoadDocumentAndRender("/Page/PrPage.xaml", li, New ImageRender)
                Me.Dispatcher.BeginInvoke(New DoPrintMethod(AddressOf DoPrint), DispatcherPriority.ApplicationIdle, New Object() {pd, CType(doc, IDocumentPaginatorSource).DocumentPaginator})
            End If
            RaiseEvent RePrint("Over", "")
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' 横向 and 纵向 set the ticket orientation; any other _Fx keeps what the dialog chose. The job is
    ''' sent under the given title.
    ''' </summary>
    Private Sub DoPrint(pdlg As PrintDialog, paginator As DocumentPaginator)
        Select Case _Fx
            Case "横向"
                pdlg.PrintTicket.PageOrientation = PageOrientation.Landscape
            Case "纵向"
                pdlg.PrintTicket.PageOrientation = PageOrientation.Portrait
        End Select
        pdlg.PrintTicket.PageBorderless = PageBorderless.Unknown
        pdlg.PrintDocument(paginator, "易字帖")
    End Sub
    Private Sub o_RePr(r As String)
        Select Case r
            Case "Next"
        End Select
    End Sub
    ''' <summary>
    ''' Saves the panel as an image named by the run timestamp, but only while SaveAct is set and
    ''' SaveAll is not.
    ''' </summary>
    Private Sub btn_RePnum(id As Integer)
        For Each pa As Template.MainPanel In CtrlBox.Children
            If SaveAct Then
                Dim 路径 As String = ""
                If Not SaveAll Then
                    路径 = System.AppDomain.CurrentDomain.BaseDirectory & "我的字帖"
                    pa.SaveBtm(NowPath, 路径)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Asks whether to open the saved path and opens SelPath on OK. In every case it clears SaveAct
    ''' and raises "Over" for the host.
    ''' </summary>
    Private Sub SavePic()
        Dim 打开 As Boolean = False
        If MsgBox("字帖已经保存图片路径到：" & SelPath & "。是否打开路径查看？", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            打开 = True
        Else
            打开 = False
        End If
        SaveAct = False
        If 打开 Then
            Dim fo As New CyvoTo.FordOpen
            fo.SelectFile(SelPath)
        End If
        RaiseEvent RePrint("Over", "")
    End Sub

    Public Event RePage(n As Integer, i As Integer)

    ''' <summary>
    ''' Untyped parameters are late-bound and passed on unchanged.
    ''' </summary>
    Private Sub O_RePage(n, i)
        RaiseEvent RePage(n, i)
    End Sub
    ''' <summary>
    ''' Forwards the save to each panel with the same path, suffix type and template flag.
    ''' </summary>
    Public Sub saveMade(p As String, Optional t As CyvoTo.文件.后缀类型 = CyvoTo.文件.后缀类型.模板, Optional 模板 As Boolean = True)
        Try

            For Each pa As Template.MainPanel In CtrlBox.Children
                If Not pa Is Nothing Then
                    pa.SaveMade(p, t, 模板)
                End If
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
            Trace.Write(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps Gbox equal to the panel whenever the panel resizes itself; sender is accessed
    ''' late-bound.
    ''' </summary>
    Private Sub MP_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        Try
            Gbox.Height = sender.Height
            Gbox.Width = sender.Width
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Finds the panel registered as "P1", that is, the one added by AddGp with i = 1. With any
    ''' other index it returns Nothing.
    ''' </summary>
    Private Function 主面板() As Template.MainPanel

        Return TryCast(Me.FindName("P1"), Template.MainPanel)
    End Function

    Private _Mop As New RalnoLio.模件
    Public Property MoP As RalnoLio.模件
        Get
            Return _Mop
        End Get
        Set(value As RalnoLio.模件)
            _Mop = value
            ' The picked component's image becomes the preview that follows the pointer.
            MoPic.Source = value.资源
            ' 0 is Visible. The transparent MoBox then covers the view and captures mouse input
            ' while a component is being placed; a cancelled pick (no 数据) leaves it Collapsed (2).
            MoBox.Visibility = IIf(value.数据 = "", 2, 0)
        End Set
    End Property

    ''' <summary>
    ''' Moves the preview with the pointer, in ScrollBox coordinates.
    ''' </summary>
    Private Sub MoBox_MouseMove(sender As Object, e As MouseEventArgs)
        Canvas.SetTop(MoPbox, e.GetPosition(Me).Y)
        Canvas.SetLeft(MoPbox, e.GetPosition(Me).X)
    End Sub

    ''' <summary>
    ''' The overlay always spans the whole control so it can catch every click while a component is
    ''' being placed.
    ''' </summary>
    Private Sub ScrollBox_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        MoBox.Width = e.NewSize.Width
        MoBox.Height = e.NewSize.Height

    End Sub

    ''' <summary>
    ''' RightButton is a MouseButtonState, and Pressed converts to True. A left click is converted
    ''' into Gbox coordinates and shifted 20 up and left. Example: click (300, 200) with Gbox at
    ''' (100, 50) and offset 0 gives (180, 130). The point is stored in MoP either way, but the
    ''' event is raised only when it lies more than 0 and at least 40 inside Gbox's right and bottom
    ''' edges.
    ''' </summary>
    Private Sub MoBox_MouseDown(sender As Object, e As MouseButtonEventArgs)
        If e.RightButton Then
            ' Right click cancels placement.
            MoBox.Visibility = Visibility.Collapsed
            MoPic.Source = Nothing
        Else

            Dim p As New Point(0, 0)
            Dim clickPos As Point = e.GetPosition(Me)
            Dim w As New Point(0, VBox.VerticalOffset)
            Dim tran As Point = Gbox.TransformToVisual(VBox).Transform(w)
            p.X = clickPos.X - tran.X - 20
            p.Y = clickPos.Y - tran.Y - 20 + VBox.VerticalOffset
            MoP.坐标 = p
            If p.X > 0 And p.Y > 0 And p.X < Gbox.ActualWidth - 40 And p.Y < Gbox.ActualHeight - 40 Then
                Dim pp As New RalnoLio.模板.事件内容
                pp.编号 = 0
                pp.信息 = JsonConvert.SerializeObject(MoP)
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.模件, pp)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The overlay captures the wheel, so VBox is scrolled by hand: 10 units per event, down for
    ''' negative Delta, whatever its size.
    ''' </summary>
    Private Sub MoBox_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        If e.Delta < 0 Then
            VBox.ScrollToVerticalOffset(VBox.VerticalOffset + 10)
        Else
            VBox.ScrollToVerticalOffset(VBox.VerticalOffset - 10)
        End If
    End Sub
    ''' <summary>
    ''' Same result as a right click on the overlay: it is collapsed and the preview image is
    ''' dropped.
    ''' </summary>
    Public Sub 隐藏Mobox()
        MoBox.Visibility = Visibility.Collapsed
        MoPic.Source = Nothing
    End Sub
End Class
