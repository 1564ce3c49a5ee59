' Renders one worksheet cell from its model M as a WPF user control: it decides which child
' elements are visible and fills them with text, path geometry, images or stroke groups, according
' to the content kind M.状态 and the glyph style M.字样. 设置内容 fills content per kind, 设置文字样式 then
' overrides it per style, and 设置边框底格 with SetDi draws the border, background and grid lines; 设置全部
' runs them in that order. Helper lookups load stroke, radical, handwriting, scatter and
' stroke-trend data from files under the application's Fonts folder and cache some of it in lists.
' Mouse handlers manage selection and hover highlight and report to the host through the single
' 返回指令 event, usually with M serialized as JSON.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Effects
Imports System.Windows.Shapes
Imports CyvoTo
Imports System.Windows.Media.Imaging
Imports FenmetraControls
Imports Newtonsoft.Json
''' <summary>
''' Each instance keeps its own model M and its own record of the last drawn grid (OldDname,
''' Okonglei), so redraw decisions are made per cell.
''' </summary>
Public Class DWB
    Inherits UserControl
    ''' <summary>
    ''' Sent as the second argument of 事件内容 when a typed edit is committed in T_LostFocus, next to
    ''' M.编号.
    ''' </summary>
    Public Property 序号 As Integer = 0
    ''' <summary>
    ''' Gates the selection logic on click; when False a click only hides Cbox, and hovering
    ''' collapses it.
    ''' </summary>
    Public Property 可选 As Boolean = False
    ''' <summary>
    ''' When False, hovering adds no shadow highlight or tooltip update.
    ''' </summary>
    Public Property 焦点 As Boolean = True
    ''' <summary>
    ''' Tracks whether Cbox is shown as selected; a left-Ctrl click toggles it, while Shift clicks
    ''' only ever set it to True.
    ''' </summary>
    Public Property 选中 As Boolean = False
    ''' <summary>
    ''' Only matters for the 散点字 style: False shows the scatter image through J, True renders
    ''' through W with an image brush from 文字颜色.
    ''' </summary>
    Public Property 散点设置 As Boolean = False
    ''' <summary>
    ''' 单元线框
    ''' </summary>
    ''' <returns></returns>
    Public Property 无边 As Visibility
        Get
            ' Reads and writes B.Visibility directly and stores no value of its own.
            Return B.Visibility
        End Get
        Set(value As Visibility)
            B.Visibility = value
        End Set
    End Property
    ''' <summary>
    ''' Every drawing method reads its settings from M; several also write normalized or loaded
    ''' values back into it (落笔, 字号, 读音, 手写, 笔势, 点阵, 底格).
    ''' </summary>
    Public Property M As New 模板.单元
    ''' <summary>
    ''' The only channel to the host: selection changes, committed edits and progress prompts all go
    ''' through this event.
    ''' </summary>
    Public Event 返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
    Public Property 原始类型 As 模板.内容类型 = 模板.内容类型.文本
#Region "写入"
    ''' <summary>
    ''' 设置功能实现
    ''' </summary>
    Public Shadows Sub SetAll()
        ' The layout does not run here; it runs in SA_可否执行 when the request reports True through
        ' its 可否执行 event. The prompt event is raised right after 执行 returns.
        Dim 新指令 As New 全局.操作记录
        新指令.操作 = "SetAll"
        新指令.编号 = M.编号
        Dim 请求 As New 全局.请求
        ' The handler is attached before 执行 so that a callback raised during 执行 is still received.
        AddHandler 请求.可否执行, AddressOf SA_可否执行
        请求.执行(新指令)
        RaiseEvent 返回指令(单元事件.显示提示, New 事件内容(0, "正在进行文本内容排版,请稍后……"))
    End Sub
    Private Sub SA_可否执行(v As Boolean)
        ' A False answer leaves the cell untouched.
        If v Then
            设置全部()
        End If
    End Sub
    Public Sub 设置全部()
        设置边框底格()
        设置内容("设置全部")
        设置文字样式()
        ' The forced SetDi at the end redraws the grid after 设置内容 has run, which for 控笔 cells can
        ' replace M.底格; forcing it bypasses the name cache in SetDi.
        SetDi(True)
    End Sub
    ''' <summary>
    ''' 设置对话方法实现
    ''' </summary>
    Public Sub SetCon(Optional T As String = "")
        设置内容(T)
        设置文字样式(T)
    End Sub
    ''' <summary>
    ''' 显示主要内容
    ''' </summary>
    Private Sub 设置内容(Optional 提示 As String = "")
        ' Clamps the stroke cursor to zero and the font size to at least 8 before any index or
        ' size is derived from them, e.g. 字号 5 becomes 8 and 落笔 -2 becomes 0.
        If M.卡片.笔顺.落笔 < 0 Then M.卡片.笔顺.落笔 = 0
        If M.字号 <= 8 Then M.字号 = 8
        设置矢量()
        隐藏("设置内容")
        ' Cleared so that only the kinds that set a hint below show one.
        Me.ToolTip = ""
        Select Case M.状态
            Case 模板.内容类型.笔画, 模板.内容类型.笔画0, 模板.内容类型.笔顺
                ' Stroke-order kinds draw geometry instead of font glyphs, at 1.2 times the font
                ' size.
                W.IsPath = True
                W.FontSize = M.字号 * 1.2
                W.DataShow = IIf((M.形态 = 模板.笔画形态.叠加 Or M.形态 = 模板.笔画形态.前加 Or M.形态 = 模板.笔画形态.追加 Or M.形态 = 模板.笔画形态.底加 Or M.形态 = 模板.笔画形态.空加), IIf((M.卡片.笔顺.落笔 > M.卡片.笔顺.笔画), IIf(M.形态 = 模板.笔画形态.底加, Visibility.Visible, Visibility.Collapsed), IIf((M.卡片.笔顺.落笔 = 0), IIf(M.形态 = 模板.笔画形态.底加, Visibility.Visible, Visibility.Collapsed), Visibility.Visible)), Visibility.Collapsed)
                ' Solid styles (示例字, 实心字, 描红字) get no outline; others use M.线框.
                W.KLine = IIf(M.字样 = 模板.实心字样.示例字 Or M.字样 = 模板.实心字样.实心字 Or M.字样 = 模板.实心字样.描红字, 0, M.线框)
                ' The underlying character data is hidden only when the overlay mode is 空白.
                W.DataShow = IIf(M.叠加 = 模板.叠加形态.空白, Visibility.Collapsed, Visibility.Visible)
                ' Percentages become opacities, e.g. 底字透明 40 gives 0.4.
                W.Dopc = M.底字透明 / 100
                W.Dizi = 颜色.描红笔刷
                Dim Q = M.卡片.笔顺.全笔
                ' Splitting fills the per-stroke list that BiHua reads through 分笔.
                M.卡片.笔顺.拆分("设置内容")
                ' The offset passed to BiHua is -1 for 前加, +1 for 追加 and 0 otherwise.
                Dim Q1 = BiHua(IIf(M.叠加 = 模板.叠加形态.前加, -1, IIf(M.叠加 = 模板.叠加形态.追加, 1, 0)))
                ' A result of four characters or fewer is dropped, so near-empty geometry never
                ' reaches W.
                Q1 = IIf(Len(Q1) <= 4, "", Q1)
                ' The secondary stroke data uses offset 2 for 前加 and 0 otherwise.
                Dim Q0 = BiHua(IIf(M.叠加 = 模板.叠加形态.前加, 2, 0))
                Q0 = IIf(Len(Q0) <= 4, "", Q0)
                ' 叠加 shows the full stroke set; 留白 with 落笔 0 also shows it; every other case shows
                ' the offset strokes.
                W.Data = IIf(M.叠加 = 模板.叠加形态.叠加, Q, IIf(M.留白 = 模板.留白状态.留白, IIf(M.卡片.笔顺.落笔 = 0, Q, Q1), Q1))
                W.Bihua = Q0
            Case 模板.内容类型.图片
                Me.ToolTip = "双击单元格添加/修改图片"
                W.FontFamily = M.字体
                W.Text = M.卡片.汉字
                ' With no picture the branch stops before sizing P, leaving its previous size and
                ' source.
                If M.卡片.图片 = "" Then Exit Sub
                ' The picture is sized 1.5 times the scaled font size, e.g. 字号 40 and 缩放 1 give 60
                ' by 60.
                P.Height = M.字号 * 1.5 * M.缩放
                P.Width = M.字号 * 1.5 * M.缩放
                P.Source = 绝对路径(M.卡片.图片)
            Case 模板.内容类型.矢量
                W.Visibility = Visibility.Visible
                W.IsPath = True
                W.FontFamily = M.字体
                W.KLine = 0
                W.Text = M.卡片.汉字
                ' Opacity is 1 for 散点字, 0.3 for 区块字, otherwise 文字透明 as a fraction.
                W.Wopc = IIf(M.字样 = 模板.实心字样.散点字, 1, IIf(M.字样 = 模板.实心字样.区块字, 0.3, M.文字透明 / 100))
                ' 实心字 uses the text color unless the shape is 追加 (then black), 散点字 is black, 区块字
                ' uses the text color, any other style the light red brush.
                W.Foreground = IIf(M.字样 = 模板.实心字样.实心字, IIf(M.形态 <> 模板.笔画形态.追加, M.文字颜色, 颜色.黑色笔刷), IIf(M.字样 = 模板.实心字样.散点字, 颜色.黑色笔刷, IIf(M.字样 = 模板.实心字样.区块字, M.文字颜色, 颜色.淡红笔刷)))
                W.FontSize = M.字号 * 1.2 * M.缩放
            Case 模板.内容类型.手写
                设置手写字体()
            Case 模板.内容类型.控笔
                Me.ToolTip = "双击更改控笔图形"
                ' The character itself is not drawn; 控笔 content is drawn as grid lines through
                ' M.底格.
                W.Text = " "
                Dim BD = 文字库.汉字.FindIndex(Function(x As String) x = M.卡片.汉字)
                ' Picks the grid pattern: a blank character gives " ", a character whose index in
                ' 文字库.汉字 lies in 0..81 is used as is, any other is mapped through 汉字转INT(...) Mod
                ' 81 into the 汉字编号() list.
                Dim GZ = IIf(M.卡片.汉字.Trim = "", " ", IIf(BD >= 0 And BD <= 81, M.卡片.汉字, 汉字编号()(汉字转INT(M.卡片.汉字) Mod 81)))
                M.底格 = DLineS.FromData(GZ)
                ' SetSize reapplies the size and calls SetDi so the new pattern is drawn.
                SetSize()
            Case 模板.内容类型.文本, 模板.内容类型.拼音, 模板.内容类型.词组
                ' Pinyin is loaded lazily: only the reading fields 读音 and 音库 are copied from the
                ' fetched card, the rest of the current card is kept.
                If M.状态 = 模板.内容类型.拼音 AndAlso M.卡片.读音 = "" Then
                    Dim CD As Card = New Dbconn().GetLite("DWB设置内容>>>>>>>>>" & M.状态.ToString, M.卡片.汉字, M.卡片.编号, 0, 2)
                    M.卡片.读音 = CD.读音
                    M.卡片.音库 = CD.音库
                End If
                W.IsPath = False
                ' 示例字 is fully opaque, 空白字 invisible, the rest use 文字透明 as a fraction.
                W.Wopc = IIf(M.字样 = 模板.实心字样.示例字, 1, IIf(M.字样 = 模板.实心字样.空白字, 0, M.文字透明 / 100))
                ' Text and phrases use the cell font; pinyin uses the pinyin font.
                W.FontFamily = IIf(M.状态 = 模板.内容类型.文本 Or M.状态 = 模板.内容类型.词组, M.字体, 模板.字库.拼音)
                W.Foreground = 文字颜色()
                W.KLine = IIf((M.字样 = 模板.实心字样.示例字 Or M.字样 = 模板.实心字样.实心字 Or M.字样 = 模板.实心字样.描红字), 0, M.线框)
                W.Stroke = IIf((M.字样 = 模板.实心字样.示例字 Or M.字样 = 模板.实心字样.实心字 Or M.字样 = 模板.实心字样.描红字), 颜色.微透笔刷, M.文字颜色)
                ' Any "□" in the chosen text is shown as a space.
                W.Text = Replace(IIf(M.状态 = 模板.内容类型.文本 Or M.状态 = 模板.内容类型.词组, M.卡片.汉字, IIf(M.状态 = 模板.内容类型.拼音, M.卡片.读音, 数字转声调(M.卡片.读音))), "□", " ")
                ' An empty text is replaced by one space.
                W.Text = IIf(W.Text = "", " ", W.Text)
                W.FontSize = M.字号 * M.缩放
            Case 模板.内容类型.部首
                Me.ToolTip = "双击更改部首"
                W.IsPath = False
                W.Wopc = IIf(M.字样 = 模板.实心字样.示例字, 1, IIf(M.字样 = 模板.实心字样.空白字, 0, M.文字透明 / 100))
                W.FontSize = M.字号 * M.缩放
                W.FontFamily = M.字体
                ' Hollow styles fill white and rely on the stroke in the text color for the
                ' outline.
                W.Foreground = IIf(M.字样 = 模板.实心字样.示例字 Or M.字样 = 模板.实心字样.实心字 Or M.字样 = 模板.实心字样.描红字, M.文字颜色, 颜色.白色笔刷)
                W.KLine = IIf(M.字样 = 模板.实心字样.示例字 Or M.字样 = 模板.实心字样.实心字 Or M.字样 = 模板.实心字样.描红字, 0, M.线框)
                W.Stroke = IIf(M.字样 = 模板.实心字样.示例字 Or M.字样 = 模板.实心字样.实心字 Or M.字样 = 模板.实心字样.描红字, 颜色.微透笔刷, M.文字颜色)
                Dim bst = 获取部首字(M.卡片)
                ' When 获取部首字 reports 自带, the radical is shown as font text; otherwise the whole
                ' character is shown and W draws the radical geometry loaded from file.
                W.Text = IIf(bst.S.自带, M.卡片.部首, M.卡片.汉字)
                W.IsPath = IIf(bst.S.自带, False, True)
                W.Bihua = bst.S.数据
            Case 模板.内容类型.部首20221109
                ' Handled the same way as 部首.
                Me.ToolTip = "双击更改部首"
                W.IsPath = False
                W.Wopc = IIf(M.字样 = 模板.实心字样.示例字, 1, IIf(M.字样 = 模板.实心字样.空白字, 0, M.文字透明 / 100))
                W.FontSize = M.字号 * M.缩放
                W.FontFamily = M.字体
                W.Foreground = IIf(M.字样 = 模板.实心字样.示例字 Or M.字样 = 模板.实心字样.实心字 Or M.字样 = 模板.实心字样.描红字, M.文字颜色, 颜色.白色笔刷)
                W.KLine = IIf(M.字样 = 模板.实心字样.示例字 Or M.字样 = 模板.实心字样.实心字 Or M.字样 = 模板.实心字样.描红字, 0, M.线框)
                W.Stroke = IIf(M.字样 = 模板.实心字样.示例字 Or M.字样 = 模板.实心字样.实心字 Or M.字样 = 模板.实心字样.描红字, 颜色.微透笔刷, M.文字颜色)
                Dim bst As 部 = 获取部首字(M.卡片)
                W.Text = IIf(bst.S.自带, M.卡片.部首, M.卡片.汉字)
                W.IsPath = IIf(bst.S.自带, False, True)
                W.Bihua = bst.S.数据
            Case 模板.内容类型.字母
                W.IsPath = False
                ' Locked cells are fully opaque; adjustable cells use the transparency setting; 空白
                ' shows only a space.
                Select Case M.锁定
                    Case 模板.锁定状态.锁定
                        W.Wopc = 1
                        W.FontSize = M.字号 * M.缩放
                        W.FontFamily = 模板.字库.拼音
                        W.Foreground = IIf(M.字样 = 模板.实心字样.实心字, M.文字颜色, 颜色.白色笔刷)
                        W.KLine = IIf(M.字样 = 模板.实心字样.实心字, 0, M.线框)
                        W.Stroke = IIf(M.字样 = 模板.实心字样.实心字, 颜色.白色笔刷, M.文字颜色)
                        ' With no character the stored reading is shown; otherwise the character
                        ' is converted with 汉字转字母.
                        W.Text = IIf(M.卡片.汉字 = "", M.卡片.读音, 汉字转字母(M.卡片.汉字))
                    Case 模板.锁定状态.可调, 模板.锁定状态.底格, 模板.锁定状态.背景, 模板.锁定状态.事件
                        W.Wopc = IIf(M.字样 = 模板.实心字样.空白字, 0, M.文字透明 / 100)
                        W.FontSize = M.字号 * M.缩放
                        W.FontFamily = 模板.字库.拼音
                        W.Foreground = IIf(M.字样 = 模板.实心字样.实心字, M.文字颜色, 颜色.白色笔刷)
                        W.KLine = IIf(M.字样 = 模板.实心字样.实心字, 0, M.线框)
                        W.Stroke = IIf(M.字样 = 模板.实心字样.实心字, 颜色.白色笔刷, M.文字颜色)
                        W.Text = IIf(M.卡片.汉字 = "", M.卡片.读音, 汉字转字母(M.卡片.汉字))
                    Case 模板.锁定状态.空白
                        W.Text = " "
                End Select
            Case 模板.内容类型.笔划
                Me.ToolTip = "双击更改笔划"
                ' Both the locked and the adjustable branches draw through the single-stroke font,
                ' or through geometry from 获取矢量.
                Select Case M.锁定
                    Case 模板.锁定状态.锁定
                        W.Wopc = 1
                        W.FontSize = M.字号 * M.缩放
                        W.FontFamily = 模板.字库.单笔
                        W.Foreground = IIf(M.字样 = 模板.实心字样.实心字 Or M.字样 = 模板.实心字样.散点字, 文字颜色(), 颜色.白色笔刷)
                        W.KLine = IIf(M.字样 = 模板.实心字样.实心字, 0, M.线框)
                        W.Stroke = IIf(M.字样 = 模板.实心字样.实心字, 颜色.白色笔刷, M.文字颜色)
                        W.Text = 汉字转笔画(IIf(M.卡片.汉字 = "", M.卡片.读音, M.卡片.汉字))
                        ' Text found inside 替换.笔划 is drawn as a font glyph; any other text is
                        ' drawn as path geometry.
                        W.IsPath = IIf(InStr(替换.笔划, W.Text) > 0, False, True)
                        W.Bihua = 获取矢量()
                    Case 模板.锁定状态.可调, 模板.锁定状态.底格, 模板.锁定状态.背景, 模板.锁定状态.事件
                        W.Wopc = IIf(M.字样 = 模板.实心字样.空白字, 0, M.文字透明 / 100)
                        W.FontSize = M.字号 * M.缩放
                        W.FontFamily = 模板.字库.单笔
                        W.Foreground = IIf(M.字样 = 模板.实心字样.实心字 Or M.字样 = 模板.实心字样.散点字, 文字颜色(), 颜色.白色笔刷)
                        W.KLine = IIf(M.字样 = 模板.实心字样.实心字, 0, M.线框)
                        W.Stroke = IIf(M.字样 = 模板.实心字样.实心字, 颜色.白色笔刷, M.文字颜色)
                        W.Text = 汉字转笔画(IIf(M.卡片.汉字 = "", M.卡片.读音, M.卡片.汉字))
                        W.IsPath = IIf(InStr(替换.笔划, W.Text) > 0, False, True)
                        W.Bihua = 获取矢量()
                    Case 模板.锁定状态.空白
                        W.Text = " "
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' 底格文字功能
    ''' </summary>
    Private Sub 隐藏(Optional 提示 As String = "")
        Select Case M.状态
            ' Text-like kinds hide the picture; W is hidden for 解析字 and 笔势字 because those styles
            ' draw through J or 图形区.
            Case 模板.内容类型.文本, 模板.内容类型.笔画, 模板.内容类型.笔画0, 模板.内容类型.矢量, 模板.内容类型.部首, 模板.内容类型.笔划, 模板.内容类型.拼音, 模板.内容类型.字母, 模板.内容类型.笔顺
                P.Visibility = Visibility.Collapsed
                Select Case M.字样
                    Case 模板.实心字样.解析字, 模板.实心字样.笔势字
                        W.Visibility = Visibility.Collapsed
                    Case Else
                        W.Visibility = Visibility.Visible
                End Select
                手写组.Visibility = Visibility.Hidden
            Case 模板.内容类型.手写
                ' Handwriting shows only its own group.
                J.Visibility = Visibility.Collapsed
                W.Visibility = Visibility.Collapsed
                P.Visibility = Visibility.Collapsed
                手写组.Visibility = Visibility.Visible
            Case 模板.内容类型.图片
                W.Visibility = Visibility.Collapsed
                ' The picture element is shown only when a picture path is set.
                P.Visibility = IIf(M.卡片.图片 = "", Visibility.Collapsed, Visibility.Visible)
                手写组.Visibility = Visibility.Collapsed
            Case 模板.内容类型.控笔, 模板.内容类型.部首笔画, 模板.内容类型.部首笔画输入, 模板.内容类型.英文
                ' These kinds show none of the content elements; 控笔 appears only through the grid
                ' lines drawn by SetDi. Kinds not listed here, such as 词组 and 部首20221109, keep
                ' whatever visibility they already had.
                P.Visibility = Visibility.Collapsed
                W.Visibility = Visibility.Collapsed
                J.Visibility = Visibility.Collapsed
                手写组.Visibility = Visibility.Hidden
        End Select
    End Sub
    ''' <summary>
    ''' 单元格式的调整
    ''' </summary>
    ''' <param name="强刷"></param>
    Public Overloads Sub SetSize(Optional 强刷 As Boolean = False)
        ' Control and W both take the cell size from M.尺寸; without 强刷, SetDi redraws only if the
        ' grid name or 控类 changed.
        Dim s = M.尺寸
        Me.Width = s.Width
        Me.Height = s.Height
        W.Width = s.Width
        W.Height = s.Height
        SetDi(强刷)
    End Sub
    ''' <summary>
    ''' 设置文字样式
    ''' </summary>
    Public Sub SetT()
        设置文字样式()
    End Sub
    Private Sub ST_可否执行(v As Boolean)
        设置文字样式()
        RaiseEvent 返回指令(单元事件.显示提示, New 事件内容(0, "正在进行边框底格的绘制,请稍后……"))
    End Sub
    ''' <summary>
    ''' 显示/隐藏手写字
    ''' </summary>
    ''' <param name="手写"></param>
    Private Sub 设置手写字体(Optional 手写 As Boolean = True)
        Try
            Me.ToolTip = "双击更改文字内容"
            IIf(M.字样 = 模板.实心字样.示例字, 1, IIf(M.形态 = 模板.笔画形态.底加, 1, M.文字透明 / 100))
            ' True shows the handwriting paths; False shows J and P instead and hides the
            ' handwriting area.
            If 手写 Then
                J.Visibility = Visibility.Collapsed
                W.Visibility = Visibility.Collapsed
                P.Visibility = Visibility.Collapsed
                手写区.Visibility = Visibility.Visible
                ' Loads the handwriting data and stores it back on the card before the paths are
                ' built.
                M.卡片.手写 = 获取手写字()
                手写组.Width = M.字号 * M.缩放
                手写组.Height = M.字号 * M.缩放
                手写组.Opacity = IIf(M.字样 = 模板.实心字样.示例字, 1, IIf(M.字样 = 模板.实心字样.空白字, 0, M.文字透明 / 100))
                Dim 手写数 = M.卡片.手写.手写库.Count
                ' All existing paths are hidden first, so leftovers from a character with more
                ' strokes do not stay visible.
                For Each xy In 手写区.Children
                    CType(xy, Path).Visibility = Visibility.Hidden
                Next
                If 手写数 > 0 Then
                    For Index1 As Integer = 0 To M.卡片.手写.手写库.Count - 1
                        Dim XYZ As New Path
                        XYZ.Name = "SX" & Index1
                        XYZ.Width = 1024
                        XYZ.Height = 1024
                        ' Paths named SX0, SX1 … are added only when fewer children exist than
                        ' needed; the pool grows but never shrinks.
                        If 手写区.Children.Count <= Index1 Then 手写区.Children.Add(XYZ)
                    Next
                End If
                For Each xy In 手写区.Children
                    Dim pa As Path = xy
                    ' Relies on every child being named SX plus its index, as this method creates
                    ' them.
                    Dim index2 As Integer = pa.Name.Replace("SX", "")
                    If index2 < M.卡片.手写.手写库.Count Then
                        pa.Data = Geometry.Parse(M.卡片.手写.手写库(index2).矢量)
                        ' Entry 0 is the main glyph: filled white with a text-color outline for
                        ' 空心字, otherwise filled with the text color; later entries use their own
                        ' color.
                        pa.Fill = IIf(index2 = 0, IIf(M.字样 = 实心字样.空心字, 颜色.白色笔刷, M.文字颜色), M.卡片.手写.手写库(index2).颜色)
                        pa.Stroke = IIf(index2 = 0, M.文字颜色, M.卡片.手写.手写库(index2).颜色)
                        ' Outline width is in 1024-unit path coordinates, e.g. 字号 64 and 缩放 1 give
                        ' 1024 / 64 × 1 = 16 units, about one pixel once scaled down.
                        pa.StrokeThickness = IIf(index2 = 0, IIf(M.字样 = 实心字样.空心字, 1024 / M.字号 * M.缩放, 0), 0)
                        pa.Visibility = Visibility.Visible
                    End If
                Next
            Else
                J.Visibility = Visibility.Visible
                W.Visibility = Visibility.Collapsed
                P.Visibility = Visibility.Visible
                手写区.Visibility = Visibility.Collapsed
            End If
        Catch ex As Exception
            ' Errors are only traced, so the cell keeps whatever it had managed to set.
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' 设置文字样式
    ''' </summary>
    Private Sub 设置文字样式(Optional T As String = "")
        Try
            ' Base opacity: 示例字 or the 底加 shape give 1, otherwise 文字透明 as a fraction, e.g. 60
            ' gives 0.6.
            Dim W0 = IIf(M.字样 = 模板.实心字样.示例字, 1, IIf(M.形态 = 模板.笔画形态.底加, 1, M.文字透明 / 100))
            P.Opacity = W0
            P.Height = M.字号 * 1.2 * M.缩放
            P.Width = M.字号 * 1.2 * M.缩放
            ' P gets its picture source on every restyle, whatever the style.
            P.Source = 绝对路径(M.卡片.图片)
            J.Opacity = W0
            J.Height = M.字号 * 1.2 * M.缩放
            J.Width = M.字号 * 1.2 * M.缩放
            Select Case M.字样
                Case 模板.实心字样.解析字
                    ' The analysis image found by 获取解析字 is shown alone in J.
                    J.Source = 绝对路径(获取解析字.图像)
                    W.Visibility = Visibility.Collapsed
                    P.Visibility = Visibility.Collapsed
                    J.Visibility = Visibility.Visible
                    手写区.Visibility = Visibility.Hidden
                Case 模板.实心字样.笔势字
                    ' Stroke-trend images are drawn at 1 times the scaled font size instead of
                    ' 1.2.
                    J.Height = M.字号 * M.缩放
                    J.Width = M.字号 * M.缩放
                    M.卡片.笔势 = 获取笔势字()
                    手写区.Visibility = Visibility.Hidden
                    ' For any kind other than 笔画 the stored stroke-trend image is shown; for 笔画
                    ' the individual strokes are drawn live in 图形区.
                    If M.状态 <> 模板.内容类型.笔画 Then
                        J.Source = 绝对路径(M.卡片.笔势.图像)
                        W.Visibility = Visibility.Collapsed
                        P.Visibility = Visibility.Collapsed
                        J.Visibility = Visibility.Visible
                        图形区.Visibility = Visibility.Hidden
                    Else
                        J.Visibility = Visibility.Collapsed
                        W.Visibility = IIf(M.叠加 = 模板.叠加形态.空白, Visibility.Collapsed, Visibility.Visible)
                        W.Dopc = M.底字透明 / 100
                        W.Dizi = M.底字颜色
                        ' The glyph itself is transparent, so only the underlying character data
                        ' (Dizi) shows beneath the drawn strokes.
                        W.Foreground = 颜色.透明笔刷
                        P.Visibility = Visibility.Collapsed
                        图形区.Visibility = Visibility.Visible
                        Dim 计 As Integer = M.卡片.笔势.笔势库.Count
                        Try
                            图形区.Children.Clear()
                            图形组.Width = M.字号 * M.缩放
                            图形组.Height = M.字号 * M.缩放
                            ' The stored font size is in 1024-unit space, e.g. a stored 字号 512
                            ' with M.字号 80 gives 40.
                            W.FontSize = M.卡片.笔势.字号 / 1024 * M.字号
                            ' Only strokes up to the cursor are drawn, e.g. 10 entries with 落笔 3
                            ' give 3.
                            If 计 > M.卡片.笔顺.落笔 Then 计 = M.卡片.笔顺.落笔
                            If M.形态 = 模板.笔画形态.单笔 Then
                                ' 单笔 draws just the stroke at 落笔 - 1, e.g. index 2 when 落笔 is 3; a
                                ' cursor of 0 draws nothing.
                                If 计 > 0 Then
                                    Dim GH As New 笔势
                                    GH.BS = M.卡片.笔势.笔势库(计 - 1)
                                    图形区.Children.Add(GH)
                                    GH.连线绘制()
                                End If
                            Else
                                For Index1 As Integer = 0 To 计 - 1
                                    Dim GH As New 笔势
                                    GH.BS = M.卡片.笔势.笔势库(Index1)
                                    图形区.Children.Add(GH)
                                    GH.连线绘制()
                                Next
                            End If
                        Catch ex As Exception
                            Trace.WriteLine(ex.ToString)
                        End Try
                    End If
                Case 模板.实心字样.散点字
                    ' The scatter data is refreshed on the card before either display path uses
                    ' it.
                    M.卡片.点阵 = 获取散点字()
                    手写区.Visibility = Visibility.Hidden
                    If Not 散点设置 Then
                        ' Without 散点设置, the prebuilt scatter image is shown in J.
                        J.Source = 绝对路径(M.卡片.点阵.图像)
                        W.Visibility = Visibility.Collapsed
                        P.Visibility = Visibility.Collapsed
                        J.Visibility = Visibility.Visible
                    Else
                        W.Wopc = W0
                        W.Dopc = M.底字透明 / 100
                        W.FontFamily = IIf(M.状态 = 模板.内容类型.笔划, 模板.字库.单笔, IIf(M.状态 = 模板.内容类型.字母 Or M.状态 = 模板.内容类型.拼音, 模板.字库.拼音, M.字体))
                        W.Dizi = M.底字颜色
                        W.Foreground = 文字颜色()
                        W.Stroke = IIf(M.字样 = 模板.实心字样.实心字, 颜色.透明笔刷, M.文字颜色)
                        W.FontSize = M.字号 * M.缩放
                        ' Handwriting cells restyle their paths; other kinds get their geometry
                        ' from 获取矢量, and 隐藏 then restores the visibility for the kind.
                        If M.状态 = 模板.内容类型.手写 Then
                            设置手写字体()
                        Else
                            W.Bihua = 获取矢量()
                            J.Visibility = Visibility.Collapsed
                            图形区.Visibility = Visibility.Hidden
                            隐藏("设置文字样式>>散点字")
                        End If
                    End If
                Case 模板.实心字样.空心字
                    W.Wopc = W0
                    W.Dopc = M.底字透明 / 100
                    W.FontFamily = IIf(M.状态 = 模板.内容类型.笔划, 模板.字库.单笔, IIf(M.状态 = 模板.内容类型.字母 Or M.状态 = 模板.内容类型.拼音, 模板.字库.拼音, M.字体))
                    W.Dizi = M.底字颜色
                    W.Foreground = 文字颜色()
                    ' Outline width comes from 文字边框, which is non-zero only for style 0 and 散点字.
                    W.KLine = 文字边框()
                    W.Stroke = M.文字颜色
                    W.FontSize = M.字号 * M.缩放
                    If M.状态 = 模板.内容类型.手写 Then
                        设置手写字体()
                    Else
                        W.Bihua = 获取矢量()
                    End If
                    J.Visibility = Visibility.Collapsed
                    图形区.Visibility = Visibility.Hidden
                    隐藏("设置文字样式>>空心字")
                Case Else
                    ' 空白字 is invisible, 区块字 is 0.3, and 控笔 is 0 so the character never covers its
                    ' grid pattern; the rest use the base opacity.
                    W.Wopc = IIf(M.字样 = 模板.实心字样.空白字, 0, IIf(M.字样 = 模板.实心字样.散点字, 1, IIf(M.字样 = 模板.实心字样.区块字, 0.3, IIf(M.状态 = 模板.内容类型.控笔, 0, W0))))
                    W.Dopc = M.底字透明 / 100
                    W.FontFamily = IIf(M.状态 = 模板.内容类型.笔划, 模板.字库.单笔, IIf(M.状态 = 模板.内容类型.字母 Or M.状态 = 模板.内容类型.拼音, 模板.字库.拼音, M.字体))
                    W.Dizi = M.底字颜色
                    W.Foreground = 文字颜色()
                    W.Stroke = IIf(M.字样 = 模板.实心字样.实心字, 颜色.透明笔刷, M.文字颜色)
                    W.FontSize = M.字号 * M.缩放
                    If M.状态 = 模板.内容类型.手写 Then
                        设置手写字体()
                    End If
                    J.Visibility = Visibility.Collapsed
                    图形区.Visibility = Visibility.Hidden
                    隐藏("设置文字样式>>其他")
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' 获取解析字功能
    ''' </summary>
    ''' <returns></returns>
    Private Function 获取解析字() As 解析字
        ' Starts from the card's stored analysis and rescans only when no image is stored and the
        ' stored character differs from the current one.
        Dim JX = M.卡片.解析
        Try
            ' With an empty character the stored value is returned unchanged.
            If M.卡片.汉字 = "" Then Exit Try
            If M.卡片.解析.图像 = "" And Not M.卡片.解析.汉字 = M.卡片.汉字 Then
                Dim FD As New Ford
                ' The folder is named after the character, or after its stroke string for 笔划
                ' cells.
                Dim 解析区 = System.AppDomain.CurrentDomain.BaseDirectory & "Fonts\解析字\" & IIf(M.状态 = 模板.内容类型.笔划, 汉字转笔画(M.卡片.汉字), M.卡片.汉字)
                FD.BulidMoreFord(解析区)
                Dim F As List(Of IO.FileInfo) = FD.GetAllFF(解析区, True)
                ' The last file listed wins, stored as a relative path; an empty folder clears the
                ' image.
                If F.Count > 0 Then JX.图像 = 相对地址(F.Last.FullName) Else JX.图像 = ""
                JX.汉字 = M.卡片.汉字
            End If
        Catch ex As Exception

        End Try
        ' Exceptions are swallowed, so whatever JX holds at that point is returned.
        Return JX
    End Function
    ''' <summary>
    '''获取笔势字
    ''' </summary>
    ''' <returns></returns>
    Private Function 获取笔势字() As 笔势字
        ' With an empty character the result is a fresh empty 笔势字, which 设置文字样式 stores over the
        ' card's old one.
        Dim BS As New 笔势字
        Try
            If M.卡片.汉字 = "" Then Exit Try
            ' Rescans when no image is stored, when the stored 笔划 flag does not match the current
            ' kind, or when the character changed.
            If M.卡片.笔势.图像 = "" Or (M.卡片.笔势.笔划 And Not M.状态 = 模板.内容类型.笔划) Or (Not M.卡片.笔势.笔划 And M.状态 = 模板.内容类型.笔划) Or M.卡片.汉字 <> M.卡片.笔势.汉字 Then
                Dim FD As New Ford
                Dim 笔势区 = System.AppDomain.CurrentDomain.BaseDirectory & "Fonts\笔势区\" & IIf(M.状态 = 模板.内容类型.笔划, 汉字转笔画(M.卡片.汉字), M.卡片.汉字)
                FD.BulidMoreFord(笔势区)
                Dim F As List(Of IO.FileInfo) = FD.GetAllFF(笔势区, True)
                ' Files are chosen by the first character of their name: "9" for 笔画 cells, "-" for
                ' 笔划 cells, neither for other kinds; the last match wins. For example, with files
                ' "-a", "9b" and "c" a text cell picks "c".
                Dim 位置 = F.FindLastIndex(Function(x As IO.FileInfo) If(M.状态 = 模板.内容类型.笔画, Mid(x.Name, 1, 1) = "9", If(M.状态 = 模板.内容类型.笔划, Mid(x.Name, 1, 1) = "-", Mid(x.Name, 1, 1) <> "-" And Mid(x.Name, 1, 1) <> "9")))
                M.卡片.笔势.汉字 = M.卡片.汉字
                If 位置 >= 0 Then
                    BS.图像 = 相对地址(F(位置).FullName)
                    ' If the chosen image is the one already stored, the stored object is reused
                    ' together with its loaded stroke list.
                    If BS.图像 = M.卡片.笔势.图像 Then BS = M.卡片.笔势
                Else
                    BS.图像 = ""
                End If
            Else
                BS = M.卡片.笔势
            End If
            If BS.图像 <> "" Then
                If M.卡片.笔势.图像 <> BS.图像 Then
                    ' Stroke data is embedded in the PNG as text; after 替换.UT转汉字 it is
                    ' deserialized as a whole 单元, and only its stroke list and font size are
                    ' taken.
                    Dim S1 As 单元 = JsonConvert.DeserializeObject(Of 单元)(替换.UT转汉字(EXIF.Img.读PNG(BS.图像)))
                    BS.笔势库 = S1.卡片.笔势.笔势库
                    BS.字号 = S1.字号
                End If
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
        Return BS
    End Function
    ''' <summary>
    '''获取散点字
    ''' </summary>
    ''' <returns></returns>
    Private Function 获取散点字() As 散点字
        Dim TX As New 散点字
        Try
            If M.卡片.汉字 = "" Then Exit Try
            ' Rescans only when no image is stored or the 笔划 flag does not match the kind; a
            ' changed character alone does not trigger a rescan.
            If M.卡片.点阵.图像 = "" Or (M.卡片.点阵.笔划 And Not M.状态 = 模板.内容类型.笔划) Or (Not M.卡片.点阵.笔划 And M.状态 = 模板.内容类型.笔划) Then
                Dim FD As New Ford
                Dim 散点区 = System.AppDomain.CurrentDomain.BaseDirectory & "Fonts\散点字\" & IIf(M.状态 = 模板.内容类型.笔划, 汉字转笔画(M.卡片.汉字), M.卡片.汉字)
                FD.BulidMoreFord(散点区)
                Dim F As List(Of IO.FileInfo) = FD.GetAllFF(散点区, True)
                ' 笔划 cells take the last file whose name starts with "-", other kinds the last one
                ' that does not.
                Dim 位置 = F.FindLastIndex(Function(x As IO.FileInfo) If(M.状态 = 模板.内容类型.笔划, Mid(x.Name, 1, 1) = "-", Mid(x.Name, 1, 1) <> "-"))
                If 位置 >= 0 Then TX.图像 = 相对地址(F(位置).FullName) Else TX.图像 = ""
            Else
                TX = M.卡片.点阵
            End If
            ' The flag records the kind this data was loaded for, so the next call can detect a
            ' switch.
            TX.笔划 = IIf(M.状态 = 模板.内容类型.笔划, True, False)
        Catch ex As Exception
        End Try
        Return TX
    End Function
    ''' <summary>
    ''' 获取手写字
    ''' </summary>
    ''' <returns></returns>
    Private Function 获取手写字() As 手写字
        ' A blank character leaves the card's handwriting as it is and returns it.
        Dim HW = M.卡片.手写
        If Not M.卡片.汉字.Trim = "" Then
            If HW.图像 = "" Then
                Dim FD As New Ford
                Dim 手写库 = System.AppDomain.CurrentDomain.BaseDirectory & "Fonts\手写字\" & M.卡片.汉字
                FD.BulidMoreFord(手写库)
                Dim F As List(Of IO.FileInfo) = FD.GetAllFF(手写库, True)
                ' The newest file in the character's folder becomes the image path.
                If F.Count > 0 Then HW.图像 = 相对地址(F.Last.FullName) Else HW.图像 = ""
            End If
            If HW.图像 <> "" Then
                ' Decoded handwriting is cached by image path in 手写库, so each file is decrypted
                ' once.
                Dim GET_pos = 手写库.FindIndex(Function(x As 手) x.Z = HW.图像)
                If GET_pos >= 0 Then
                    HW = 手写库(GET_pos).S
                Else
                    ' The PNG text is Base64 data decrypted by MyDes and then trimmed.
                    Dim DES = (New MyDes).decrypt(EXIF.Img.读PNG(HW.图像), MyDes.编码类型.Base64).Trim '手写矢量
                    ' Text starting with "M" is read as one path in WPF path markup and becomes a
                    ' single-entry list; longer non-path text is parsed as a JSON list of strokes.
                    If Left(DES, 1) = "M" Then
                        HW.矢量 = DES
                        HW.手写库.Clear()
                        Try
                            Select Case HW.手写库.Count
                                Case <= 0
                                    If HW.矢量 <> "" Then HW.手写库.Add(New 手写字.手写 With {.矢量 = HW.矢量})
                                Case Else
                                    If HW.矢量 <> "" Then HW.手写库(0).矢量 = M.卡片.手写.矢量
                            End Select
                        Catch ex As Exception
                            Trace.WriteLine("获取手写字" & ex.ToString)
                        End Try
                    ElseIf DES.Length > 5 Then
                        HW.手写库 = JsonConvert.DeserializeObject(Of List(Of 手写字.手写))(DES)
                    End If
                    手写库.Add(New 手 With {.Z = HW.图像, .S = HW})
                End If
            Else
                ' No file found means an empty handwriting object replaces the old one.
                HW = New 手写字
            End If
        End If
        ' Written back so that later calls and serialization of M see the same object.
        M.卡片.手写 = HW
        Return HW
    End Function

    Private Function 获取笔画字(C As Card) As 笔画字
        Dim BH As New 笔画字
        ' Proceeds only when the character's 1-based position in the combined list is at least the
        ' length of 替换.笔划; for example, with a length of 5 a character at position 3 gets an empty
        ' result.
        If InStr(汉字.三千五百字 & "," & 汉字.字符, C.汉字) - 替换.笔划.Length >= 0 Then
            Try
                ' Results are cached per character in 笔画库; a missing file is not cached, so it is
                ' looked up again on the next call.
                Dim GET_pos = 笔画库.FindIndex(Function(x As 笔) x.Z = C.汉字)
                If GET_pos >= 0 Then
                    BH = 笔画库(GET_pos).S
                Else
                    Dim 笔画区 = System.AppDomain.CurrentDomain.BaseDirectory & "Fonts\笔画区\" & 汉字转INT(C.汉字) & ".png"
                    ' Characters from 汉字.字符 take their file number from 对应表 instead of 汉字转INT.
                    If 汉字.字符.IndexOf(C.汉字) >= 0 Then
                        Dim 序 = 对应表.FindIndex(Function(x As 数据.对应) x.文字 = C.汉字)
                        If 序 >= 0 Then 笔画区 = System.AppDomain.CurrentDomain.BaseDirectory & "Fonts\笔画区\" & 对应表(序).编号 & ".png"
                    End If
                    If IO.File.Exists(笔画区) Then
                        Dim DES As String = EXIF.Img.读PNG(笔画区)
                        ' Text without spaces is treated as encrypted and decrypted first; text
                        ' that is not path markup is a JSON stroke list, of which the first
                        ' entry's path is used.
                        If Not 包含空格(DES) Then DES = (New MyDes).decrypt(DES, MyDes.编码类型.Base64).Trim
                        If Left(DES, 1) <> "M" Then DES = JsonConvert.DeserializeObject(Of List(Of 手写字.手写))(DES)(0).矢量
                        Dim 笔画 As New 笔
                        BH.图像 = 相对地址(笔画区)
                        BH.数据 = DES
                        笔画.Z = C.汉字 : 笔画.S = BH
                        笔画库.Add(笔画)
                    End If
                End If
            Catch
            End Try
        End If
        Return BH
    End Function
    Private Function 获取部首字(C As Card) As 部
        Dim BH As New 部
        ' A radical found in 汉字.精简字符 is looked up as geometry; any other radical is marked 自带 and
        ' shown as plain font text. Cache entries are keyed by the character, not by the radical.
        If InStr(汉字.精简字符, C.部首) > 0 Then
            Try
                Dim GET_pos = 部首库.FindIndex(Function(x As 部) x.Z = C.汉字)
                If GET_pos >= 0 Then
                    BH = 部首库(GET_pos)
                Else
                    Dim 部首区 = System.AppDomain.CurrentDomain.BaseDirectory & "Fonts\部首区\" & 汉字转INT(C.汉字) & ".png"
                    If IO.File.Exists(部首区) Then
                        Dim DES As String = EXIF.Img.读PNG(部首区)
                        ' Same decoding as the stroke files: decrypt when there is no space, then
                        ' take the first JSON entry if it is not path markup.
                        If Not 包含空格(DES) Then DES = (New MyDes).decrypt(DES, MyDes.编码类型.Base64).Trim
                        If Left(DES, 1) <> "M" Then DES = JsonConvert.DeserializeObject(Of List(Of 手写字.手写))(DES)(0).矢量
                        BH.Z = C.汉字
                        BH.S.自带 = False
                        BH.S.图像 = 相对地址(部首区)
                        BH.S.数据 = DES
                        部首库.Add(BH)
                    End If
                End If
            Catch
            End Try
        Else
            BH.Z = C.部首
            BH.S.自带 = True
        End If
        Return BH
    End Function
    ''' <summary>
    ''' 返回文字边框
    ''' </summary>
    ''' <returns></returns>
    Private Function 文字边框() As Single
        Select Case M.字样
            Case 0, 模板.实心字样.散点字
                ' Font text uses M.线框; geometry uses a 1024-unit width, e.g. 512 / 64 × 1 = 8
                ' units for 字号 64, half a pixel once scaled down. Other styles get 0.
                Return IIf(W.IsPath = False, M.线框, 512 / M.字号 * M.缩放)
        End Select
        Return 0
    End Function
    Public Shadows Property Img As ImageSource
    ''' <summary>
    ''' When True, the scatter brush uses Img instead of loading the card's scatter image.
    ''' </summary>
    Public Property FromImg As Boolean = False
    ''' <summary>
    ''' Maps the style to a fill brush: solid and block styles use the text color, 空白字 is
    ''' transparent, 空心字 white, 散点字 an image brush.
    ''' </summary>
    Private Function 文字颜色() As Brush
        Select Case M.字样
            Case 模板.实心字样.实心字
                Return M.文字颜色
            Case 模板.实心字样.空白字
                Return 颜色.透明笔刷
            Case 模板.实心字样.散点字
                Try
                    Dim bs As New ImageBrush
                    ' Stretch.None draws the image at its own size, without stretching it to the
                    ' glyph.
                    bs.Stretch = Stretch.None
                    If FromImg Then
                        bs.ImageSource = Img
                    Else
                        bs.ImageSource = BindSource(M.卡片.点阵.图像)
                    End If
                    Return bs
                Catch ex As Exception
                    ' If building the brush fails, the plain text color is used.
                    Return M.文字颜色
                End Try
            Case 模板.实心字样.区块字
                Return M.文字颜色
            Case 模板.实心字样.空心字
                Return 颜色.白色笔刷
            Case Else
                Return M.文字颜色
        End Select
    End Function
    Private Function BindSource(S As String) As ImageSource
        Try
            ' The path is first made absolute by 寻址.转绝对, and leading spaces and slashes are
            ' trimmed; a path that is still not rooted is resolved against the application base.
            S = 寻址.转绝对(S)
            Dim FieldPath As String = S
            FieldPath = FieldPath.TrimStart(New Char() {" "c, "/"c, "\"c})
            '转换为系统文件路径
            If Not IO.Path.IsPathRooted(FieldPath) Then FieldPath = GetPhysicalPath(FieldPath)
            Dim Img As New BitmapImage()
            Img.BeginInit()
            Img.UriSource = New Uri(FieldPath)
            ' OnLoad reads the whole image during EndInit, so the file is not held open
            ' afterwards.
            Img.CacheOption = BitmapCacheOption.OnLoad
            Img.EndInit()
            Return Img
        Catch
            ' On any failure a relative Uri is built from the converted path.
            Return New BitmapImage(New Uri(S, UriKind.Relative))
        End Try
    End Function
    ''' <summary>
    ''' 获取绝对路径
    ''' </summary>
    ''' <param name="relativePath">相对路径</param>
    ''' <returns></returns>
    Public Shared Function GetPhysicalPath(ByVal relativePath As String) As String
        If (String.IsNullOrEmpty(relativePath)) Then Return String.Empty
        '把"/"转换为"\"  
        relativePath = relativePath.Replace("/", "\").Replace("~", String.Empty).Replace("~/", String.Empty)
        relativePath = If(relativePath.StartsWith("\"), relativePath.Substring(1, relativePath.Length - 1), relativePath)
        Return IO.Path.Combine(AppDomain.CurrentDomain.SetupInformation.ApplicationBase, relativePath)
    End Function
    ''' <summary>
    ''' Chooses the geometry string per kind and style; 解析字 and unlisted cases give "", and any
    ''' exception also gives "".
    ''' </summary>
    Private Function 获取矢量() As String
        Try
            Select Case M.状态
                Case 模板.内容类型.手写
                    Select Case M.字样
                        Case 模板.实心字样.区块字
                            Return M.卡片.矢量
                        Case 模板.实心字样.实心字
                            Return M.卡片.手写.矢量
                        Case 模板.实心字样.空心字
                            Return M.卡片.手写.矢量
                        Case 模板.实心字样.散点字
                            Return M.卡片.矢量
                        Case 模板.实心字样.解析字
                            Return ""
                        Case Else
                            Return M.卡片.手写.矢量
                    End Select
                Case 模板.内容类型.矢量
                    Return M.卡片.矢量
                Case 模板.内容类型.图片
                    Return M.卡片.矢量
                Case 模板.内容类型.控笔
                    Return M.卡片.矢量
                Case 模板.内容类型.笔画
                    ' 笔画 trims the stroke string; 笔画0 returns it untrimmed.
                    Return BiHua(0).Trim
                Case 模板.内容类型.笔画0
                    Return BiHua(0)
                Case 模板.内容类型.笔划
                    Select Case M.字样
                        Case 模板.实心字样.区块字
                            Return M.卡片.矢量
                        Case 模板.实心字样.实心字
                            Return 获取笔画字(M.卡片).数据
                        Case 模板.实心字样.散点字
                            ' Scatter 笔划 cells prefer the card's own geometry and fall back to the
                            ' stroke file when it is empty.
                            Return IIf(M.卡片.矢量 = "", 获取笔画字(M.卡片).数据, M.卡片.矢量)
                        Case 模板.实心字样.解析字
                            Return ""
                        Case Else
                            Return 获取笔画字(M.卡片).数据
                    End Select
                Case 模板.内容类型.部首20221109
                    Select Case M.字样
                        Case 模板.实心字样.区块字
                            Return M.卡片.矢量
                        Case 模板.实心字样.实心字
                            Return 获取部首字(M.卡片).S.数据
                        Case 模板.实心字样.散点字
                            Return M.卡片.矢量
                        Case 模板.实心字样.解析字
                            Return ""
                        Case Else
                            Return 获取部首字(M.卡片).S.数据
                    End Select
                Case 模板.内容类型.文本
                    Select Case M.字样
                        Case 模板.实心字样.区块字
                            Return M.卡片.矢量
                        Case 模板.实心字样.散点字
                            Return M.卡片.矢量
                        Case 模板.实心字样.解析字
                            Return ""
                        Case Else
                            Return ""
                    End Select
                Case Else
                    Return ""
            End Select
        Catch ex As Exception

            Return ""
        End Try
    End Function
#End Region
#Region "事件"
    ''' <summary>
    ''' 获取单元事件
    ''' </summary>
    ''' <returns></returns>
    Public Function 获取事件() As 单元事件
        ' The style is checked first: scatter, block, analysis and stroke-trend styles map to
        ' their settings events whatever the kind; only the other styles fall through to the kind.
        Dim 事件内容 As 单元事件 = 单元事件.无
        Select Case M.字样
            Case 实心字样.散点字
                事件内容 = 单元事件.散点设置
            Case 实心字样.区块字
                事件内容 = 单元事件.区块设置
            Case 实心字样.解析字
                事件内容 = 单元事件.解析设置
            Case 实心字样.笔势字
                事件内容 = 单元事件.笔势设置
            Case Else
                Select Case M.状态
                    Case 模板.内容类型.手写
                        事件内容 = 单元事件.手写选择
                    Case 模板.内容类型.控笔
                        事件内容 = 单元事件.控笔选择
                    Case 模板.内容类型.拼音
                        事件内容 = 单元事件.拼音选择
                    Case 模板.内容类型.笔划
                        事件内容 = IIf(M.特格 And M.属性 = 模板.内容属性.独立内容, 单元事件.选择笔画, 单元事件.笔画选择)
                    Case 模板.内容类型.部首
                        事件内容 = 单元事件.部首选择
                    Case 模板.内容类型.图片
                        事件内容 = 单元事件.图片单元
                    Case 模板.内容类型.文本
                        事件内容 = IIf(mFont.Name(M.字体) = "手写字", 单元事件.手写选择, 单元事件.单元输入)
                    Case Else
                        事件内容 = If(mFont.Name(M.字体) = "手写字", 单元事件.手写选择, M.事件)
                End Select
        End Select
        Return 事件内容
    End Function
#End Region
    ''' <summary>
    ''' 矢量字方向
    ''' </summary>
    Private Sub 设置矢量()
        ' Vector and handwriting kinds are flipped vertically and given a bottom offset of 180;
        ' every other kind is reset, so a cell that changes kind does not keep the flip.
        Select Case M.状态
            Case 模板.内容类型.矢量, 模板.内容类型.手写
                W.ScaleY = -1
                W.Pianyi = New Thickness(0, 0, 0, 180)
            Case Else
                W.ScaleY = 1
                W.Pianyi = New Thickness(0)
        End Select
    End Sub
    ''' <summary>
    ''' Name and 控类 of the last drawn grid; SetDi skips unforced redraws while both are unchanged.
    ''' </summary>
    Dim OldDname As String = ""
    Dim Okonglei As DLineS.类型 = DLineS.类型.示例
    Private DoE As New DoEvents
    Public Sub SetDi(Optional 强刷 As Boolean = False)
        ' Unforced calls with an unchanged grid name and 控类 return without drawing.
        If OldDname = M.底格.Name And Not 强刷 And Okonglei = M.控类 Then Exit Sub
        ' 控笔 cells whose grid name is longer than one character are never redrawn here.
        If M.状态 = 模板.内容类型.控笔 And M.底格.Name.Length > 1 Then Exit Sub '控笔字不更新底格
        ' Grid items are laid out in a 1024 by 1024 space.
        Dim QQ = M.底格 : QQ.Dsize = New Size(1024, 1024)
        Select Case M.底格.Name
            ' "自定义" keeps its own item list; every other name is rebuilt from the name and 控类.
            Case "自定义"
            Case Else : QQ.FromName(M.底格.Name, M.控类)
        End Select
        ' The cache is updated before drawing, so if drawing fails, later unforced calls still
        ' skip.
        OldDname = M.底格.Name
        Okonglei = M.控类
        D.Children.Clear()
        For Index1 As Integer = 0 To QQ.Item.Count - 1
            Dim XYZ As New Path
            XYZ.Width = QQ.Dsize.Width
            XYZ.Height = QQ.Dsize.Height
            D.Children.Add(XYZ)
            XYZ.Data = Media.Geometry.Parse(QQ.Item(Index1).数据)
            XYZ.StrokeDashArray = Media.DoubleCollection.Parse(QQ.Item(Index1).虚线)
            ' Items drawn in black or in the adjustable color take the cell's grid color; any
            ' other color is kept.
            XYZ.Stroke = IIf(QQ.Item(Index1).线色.Color = 颜色.黑色笔刷.Color Or QQ.Item(Index1).线色.Color = 颜色.可调笔刷.Color, M.底格颜色, QQ.Item(Index1).线色)
            XYZ.Fill = IIf(QQ.Item(Index1).填充.Color = 颜色.可调笔刷.Color, M.底格颜色, QQ.Item(Index1).填充)
            ' Thickness is scaled to the 1024 space, e.g. 粗细 2 in a 64-wide cell gives 2 × 16 = 32
            ' units; items with 透明 0 get no stroke.
            XYZ.StrokeThickness = IIf(QQ.Item(Index1).透明 = 0, 0, QQ.Item(Index1).粗细 * (1024 / M.尺寸.Width))
            ' 控笔 patterns use each item's own transparency; other grids use the cell's 底格透明.
            XYZ.Opacity = IIf(M.状态 = 模板.内容类型.控笔, QQ.Item(Index1).透明 / 100, M.底格透明 / 100)
            XYZ = Nothing
        Next
        QQ = Nothing
    End Sub
    Public Sub SetDcolor()
        ' Recolors the existing paths without rebuilding them; line widths are kept.
        For Each x In D.Children
            Dim W As Path = x
            W.Stroke = M.底格颜色
            W.Opacity = M.底格透明 / 100
            ' Only grids whose names start with "ZZ" or "FF" are filled; the others get their fill
            ' cleared.
            W.Fill = IIf(Left(M.底格.Name, 2) = "ZZ" Or Left(M.底格.Name, 2) = "FF", M.底格颜色, Nothing)
        Next
    End Sub
    Public Sub SetBcolor()
        B.BorderBrush = M.线框颜色
        B.Opacity = M.线框透明 / 100
        ' Applies the border settings without touching the grid or the background.
        B.BorderThickness = M.边框
    End Sub
    Public Sub SetBD()
        设置边框底格()
    End Sub
    Private Sub BD_可否执行(v As Boolean)
        设置边框底格()
        RaiseEvent 返回指令(单元事件.显示提示, New 事件内容(0, "正在进行边框底格的绘制,请稍后……"))
    End Sub
    Private Sub 设置边框底格()
        ' Border, background, then a forced grid redraw.
        B.BorderThickness = M.边框
        B.BorderBrush = M.线框颜色
        B.Opacity = M.线框透明 / 100
        MainGrid.Background = M.背景颜色
        SetDi(True)
    End Sub
    Public Sub SetWY()
        ' Offsets are fractions of the cell size, e.g. 位移.Left 0.1 in an 80-wide cell gives an
        ' 8-pixel margin; the same margins go to P, W and 手写组, while J is not moved.
        P.Margin = New Thickness((M.位移.Left) * M.尺寸.Width, (M.位移.Top) * M.尺寸.Height, (M.位移.Right) * M.尺寸.Width, (M.位移.Bottom) * M.尺寸.Height)
        W.Margin = New Thickness((M.位移.Left) * M.尺寸.Width, (M.位移.Top) * M.尺寸.Height, (M.位移.Right) * M.尺寸.Width, (M.位移.Bottom) * M.尺寸.Height)
        手写组.Margin = New Thickness((M.位移.Left) * M.尺寸.Width, (M.位移.Top) * M.尺寸.Height, (M.位移.Right) * M.尺寸.Width, (M.位移.Bottom) * M.尺寸.Height)
    End Sub
    ''' <summary>
    ''' Returns stroke geometry around the cursor 落笔, with stroke n stored at 分笔(n - 1). For 单笔 with
    ''' 落笔 3, jia -1 gives index 2 (the current stroke) and jia 1 gives index 3 (the next one).
    ''' </summary>
    Private Function BiHua(Optional jia As Integer = 0) As String
        Dim Q As String = ""
        Try
            Select Case M.形态
                Case 模板.笔画形态.单笔
                    If jia < 0 Then
                        Q = M.卡片.笔顺.分笔(M.卡片.笔顺.落笔 - 1)
                    Else
                        If jia = 2 Then
                            Q = M.卡片.笔顺.分笔(M.卡片.笔顺.落笔 - 2)
                        Else
                            If jia = 1 Then
                                Dim QQ = M.卡片.笔顺.落笔
                                Q = M.卡片.笔顺.分笔(QQ)
                            Else
                                Q = M.卡片.笔顺.分笔(M.卡片.笔顺.落笔 - 1)
                            End If
                        End If
                    End If
                Case 模板.笔画形态.底加
                    ' 底加 concatenates strokes 起笔..落笔 and returns nothing once the cursor passes
                    ' the stroke count.
                    If M.卡片.笔顺.落笔 > M.卡片.笔顺.笔画 Then
                        Q = ""
                    Else
                        For Index1 As Integer = M.卡片.笔顺.起笔 To M.卡片.笔顺.落笔
                            Dim QQ = M.卡片.笔顺.分笔(Index1 - 1)
                            Q += QQ
                        Next
                    End If
                Case 模板.笔画形态.例字
                    Q = M.卡片.笔顺.全笔
                Case 模板.笔画形态.叠加
                    Q = M.卡片.笔顺.全笔
                Case Else
                    If jia = 0 Then
                        ' Other shapes with jia 0 concatenate strokes 起笔 through 落笔; jia 2 shifts
                        ' that range one stroke earlier, and a negative jia takes the single
                        ' stroke at 落笔 + jia.
                        For Index1 As Integer = M.卡片.笔顺.起笔 To M.卡片.笔顺.落笔
                            Dim QQ = M.卡片.笔顺.分笔(Index1 - 1)
                            Q += QQ
                        Next
                    Else
                        If jia < 0 Then
                            Dim WS = M.卡片.笔顺.落笔 + (jia)
                            Q = M.卡片.笔顺.分笔(WS)
                        Else
                            If jia = 1 Then
                                Dim QQ = M.卡片.笔顺.落笔
                                Q = M.卡片.笔顺.分笔(QQ)
                            Else
                                If jia = 2 Then
                                    For Index1 As Integer = M.卡片.笔顺.起笔 To M.卡片.笔顺.落笔
                                        Dim QQ = M.卡片.笔顺.分笔(Index1 - 2)
                                        Q += QQ
                                    Next
                                Else
                                    Q = M.卡片.笔顺.分笔(M.卡片.笔顺.落笔)
                                End If
                            End If
                        End If
                    End If
            End Select
            ' A result of "Z" counts as empty; an out-of-range index, e.g. 落笔 0 with jia -1, ends
            ' in the Catch and also gives "".
            Q = IIf(Q = "Z", "", Q)
        Catch ex As Exception
            Q = ""
        End Try
        Return Q
    End Function
    ''' <summary>
    ''' Concatenates the strokes after the cursor, e.g. 落笔 2 and 笔画 5 give 分笔(2) through 分笔(4); with
    ''' the cursor at or past the end, the full stroke set is returned.
    ''' </summary>
    Private Function 余划() As String
        Dim ST As String = ""
        Try
            If M.卡片.笔顺.落笔 < M.卡片.笔顺.笔画 Then
                For Index1 As Integer = M.卡片.笔顺.落笔 + 1 To M.卡片.笔顺.笔画
                    Dim QQ = M.卡片.笔顺.分笔(Index1 - 1)
                    ST += QQ
                Next
            Else
                ST = M.卡片.笔顺.全笔
            End If
        Catch ex As Exception

            ST = ""
        End Try
        Return IIf(ST = "Z", "", ST)
    End Function
#Region "单元输入"
    ''' <summary>
    ''' Opens an inline editor in Tbox with the cell's font and size; it takes focus once loaded and
    ''' commits when it loses focus.
    ''' </summary>
    Public Sub 单元输入()
        Dim TextD As Controls.TextBox
        TextD = New Controls.TextBox
        AddHandler TextD.Loaded, AddressOf txtbox_Loaded
        AddHandler TextD.LostFocus, AddressOf T_LostFocus
        ControlAttachProperty.SetLwidth(TextD, 0)
        TextD.Width = Me.Width
        TextD.HorizontalContentAlignment = HorizontalAlignment.Center
        TextD.Text = M.卡片.汉字
        TextD.SelectionStart = 2
        TextD.FontSize = M.字号 * M.缩放
        TextD.FontFamily = M.字体
        TextD.Visibility = Visibility.Visible
        Tbox.Children.Add(TextD)
    End Sub
    Private Sub T_LostFocus(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Only the first character of the trimmed text is kept, padded so that empty input becomes
        ' a space, e.g. "好人" gives "好".
        Dim 汉字 = Left(CType(sender, TextBox).Text.Trim & "   ", 1)
        Dim DB As New Dbconn
        ' The whole card is replaced from the database; the card number and the page number from M
        ' are carried over.
        M.卡片 = DB.GetLite("T_LostFocus", 汉字, M.卡片.编号, 0, 2)
        M.卡片.页码 = M.页码
        SetCon("T_TextChanged")
        RaiseEvent 返回指令(单元事件.单元输入, New 事件内容(M.编号, 序号, JsonConvert.SerializeObject(M)))
        ' The editor is removed only after the host has been told, so each edit session ends with
        ' its own TextBox removed.
        Tbox.Children.Clear()
    End Sub
    Private Sub txtbox_Loaded(sender As Object, e As System.Windows.RoutedEventArgs)
        CType(sender, TextBox).Focus()
    End Sub
#End Region
    Private Uptimes As Integer = 0
    ''' <summary>
    ''' Modifiers are checked in a fixed order: left Ctrl toggles this cell, left Shift selects its
    ''' column, right Shift its row, right Ctrl its group, and no modifier asks the host to clear
    ''' the multi-selection.
    ''' </summary>
    Private Sub MainGrid_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Uptimes += 1
        Dim ST As New 事件内容
        ST.编号 = M.编号 : ST.信息 = JsonConvert.SerializeObject(M)
        If 可选 Then
            If Keyboard.IsKeyDown(Key.LeftCtrl) Then
                If 选中 = False Then
                    Cbox.Visibility = Visibility.Visible : 选中 = True
                    RaiseEvent 返回指令(单元事件.一次多选, ST)
                Else
                    Cbox.Visibility = Visibility.Collapsed : 选中 = False
                    RaiseEvent 返回指令(单元事件.多选减一, ST)
                End If
            Else
                If Keyboard.IsKeyDown(Key.LeftShift) Then
                    If 选中 = False Then
                        Cbox.Visibility = Visibility.Visible : 选中 = True
                        ST.编号 = M.编号
                        RaiseEvent 返回指令(单元事件.一次整列, ST)
                    End If
                Else
                    If Keyboard.IsKeyDown(Key.RightShift) Then
                        If 选中 = False Then
                            Cbox.Visibility = Visibility.Visible : 选中 = True
                            ST.编号 = M.编号
                            RaiseEvent 返回指令(单元事件.一次整行, ST)
                        End If
                    Else
                        If Keyboard.IsKeyDown(Key.RightCtrl) Then
                            ST.编号 = M.编号
                            ' Group selection leaves Cbox and 选中 unchanged.
                            RaiseEvent 返回指令(单元事件.一次整组, ST)
                        Else
                            RaiseEvent 返回指令(单元事件.取消多选, ST)
                        End If
                    End If
                End If
            End If
        Else
            ' Cells that cannot be selected only hide the checkbox.
            Cbox.Visibility = Visibility.Hidden
        End If
    End Sub
    ''' <summary>
    ''' Selects the cell from code and reports it like a left-Ctrl click.
    ''' </summary>
    Public Sub 状态选中()
        Dim ST As New 事件内容
        ST.编号 = M.编号 : ST.信息 = JsonConvert.SerializeObject(M)
        Cbox.Visibility = Visibility.Visible : 选中 = True
        RaiseEvent 返回指令(单元事件.一次多选, ST)
    End Sub
    Public Sub 非选择态()
        ' Clears the selection silently, without raising an event.
        Cbox.Visibility = Visibility.Hidden : 选中 = False
        失焦()
    End Sub
    Public Sub 取消多选()
        ' Runs when Cbox is Visible or Collapsed; only Hidden skips it.
        If Cbox.Visibility <> Visibility.Hidden Then
            Cbox.Visibility = Visibility.Hidden : 选中 = False
            Dim ST As New 事件内容
            ST.编号 = M.编号 : ST.信息 = JsonConvert.SerializeObject(M)
            RaiseEvent 返回指令(单元事件.多选减一, ST)
            失焦()
        End If
    End Sub

    Private Sub MainGrid_MouseEnter(sender As Object, e As MouseEventArgs)
        Dim ST As New 事件内容
        ST.编号 = M.编号 : ST.信息 = JsonConvert.SerializeObject(M)
        If Not 可选 Then Cbox.Visibility = Visibility.Collapsed
    End Sub
    Public Sub 水平镜像(X As Boolean)
        ' The mirror is applied to icon, P, J and Tbox; W and 手写组 are not transformed here.
        icon.LayoutTransform = New ScaleTransform(IIf(X, -1, 1), 1)
        P.LayoutTransform = New ScaleTransform(IIf(X, -1, 1), 1)
        J.LayoutTransform = New ScaleTransform(IIf(X, -1, 1), 1)
        Tbox.LayoutTransform = New ScaleTransform(IIf(X, -1, 1), 1)
    End Sub
    ''' <summary>
    ''' 使得单元格获得焦点
    ''' </summary>
    Private Sub DWB_MouseEnter(sender As Object, e As MouseEventArgs) Handles Me.MouseEnter
        ' The hover highlight replaces the border and adds a shadow; 失焦 restores both from M when
        ' the mouse leaves.
        If Me.焦点 Then
            Dim ds As New DropShadowEffect
            ds.Direction = 0
            ds.BlurRadius = 5
            ds.ShadowDepth = 0
            ds.Color = 颜色.中国.花白
            B.Effect = ds
            B.BorderBrush = 颜色.笔刷(颜色.中国.黯)
            B.Opacity = 1
            B.BorderThickness = New Thickness(1)
            鼠标提示()
        End If
    End Sub
    Private Sub DWB_MouseLeave(sender As Object, e As MouseEventArgs) Handles Me.MouseLeave
        失焦()
    End Sub
    Private Sub 失焦()
        B.BorderBrush = M.线框颜色
        B.Opacity = M.线框透明 / 100
        B.BorderThickness = M.边框
        B.Effect = Nothing
    End Sub
    Public Property 提示 As String = "双击可进行文本编辑"
    Private Sub 鼠标提示()
        ' Modifier hints take priority; otherwise the hint depends on kind and style, and when
        ' none matches the previous value of 提示 is kept.
        If Keyboard.IsKeyDown(Key.LeftShift) Then
            提示 = "点击选择整列,进入单元格设置状态"
        ElseIf Keyboard.IsKeyDown(Key.RightShift) Then
            提示 = "点击选择整行,进入单元格设置状态"
        ElseIf Keyboard.IsKeyDown(Key.LeftCtrl) Then
            提示 = "点击选择单元格,进入单元格设置状态"
        Else
            提示 = IIf(M.状态 = 模板.内容类型.手写, "双击鼠标弹出文字采集窗口",
               IIf(M.字样 = 模板.实心字样.散点字, "双击弹出散点设置窗口",
               IIf(M.字样 = 模板.实心字样.区块字, "双击弹出区块设置窗口",
               IIf(M.字样 = 模板.实心字样.解析字, "双击弹出解析设置窗口", 提示))))
        End If
        ' An empty hint or ":" shows no tooltip.
        MainGrid.ToolTip = IIf(提示 = "" Or 提示 = ":", Nothing, 提示)
    End Sub
End Class
