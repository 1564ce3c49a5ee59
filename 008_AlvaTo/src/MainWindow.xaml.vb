Imports System.Windows.Media
Imports CyvoTo
Imports RalnoLio
Imports RalnoLio.模板

''' <summary>
''' The main window. A template from a gallery (InPage, Index) becomes the page in the page view
''' (ScrollBox); the page toolbar, the option strips and the title-bar buttons open the windows
''' that answer their commands. The windows are made once and hidden, never closed.
''' </summary>
Public Class MainWindow
    Inherits MoluControls.WindowBase

    Private WithEvents 接口 As New Api With {.Cid = Comm.Cid}
    Private WithEvents 代理 As New Proxy
    Private WithEvents 导出 As New Shengcheng
    Private WithEvents 字体 As New FontsLib
    Private WithEvents 对齐 As New Align
    Private WithEvents 取色 As New Cpick
    Private WithEvents 手选 As New 手写字选择器
    Private WithEvents 背景 As New BgPic
    Private WithEvents 标注 As New sign
    Private 页 As New RalnoLio.Page
    Private 当前 As Integer = 1
    Private 过期 As Boolean = False

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The start's checks: user id, expiry and, through the agent id, the file check.
        接口.GetUid()
        接口.GetLock()
        代理.Id()
        If Para.StarPath <> "" Then Gallery.打开模板(Para.StarPath)
    End Sub

    Private Sub 接口_ReUid(U As User) Handles 接口.ReUid
        Dispatcher.Invoke(Sub()
                              Box.uInfo = U
                              ' Once the expiry check has failed, only the base edition applies.
                              Box.版本 = If(过期, 软件版本.基础版, U.Vtype)
                              导出.版本 = Box.版本
                              ' A newer version on the server starts the updater, and this program ends.
                              If U.MyVer > Para.MyVer AndAlso IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & Para.Upexe) Then
                                  Process.Start(AppDomain.CurrentDomain.BaseDirectory & Para.Upexe)
                                  Application.Current.Shutdown()
                              End If
                          End Sub)
    End Sub

    ''' <summary>An expired licence falls back to the base edition for the rest of the run.</summary>
    Private Sub 接口_ReLock(R As Boolean) Handles 接口.ReLock
        If R Then Return
        过期 = True
        Dispatcher.Invoke(Sub()
                              Box.版本 = 软件版本.基础版
                              导出.版本 = 软件版本.基础版
                              Tip.Text = "授权已过期"
                          End Sub)
    End Sub

    Private Sub 代理_ReProXY(s As String) Handles 代理.ReProXY
        Dispatcher.Invoke(Sub() Box.SaleId = s)
    End Sub

    ''' <summary>Builds the page view from a template and shows its first sheet.</summary>
    Private Sub 新页(P As RalnoLio.Page)
        If P Is Nothing OrElse P.Snum <= 0 Then
            FenmetraControls.Msg.Warning("当前模板出现未知错误，请重新选择")
            Return
        End If
        页 = P
        Galleries.Visibility = Visibility.Collapsed
        PageBar.新建 = "新建"
        Box.页参 = P
        Box.Ptyp = IIf(P.Type = "", "Auto", P.Type)
        Box.Page = P.Paper
        Box.Fx = P.Pfx
        Box.Dige = P.Dige
        Box.Snum = P.Snum
        Box.Content = IIf(P.Content = "", " ", P.Content)
        Dim M As New Template.MainPanel With {.Sty = P.Style, .Page = P.Paper, .Fx = P.Pfx, .Ptype = Box.Ptyp, .Otype = P.Ftyp,
            .XYnum = P.XYN, .底格 = P.Dige, .书写 = P.Shuxie, .字体 = P.Font, .字号 = P.Fsize, .单元尺寸 = P.Csize,
            .Tool = P.Tool, .sNum = P.Snum, .分页 = P.Fenye, .内容 = Box.Content,
            .模组 = P.模组, .Sign = P.Sign, .表格偏移 = P.LTG, .Weiyi = P.Padding, .字样 = RalnoLio.模板.字样转换(P.Ziyang),
            .外行 = P.外行, .外列 = P.外列, .内行 = P.内行, .内列 = P.内列, .行距 = P.行距, .组距 = P.Zuju, .间距 = P.JianJu,
            .框距 = P.KuangJu, .外框 = P.外框, .内框 = P.内框, .补位 = P.补位, .长度 = P.长度, .重复 = P.重复, .元素 = P.元素,
            .事件 = P.事件, .TeShuGe = P.TeShuGe, .ChuanTou = P.ChuanTou, .ChaiBI = P.ChaiBi, .字条 = P.生字条, .矢量 = P.矢量区,
            .菜单 = P.菜单, .Bli = P.Pic, .TColor = P.Tcolor, .文字透明 = P.Wop, .底格透明 = P.Dop, .边框透明 = P.Gop,
            .名称 = P.名称, .Pdpi = Box.Pdpi, .可调 = "-1"}
        Box.AddGp(M, 1)
        M.ModiAll()
        M.ModiBg()
        M.Footer = Comm.MyFooter
        ' The alignment window starts from the panel's grid and text offsets.
        对齐.DFXY_GRID = M.表格偏移
        对齐.DFXY_TXT = New Point(M.Weiyi.Left, M.Weiyi.Top)
        当前 = 1
        重计页数()
        PageBar.当前页 = 当前
        Page_Set.默认 = P.Paper
        Fx_Set.默认 = P.Pfx
        Tool_Set.默认 = P.Tool
        Dige_Set.默认 = P.Dige
        Ziyang_Set.默认 = P.Ziyang
    End Sub

    Private Sub Gallery_ReTemplate(P As RalnoLio.Page, m As String)
        新页(P)
    End Sub

    Private Sub 翻到(n As Integer)
        当前 = Math.Min(Math.Max(1, n), Box.Pnum)
        Box.ModiCon(当前 - 1)
        PageBar.当前页 = 当前
    End Sub

    Private Sub Box_RePage(n As Integer, i As Integer)
        Box.Pnum = n
        PageBar.总页数 = n
        PageBar.当前页 = i
        当前 = i
    End Sub

    Private Sub Box_RePrint(typ As String, str As String)
        Dispatcher.Invoke(Sub() Tip.Text = IIf(typ = "Over", "", str))
    End Sub

    Private Sub Box_ReAction(Act As String, msg As String)
        Tip.Text = msg
    End Sub

    Private Sub PageBar_ReAction(Act As String)
        Select Case Act
            Case "Fpage" : 翻到(1)
            Case "Ppage" : 翻到(当前 - 1)
            Case "Npage" : 翻到(当前 + 1)
            Case "Lpage" : 翻到(Box.Pnum)
            Case "AddPage"
                Box.Pnum += 1
                PageBar.总页数 = Box.Pnum
                翻到(Box.Pnum)
            Case "DelPage"
                If Box.Pnum > 1 Then Box.Pnum -= 1
                PageBar.总页数 = Box.Pnum
                翻到(当前)
            Case "New"
                Gallery.SetNewp()
                Galleries.Visibility = Visibility.Visible
                PageBar.新建 = "撤销新建"
            Case "Back"
                Galleries.Visibility = Visibility.Collapsed
                PageBar.新建 = "新建"
            Case "刷新" : Gallery.刷新首页()
            Case "Font" : 字体.字号 = Box.页参.Fsize : 字体.Show()
            Case "Align" : 对齐.Show()
            Case "ColorSet" : 取色.Show()
            Case "Print"
                Dim 内容 As New 事件内容(0) With {.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(导出.生成)}
                Box.打印输出(打印休眠.任务类型.直接打印, 内容)
            Case "GotoPage", "EditAllPage"
                Dim n = 替换.转数字(InputBox(IIf(Act = "GotoPage", "跳转到第几页", "总页数"), "易字帖", CStr(IIf(Act = "GotoPage", 当前, Box.Pnum))))
                If n <= 0 Then Return
                If Act = "EditAllPage" Then Box.Pnum = n : PageBar.总页数 = n
                翻到(IIf(Act = "GotoPage", n, 当前))
        End Select
    End Sub

    ''' <summary>The commands (单元事件) of the toolbar, the page view and the windows it opens.</summary>
    Private Sub 执行指令(指令 As 单元事件, 内容 As 事件内容)
        Select Case 指令
            Case 单元事件.文件打开 : Gallery.加载模板()
            Case 单元事件.文件加载 : Box.MoP = Gallery.加载模块()
            Case 单元事件.文件保存
                Dim D As New Microsoft.Win32.SaveFileDialog With {.Filter = "字帖 (*.png)|*.png", .InitialDirectory = AppDomain.CurrentDomain.BaseDirectory}
                If D.ShowDialog() = True Then Box.saveMade(D.FileName)
            Case 单元事件.设置对齐窗口 : 对齐.Show()
            Case 单元事件.文本图像生成 : 导出.Show()
            Case 单元事件.导出图片 : Box.打印输出(打印休眠.任务类型.生成图片, 内容)
            Case 单元事件.导出清单PDF : Box.打印输出(打印休眠.任务类型.生成文档, 内容)
            Case 单元事件.多图生成 : Box.打印输出(打印休眠.任务类型.生成印刷, 内容)
            Case 单元事件.手写选择
                手选.大编号 = 内容.编号
                手写卡 = 页卡(内容)
                手选.ShowDialog()
            Case 单元事件.部首选择, 单元事件.笔画选择
                Dim S As New 部首选择器 With {.关闭 = True, .版本 = Box.版本, .编号 = 内容.编号, .标记号 = 内容.编号, .信息 = 内容.信息, .卡片 = 页卡(内容)}
                AddHandler S.返回指令, AddressOf 执行指令
                If 指令 = 单元事件.笔画选择 Then S.SetBi() Else S.SetBu()
                S.ShowDialog()
            Case 单元事件.控笔选择
                Dim K As New 控笔选择器 With {.版本 = Box.版本, .标记号 = 内容.编号, .信息 = 内容.信息}
                AddHandler K.返回指令, AddressOf 执行指令
                K.ShowDialog()
            Case 单元事件.拼音选择
                Dim P As New 拼音组合器 With {.编号 = 页卡(内容).编号, .单元 = 单元于(内容), .作用 = 拼音组合器.事件类型.更新卡片}
                AddHandler P.返回指令, AddressOf 执行指令
                P.ShowDialog()
            Case 单元事件.解析设置
                Dim J As New 解析设置器 With {.关闭 = True, .编号 = 内容.编号}
                AddHandler J.返回指令, AddressOf 执行指令
                ' The analysis is drawn on the cell's character and goes back to its card.
                Dim U = 单元于(内容)
                J.解.单元.状态 = U.状态
                J.解.单元.字体 = U.字体
                J.解.单元.编号 = U.编号
                ' As 笔势设置: the row's card of this number (MainPanel.新解析 → 解析入音画), not the page list's.
                J.解.单元.卡片.编号 = 单元卡(内容).编号
                J.新字(U.卡片.汉字)
                J.ShowDialog()
            Case 单元事件.笔势设置
                Dim B As New 笔势设置器 With {.来源编号 = 内容.编号, .软件版本 = Box.版本}
                B.数据.状态 = 单元于(内容).状态
                B.数据.卡片 = 单元于(内容).卡片
                ' The pick goes back to the row's card of this number (MainPanel.新笔势 → 笔势入音画), which
                ' the page's card list may not hold (a text with spaces numbers it otherwise).
                B.数据.卡片.编号 = 单元卡(内容).编号
                AddHandler B.返回指令, AddressOf 执行指令
                B.ShowDialog()
            Case 单元事件.区块设置
                Dim Q As New 区块设置器 With {.编号 = 内容.编号, .单元 = 单元于(内容)}
                AddHandler Q.返回指令, AddressOf 执行指令
                Q.SetNew()
                Q.ShowDialog()
            Case 单元事件.结构选择
                ' Its reply comes back as 结构选择 itself, so it goes to the page, not here.
                Dim K = 页卡(内容)
                Dim G As New 结构选择器 With {.卡片 = K, .编号 = K.编号}
                AddHandler G.返回指令, Sub(z, c) 回卡(Newtonsoft.Json.JsonConvert.DeserializeObject(Of Card)(c.信息))
                G.ShowDialog()
            Case 单元事件.组词选择
                Dim C As New 组词选择器 With {.卡 = 页卡(内容)}
                AddHandler C.ReCard, AddressOf 回卡
                C.ShowDialog()
            Case 单元事件.造句输入
                Dim Z As New 造句输入器 With {.编号 = 内容.编号, .卡 = 页卡(内容)}
                AddHandler Z.ReCard, Sub(c, i, x) 回卡(c)
                Z.ShowDialog()
            Case 单元事件.流文输入
                Dim L As New 流文设置器 With {.流 = Newtonsoft.Json.JsonConvert.DeserializeObject(Of FenmetraControls.流文本.流文)(内容.信息)}
                AddHandler L.返回指令, AddressOf 执行指令
                L.ShowDialog()
            Case 单元事件.更多底格
                Dim D As New DigeSel With {.版本 = Box.版本, .标记号 = 内容.编号, .编号 = 内容.编号,
                    .L = If(Newtonsoft.Json.JsonConvert.DeserializeObject(Of 行)(内容.信息), New 行)}
                AddHandler D.返回指令, AddressOf 执行指令
                D.ShowDialog()
            Case 单元事件.自制底格
                Dim D As New 底格设计器
                AddHandler D.返回指令, AddressOf 执行指令
                D.ShowDialog()
            Case 单元事件.部首选字
                Dim B As New bushou With {.页码 = 内容.编号, .版本 = Box.版本}
                AddHandler B.返回指令, AddressOf 执行指令
                B.ShowDialog()
            Case 单元事件.整体输入, 单元事件.部分输入
                Dim W As New 文字输入窗口 With {.事件 = 指令, .整文 = Box.Content, .标记 = 内容.编号, .内容 = Box.Content}
                If 指令 = 单元事件.部分输入 Then
                    ' A part (the row's 外行 lines of 长度 from 起点, 0-based) goes through the window's
                    ' 改字 path, which sends the whole text back with that part replaced (更改字帖).
                    Dim R = Newtonsoft.Json.JsonConvert.DeserializeObject(Of 多行)(内容.信息)
                    W.事件 = 单元事件.改字
                    W.起点 = R.起点 + 1
                    W.长度 = R.外行 * R.长度
                    W.内容 = 替换.提取(Box.Content, W.起点, W.长度)
                End If
                AddHandler W.返回指令, AddressOf 执行指令
                AddHandler W.ReCon, Sub(id, con)
                                        Box.Content = con
                                        重计页数()
                                        Box.SetCon()
                                    End Sub
                W.ShowDialog()
            Case 单元事件.选择拼音
                Dim Y As New 拼音选择器
                Y.SetCard(Newtonsoft.Json.JsonConvert.DeserializeObject(Of Card)(内容.信息))
                AddHandler Y.ReCard, AddressOf 回卡
                Y.ShowDialog()
            Case 单元事件.图片单元
                ' A new picture gets its own 编号, as the picture list's add button gives one, so it does not replace the last.
                ' The setter starts from the panel's 桌布透视 (背景透明), which its Activated sends back.
                Dim T As New 图片设置器 With {.版本 = Box.版本, .页码 = 当前, .图 = New 模板.图片 With {.编号 = Unix.NowToStr}, .背透 = If(页面板()?.背景透明, 50), .页面 = 页尺寸()}
                AddHandler T.返回指令, AddressOf 执行指令
                ' As for the list's new picture: 取消 then sends back this picture (加载 keeps it), not the setter's default 编号 1.
                T.加载()
                T.ShowDialog()
            Case 单元事件.图片设置
                Dim 图 = Newtonsoft.Json.JsonConvert.DeserializeObject(Of 模板.图片)(内容.信息)
                ' The page's picture list keeps the picture: a new one is added, an edited one replaced.
                Dim n = Box.页参.Pic.FindIndex(Function(x) x.Name = 图.转PAGEPIC.Name)
                ' A background-window picture keeps its form (XY, Size a scale, Opc a fraction): its row's eye only shows or hides it where ModiBg draws it.
                If n >= 0 AndAlso 背景窗图(图.编号) Then Box.页参.Pic(n).Show = 图.可见 = Visibility.Visible : 页面板().ModiBg() : Exit Select
                If n >= 0 Then Box.页参.Pic(n) = 图.转PAGEPIC Else Box.页参.Pic.Add(图.转PAGEPIC)
                页面板()?.修图片(图, 操作对象.主要对象)
            Case 单元事件.模件
                页面板()?.添加模块(内容.信息)
                ' One pick places one module: the placing layer goes once it is placed.
                Box.隐藏Mobox()
            Case 单元事件.基础版, 单元事件.升级闲置版
                Dim d As New donate With {.Title = "版本介绍", .版本 = Box.版本, .Type = donate.类型.升级}
                d.ShowDialog()
            Case Else : 执行更多(指令, 内容)
        End Select
    End Sub

    Private Sub 导出_返回指令(指令 As 单元事件, 内容 As 事件内容) Handles 导出.返回指令, 手选.返回指令
        执行指令(指令, 内容)
    End Sub

    Private Sub 字体_ReFont(f As FontFamily) Handles 字体.ReFont
        Box.页参.Font = f
        Box.ModiFont()
    End Sub

    Private Sub 字体_ReFsize(s As Integer) Handles 字体.ReFsize
        Box.页参.Fsize = s
        Box.ModiFont()
    End Sub

    ''' <summary>A colour picked in 颜色 becomes the page's text colour.</summary>
    Private Sub 取色_ReColor(CS As 颜色.色彩) Handles 取色.ReColor
        Box.页参.Tcolor = 颜色.笔刷(CS.色彩)
        Box.ModiColor()
    End Sub

    Private Sub 背景_ReBG(bl As List(Of RalnoLio.Bgpic)) Handles 背景.ReBG
        ' The size/opacity/rotate steps come from BgPic's timer thread.
        Dispatcher.Invoke(Sub()
                              Box.页参.Pic = bl
                              Dim 面板 = 页面板()
                              If 面板 IsNot Nothing Then 面板.Bli = bl : 面板.ModiBg()
                          End Sub)
    End Sub

    ''' <summary>The page panel the page view holds (registered as "P1").</summary>
    Private Function 页面板() As Template.MainPanel
        Return TryCast(Box.FindName("P1"), Template.MainPanel)
    End Function

    ''' <summary>The page's size, in which a picture's 坐标 lies: the panel's, less the 40 margin ModiPage adds (its DIVUL.页尺寸).</summary>
    Private Function 页尺寸() As Size
        Return If(页面板() Is Nothing, New Size(200, 200), New Size(页面板().Width - 40, 页面板().Height - 40))
    End Function

    Private Sub 标注_ReFoot(Act As String) Handles 标注.ReFoot
        If Act = "ELogo" Then Box.ModiLogo() : Return
        Dim 面板 = 页面板()
        If 面板 IsNot Nothing Then 面板.Footer = Comm.MyFooter
    End Sub

    Private Sub 对齐_MoveVal(typ As String, xy As Point) Handles 对齐.MoveVal
        ' The arrow steps come from MoveCtl's timer thread.
        Dispatcher.Invoke(Sub()
                              If typ = "TXT" Then
                                  Box.文字坐标(xy)
                              Else
                                  Box.页参.LTG = xy
                                  Box.ModiLTG()
                              End If
                          End Sub)
    End Sub

    ''' <summary>The option strips: paper, orientation, pen, grid and glyph style.</summary>
    Private Sub ReSelect(S As String)
        If Galleries.Visibility = Visibility.Visible OrElse S = "Enable" OrElse S = "Lock" Then Return
        Select Case S
            Case "弹出文字编辑窗口" : 执行指令(单元事件.整体输入, New 事件内容(0))
            Case "弹出背景编辑窗口"
                背景.BgLi = Box.页参.Pic
                背景.ShowDialog()
            Case "弹出注脚设置窗口" : 标注.ShowDialog()
            Case "A3", "A4"
                Box.页参.Paper = S
                Box.Page = S
                Box.ModiPageSize()
            Case "纵向", "横向"
                Box.页参.Pfx = S
                Box.Fx = S
                Box.ModiPageSize()
            Case "硬笔", "软笔"
                Box.页参.Tool = S
                ' The pen's own cell and font size (GetFont), which ModiTool hands the panel.
                Box.GetFont()
                Box.ModiTool()
            Case "实心字", "空心字"
                Box.页参.Ziyang = S
                Box.ModiFont()
            Case Else
                Box.页参.Dige = S
                Box.Dige = S
                Box.ModiDige(True)
        End Select
        ' Paper, orientation, pen and grid change how many characters an Auto page holds (页参.Snum);
        ' the other layouts report their count themselves (RePage).
        If Box.Ptyp = "Auto" Then 重计页数()
    End Sub

    ''' <summary>The text's page count at the page's 页参.Snum characters a page, on the toolbar too.</summary>
    Private Sub 重计页数()
        Box.Pnum = Math.Max(1, CInt(Math.Ceiling(Len(Box.Content) / Box.页参.Snum)))
        PageBar.总页数 = Box.Pnum
        ' As a page turn does (ScrollBox.ModiCon), the panel takes the count; its labels load again as the
        ' footer loads them (SetSign → LoadDiv, run once 新页 or the change has returned), so 第X/Y页 shows it.
        Dim 面板 = 页面板()
        If 面板 IsNot Nothing Then 面板.总页数 = Box.Pnum : 面板.SetSign()
    End Sub

    Private Sub MainWindow_PowerEve(s As String) Handles Me.PowerEve
        Select Case s
            Case "CopyR"
                ' Declining the terms ends the program, as at the start.
                Dim c As New CopyRight
                AddHandler c.ReAction, Sub(a) If a = "END" Then c.Close() : Application.Current.Shutdown()
                c.ShowDialog()
            Case "Weixin"
                Dim w As New Weixin
                ' Binding may change the user, so the id is fetched again when the window closes.
                AddHandler w.ReAction, Sub(a) If a = "WxClose" Then 接口.GetUid()
                w.ShowDialog()
            Case "UpLog" : Call New UpLog().ShowDialog()
            Case "Donate"
                Dim d As New donate With {.版本 = Box.版本}
                d.ShowDialog()
        End Select
    End Sub
End Class
