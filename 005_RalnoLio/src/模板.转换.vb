' Builds and converts the cell records (单元) of a 模板 row. 特殊 and 特殊201011 start from row (行)
' defaults and let a matching special cell (特格) override them. Both turn the special cell into a
' 单元 through 特格转单元, then take each property from it only when it differs from its default value.
' 特格取值 applies the same overrides directly onto an existing cell's M. The enum helpers map font
' names, style names, content types and events, and they decide the event and content type
' whenever a cell leaves them unset.
Imports System.ComponentModel
Imports System.Windows
Imports CyvoTo
Partial Public Class 模板
    Inherits 基件

#Region "默认单元方法"

    ''' <summary>将特格转为单元，“♋”转为底字，其他属性取自底字，位移在右下角汉字处直接取特格的位移属性，否则取单元的；变体汉字属性与特格一致
    ''' </summary>
    ''' <param name="D">底字</param>
    ''' <param name="L">行</param>
    Public Shared Function 特殊(ByVal D As 字卡, ByVal L As 行, ByVal Cli As List(Of Card)) As 单元
        ' Looks up the special cell whose 编号 matches the base card. A result of -1 selects the
        ' plain row-default branch below.
        Dim i As Integer = L.特殊格.FindIndex(Function(x) x.编号 = D.编号)
        Dim De As New 单元
        Try
            If i >= 0 Then
                ' The special cell is converted first so that each property below can be compared
                ' with its default. Where it still holds the default, the base card or the row
                ' supplies the value.
                Dim Te As 单元 = 特格转单元(L.特殊格(i))
                With De
                    .状态 = IIf(Te.状态 = 内容类型.未知, L.元素, Te.状态)
                    .底格 = IIf(Te.底格.Name = "默认格", D.底格, Te.底格)

                    With .卡片
                        .汉字 = IIf(Te.卡片.汉字 = 原始字, D.卡片.汉字, Te.卡片.汉字)
                        .图片 = Te.卡片.图片
                        .矢量 = Te.卡片.矢量
                    End With
                    ' Only the Left edge is compared with 默认位移, so a special offset that differs
                    ' from it only in Top still falls back to the row's 位移.
                    .位移 = IIf(Te.位移.Left = 默认位移.Left, L.位移, Te.位移)
                    .字体 = IIf(Te.字体.Source = 字库.默认字体.Source, D.字体, Te.字体)
                    ' After 字样, 示例字 forces text transparency 100 and a black brush whatever the
                    ' special cell holds. The 可调笔刷 colour counts as unset and yields the base
                    ' card's colour.
                    .字样 = IIf(Te.字样 = 实心字样.默认字, D.字样, Te.字样)
                    .字号 = IIf(Te.字号 = 原始字号, D.字号, Te.字号)
                    '文字透明
                    .文字透明 = IIf(Te.字样 = 实心字样.示例字, 100, IIf(Te.文字透明 = 默认字透, L.文字透明度, Te.文字透明))
                    .文字颜色 = IIf(Te.字样 = 实心字样.示例字, 颜色.黑色笔刷, IIf(Te.文字颜色.Color = 颜色.可调笔刷.Color, D.文字颜色, Te.文字颜色))
                    .背景颜色 = IIf(Te.背景颜色.Color = 颜色.可调笔刷.Color, L.背景颜色, Te.背景颜色)
                    .控类 = Te.控类
                    ' 控类 is copied without a fallback, while an event of 无 inherits the base
                    ' card's event.
                    .事件 = IIf(Te.事件 = 单元事件.无, D.事件, Te.事件)
                End With
            Else
                ' With no special cell, every property comes from the row. The card's handwriting
                ' image, vector and character are read from Cli by the cell's 文号.
                With De
                    .状态 = L.元素
                    .底格 = L.底格
                    .底格透明 = L.底格透明度
                    .底格颜色 = L.底格颜色
                    .字体 = L.字体
                    '字号
                    .字号 = L.字号
                    '字样
                    .字样 = L.字样
                    '尺寸
                    .尺寸 = L.尺寸
                    '暂时只读文本
                    .卡片.手写.图像 = 替换.提取(Cli, .文号).手写.图像
                    .卡片.矢量 = 替换.提取(Cli, .文号).矢量
                    .卡片.汉字 = 替换.提取(Cli, .文号).汉字
                    '文字透明
                    .文字透明 = L.文字透明度
                    '文字颜色
                    .文字颜色 = L.文字颜色

                    .位移 = L.位移
                    .线框透明 = L.线框透明度
                    .线框颜色 = L.线框颜色
                    .背景颜色 = L.背景颜色
                    ' A row event of 无 is derived from the row's 字样 and 元素, so 散点字 or 区块字 rows get
                    ' their setting events.
                    .事件 = IIf(L.事件 = 单元事件.无, 字样类型转单元事件(L.字样, L.元素), L.事件)

                End With
            End If
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the caller may receive a partly filled cell.
            CyvoTo.Tlog.输出(ex)
        End Try
        Return De
    End Function

    ''' <summary>
    ''' 根据vba代码0文钢笔生字
    ''' </summary>
    Public Shared Function 特殊201011(ByVal id As Integer, ByVal M As 行) As 单元
        ' The raw id is split and recomposed through 数据.编号, and special cells are matched on the
        ' recomposed form.
        Dim gId = New 数据.编号()
        gId.分解(id)

        Dim Tg As 特格 = M.特殊格.Find(Function(x) x.编号 = gId.合成)
        Dim G As 单元 = If(Tg Is Nothing, Nothing, 特格转单元(Tg))

        Dim isSpe As Boolean = IIf(G Is Nothing, False, True) '特格是否存在

        ' A missing special cell is replaced by an empty 单元. IIf evaluates both branches, so the
        ' expressions below read G's members even when isSpe is False.
        G = IIf(isSpe, G, New 单元) '对应位的特格不存在，生成个空的

        Dim Dw As New 单元

        Dim dv As String = ""

        ' The first entry of the row's 音画 supplies the character. With no entries, dv stays an
        ' empty string.
        If M.音画.Count > 0 Then dv = M.音画.First.汉字
        Try
            With Dw
                .Id = id
                ' A special cell of content type 控笔 always keeps the row's 底格. Other special cells
                ' keep their own unless it is named 默认格.
                .底格 = IIf(isSpe, IIf(G.状态 <> 内容类型.控笔, IIf(G.底格.Name = "默认格", M.底格, G.底格), M.底格), M.底格)

                .底格透明 = IIf(isSpe, G.底格透明, M.底格透明度)
                .底格颜色 = IIf(isSpe, G.底格颜色, M.底格颜色)
                .字体 = IIf(isSpe, IIf(G.字体.Source = 字库.默认字体.Source, M.字体, G.字体), M.字体)
                .字号 = IIf(isSpe, G.字号, M.字号)

                .字样 = IIf(isSpe, G.字样, M.字样)

                .卡片.汉字 = IIf(G.卡片.汉字 = 原始字, dv, G.卡片.汉字)

                ' 示例字 gives 100. A special cell gives 0 for 空白字 and the row's transparency
                ' otherwise. Without a special cell, the row's transparency is used when 替换.数字在序列
                ' places id in M.可调 or when 可调 is "-1", and 0 otherwise. So only listed positions
                ' show text.
                .文字透明 = IIf(.字样 = 实心字样.示例字, 100, IIf(isSpe, IIf(.字样 = 实心字样.空白字, 0, M.文字透明度), IIf(替换.数字在序列(id, M.可调), M.文字透明度, IIf(M.可调 = "-1", M.文字透明度, 0))))

                ' Here 示例字 gets the adjustable brush, whereas 特殊 and 特格取值 give it black.
                .文字颜色 = IIf(.字样 = 实心字样.示例字, 颜色.可调笔刷, IIf(isSpe, IIf(G.文字颜色.Color = 颜色.可调笔刷.Color, M.文字颜色, G.文字颜色), M.文字颜色))

                .边框 = IIf(isSpe, G.边框, M.边框)
                .线框透明 = IIf(isSpe, G.线框透明, M.线框透明度)
                .线框颜色 = IIf(isSpe, G.线框颜色, M.线框颜色)
                .背景颜色 = IIf(isSpe, G.背景颜色, M.背景颜色)

                ' Status and event both follow the chosen 字样. With 散点字 or 区块字 the status becomes
                ' 矢量 and the event a setting event, regardless of the stored status.
                .状态 = 字样类型转内容类型(IIf(isSpe, G.字样, M.字样), IIf(isSpe, G.状态, M.元素))
                .事件 = 字样类型转单元事件(IIf(isSpe, G.字样, M.字样), IIf(isSpe, G.状态, M.元素))

            End With

        Catch ex As Exception
            CyvoTo.Tlog.输出(ex)
        End Try
        Return Dw


    End Function

#End Region

#Region "特格数据处理"

    ''' <summary>
    ''' Overlays T onto 单元格.M in place and returns that same object. Values of T equal to their
    ''' defaults keep what M already held.
    ''' </summary>
    Public Shared Function 特格取值(ByVal T As 单元, ByVal 单元格 As DWB) As 单元
        With 单元格
            Try
                With .M
                    .Id = T.Id
                    .底格 = IIf(T.底格.Name = "默认格", 单元格.M.底格, T.底格)
                    .底格透明 = T.底格透明
                    .底格颜色 = T.底格颜色
                    .字体 = IIf(T.字体.Source = 字库.默认字体.Source, 单元格.M.字体, T.字体)
                    .字号 = IIf(T.字号 = 原始字号, 单元格.M.字号, T.字号)
                    .字样 = IIf(T.字样 = 实心字样.默认字, 单元格.M.字样, T.字样)
                    ' The 原始字 sentinel keeps the cell's current character.
                    .卡片.汉字 = IIf(T.卡片.汉字 = 原始字, 单元格.M.卡片.汉字, T.卡片.汉字)
                    '文字透明
                    .文字透明 = IIf(T.字样 = 实心字样.示例字, 100, IIf(.字样 = 实心字样.空白字, 0, T.文字透明))
                    '文字颜色
                    .文字颜色 = IIf(T.字样 = 实心字样.示例字, 颜色.黑色笔刷, IIf(T.文字颜色.Color = 颜色.可调笔刷.Color, 单元格.M.文字颜色, T.文字颜色))
                    ' Vector, picture and analysis are copied without any default check, so an
                    ' empty value in T clears the cell's.
                    .卡片.矢量 = T.卡片.矢量
                    .卡片.图片 = T.卡片.图片
                    .卡片.解析 = T.卡片.解析
                    .线框透明 = T.线框透明
                    .线框颜色 = T.线框颜色
                    ' 可调笔刷 (a pick's special cell) keeps the cell's background, as 模板.特殊 does.
                    .背景颜色 = IIf(T.背景颜色.Color = 颜色.可调笔刷.Color, 单元格.M.背景颜色, T.背景颜色)
                    .状态 = T.状态
                    ' 字样 and 状态 were overwritten above, so a 无 event is derived from T's resolved
                    ' values rather than the cell's earlier ones.
                    .事件 = IIf(T.事件 = 单元事件.无, 字样类型转单元事件(单元格.M.字样, 单元格.M.状态), T.事件)
                End With
            Catch ex As Exception
                CyvoTo.Tlog.输出(ex)
            End Try

            Return 单元格.M
        End With
    End Function

    ''' <summary>
    ''' True when at least one special cell in the list carries this 编号.
    ''' </summary>
    Public Shared Function 编号在特格(ByVal 编号 As Long, ByVal 特 As List(Of 特格)) As Boolean
        Return If(特.FindIndex(Function(x) x.编号 = 编号) >= 0, True, False)
    End Function

#End Region


#Region "行数据处理"
    ''' <summary>选取一段音画，一般用于行元素，取需要的个数
    ''' </summary>
    ''' <param name="位">需要音画的个数</param>
    ''' <param name="起">起始的位置从0开始</param>
    ''' <param name="源">源音画</param>
    ''' <returns>新的音画</returns>
    Public Shared Function 音画赋值(ByVal 位 As Integer, ByVal 起 As Integer, ByVal 源 As List(Of Card)) As List(Of Card)
        ' The result always holds exactly 位 entries. For example, 位=3, 起=2 and a source of 4 gives
        ' 源(2), 源(3) and a new blank Card. A 位 of 0 or less gives an empty list.
        Dim Cs As New List(Of Card)
        For i As Integer = 0 To 位 - 1
            Cs.Add(New Card)
            If 起 + i < 源.Count Then
                ' Cards within range are taken from the source itself, not newly built.
                Cs(i) = 源(起 + i)
            End If
        Next
        Return Cs
    End Function

    ''' <summary>
    ''' Wraps the text as a one-item list numbered 1.
    ''' </summary>
    Public Shared Function 行附加(ByVal s As String) As List(Of 附加内容)
        Dim j As New List(Of 附加内容)
        Dim Yt As New 附加内容
        Yt.标号 = 1
        Yt.内容 = s
        j.Add(Yt)
        Return j
    End Function

    ''' <summary>
    ''' Joins the options' integer values with commas, for example 2 and 5 give "2,5". An empty list
    ''' gives "".
    ''' </summary>
    Public Shared Function 选项集(ByVal 列表 As List(Of 单元选项)) As String
        Dim ja As String = ""
        For i = 0 To 列表.Count - 1
            Dim m As Integer = 列表(i)
            ja = IIf(i = 0, m, ja & "," & m)
        Next
        Return ja
    End Function

#End Region


#Region "枚举转换"

    ''' <summary>
    ''' Unrecognised names, including an empty one, fall back to 正楷. 笔画 is the only name served from
    ''' 字库 instead of 字体库.
    ''' </summary>
    Public Shared Function 名称转字体(ByVal Z As String) As Media.FontFamily
        Dim Mz As Media.FontFamily
        Select Case Z
            Case "楷书"
                Mz = 模板.字体库.正楷
            Case "行书"
                Mz = 模板.字体库.行书
            Case "行楷书"
                Mz = 模板.字体库.行楷
            Case "隶书"
                Mz = 模板.字体库.隶书
            Case "笔画"
                Mz = 模板.字库.单笔
            Case "控笔"
                Mz = 模板.字体库.控笔
            Case "手写"
                Mz = 模板.字体库.手输
            Case Else
                Mz = 模板.字体库.正楷
        End Select
        Return Mz
    End Function

    ''' <summary>
    ''' Parses the integer's text into the enum and returns its name. An integer with no named
    ''' member comes back as its digits.
    ''' </summary>
    Public Shared Function 枚举名(Of 枚举类)(ByVal 枚举值 As Integer) As String
        Return [Enum].Parse(GetType(枚举类), 枚举值.ToString).ToString
    End Function

    Public Shared Function 内容类型转单元事件(ByVal i As 模板.内容类型) As 模板.单元事件
        Select Case i
            Case 模板.内容类型.笔划
                Return 模板.单元事件.笔画选择
            Case 模板.内容类型.图片
                Return 模板.单元事件.整体输入
            Case 模板.内容类型.控笔
                Return 模板.单元事件.控笔选择
            Case 模板.内容类型.手写
                Return 模板.单元事件.手写选择
            Case 模板.内容类型.字母
                Return 模板.单元事件.字母选择
        End Select
        ' Every content type not listed above, 文本 included, maps to 整体输入.
        Return 模板.单元事件.整体输入
    End Function

    Public Shared Function 字样类型转单元事件(ByVal i As 模板.实心字样, ByVal c As 模板.内容类型) As 模板.单元事件
        Select Case i
            Case 模板.实心字样.散点字
                Return 模板.单元事件.散点设置
            Case 模板.实心字样.区块字
                Return 模板.单元事件.区块设置
        End Select

        ' 散点字 and 区块字 take precedence. Every other style defers to the content type.
        Return 内容类型转单元事件(c)
    End Function
    ''' <summary>
    ''' 字样决定的内容，有些常量控件不变，释放字用手写艺术
    ''' </summary>
    Public Shared Function 字样类型转内容类型(ByVal 字样 As 模板.实心字样, ByVal 内容 As 模板.内容类型, Optional ByVal 锁定 As 模板.锁定状态 = 锁定状态.可调) As 内容类型
        ' Both point-based styles force 矢量 content whatever the stored type is.
        Select Case 字样
            Case 模板.实心字样.散点字
                Return 模板.内容类型.矢量
            Case 模板.实心字样.区块字
                Return 模板.内容类型.矢量
            Case Else
                Select Case 内容
                    Case 模板.内容类型.手写
                        Select Case 锁定
                            ''0.可调不变 1.难调只显图片 2.若调则是艺术字
                            Case 模板.锁定状态.可调
                                ' Handwriting shows as a picture only while 可调; any other lock
                                ' state falls through to 矢量.
                                Return 模板.内容类型.图片

                        End Select
                        Return 模板.内容类型.矢量
                    Case Else
                        Return 内容
                End Select
        End Select
    End Function

#End Region


#Region "单元原件和特格的转换"
    ''' <summary>
    ''' 多用于生成控笔模板数据时，从德文土八等数据转换为模板的单元属性，但对缺点特格不适用（特格数组的每位可有缺数）
    ''' </summary>
    Public Shared Function 特格转单元(li As List(Of 特格)) As List(Of 单元)
        ' Produces one 单元 per 特格 in list order, using 编号 for both Id and 编号. The background is
        ' taken as stored, and no 底格 transparency or colour is set.
        Dim Eli As New List(Of 单元)
        For i As Integer = 0 To li.Count - 1 Step 1
            Dim B As New 单元 With {.Id = li(i).编号,
                                    .编号 = li(i).编号,
                                    .底格 = DLineS.FromData(li(i).格子),
                                    .边框 = li(i).边框,
                                    .背景颜色 = li(i).背色,
                                    .状态 = li(i).状态,
                                    .形态 = li(i).形态
                         }
            With B
                ' The offset becomes a Thickness with negated right and bottom, which shifts the
                ' content without resizing it. For example, X=4 and Y=-2 give (4,-2,-4,2).
                .位移 = New Thickness(li(i).位移.X, li(i).位移.Y, -li(i).位移.X, -li(i).位移.Y)
                .事件 = li(i).事件

                .字体 = li(i).字体
                .字样 = li(i).字样
                .文字透明 = li(i).字透
                .文字颜色 = li(i).字色
                .字号 = li(i).字号
                .控类 = li(i).控类
                .规则 = li(i).规则

                .属性 = li(i).属性

                With .卡片
                    .矢量 = li(i).矢量
                    .图片 = li(i).图片
                    .汉字 = li(i).文字
                    .笔顺 = li(i).笔划
                    .解析.图像 = li(i).解析
                    .笔势 = li(i).笔势
                    .手写 = li(i).手写
                End With
            End With
            Eli.Add(B)

        Next
        Return Eli
    End Function
    ''' <summary>
    ''' 生成初始模板数据，主要用于特格的生成，特格转单元（字卡 = 特殊（字卡，行，卡库））
    ''' </summary>
    ''' <param name="G">0型特格</param>
    Public Shared Function 特格转单元(G As 特格) As 单元
        ' Unlike the list overload, the background brush is built from 背透 and 背色, and the 底格 and
        ' 底字 colours and transparency are copied.
        Dim B As New 单元 With {.Id = G.编号,
                                .编号 = G.编号,
                                .底格 = DLineS.FromData(G.格子),
                                .边框 = G.边框,
                            .底格透明 = G.格透,
                            .底格颜色 = G.格色,
                            .背景颜色 = 颜色.笔刷(G.背透, G.背色, False),
                                    .状态 = G.状态,
                                    .形态 = G.形态}

        With B.卡片
            .图片 = G.图片
            .矢量 = G.矢量
            .解析.图像 = G.解析
        End With


        With B
            ' Same shift-only offset as the list overload.
            .位移 = New Thickness(G.位移.X, G.位移.Y, -G.位移.X, -G.位移.Y)
            .事件 = G.事件
            .规则 = G.规则
            .字体 = G.字体
            .字样 = G.字样
            .文字透明 = G.字透
            .文字颜色 = G.字色
            .字号 = G.字号
            .控类 = G.控类
            .卡片.笔顺 = G.笔划
            .底字颜色 = G.底色
            .底字透明 = G.底透
            .叠加 = G.叠加
            .属性 = G.属性

            With .卡片
                .汉字 = G.文字
                .矢量 = G.矢量
                .图片 = G.图片
                .汉字 = G.文字
                .笔顺.默认 = G.笔划.默认
                .笔顺.起笔 = G.笔划.起笔
                .笔顺.落笔 = G.笔划.落笔
                .解析.图像 = G.解析
                .笔势 = G.笔势
                .手写 = G.手写
                .点阵 = G.点阵
            End With
        End With
        Return B
    End Function
#End Region


#Region "数据转属性"

    ''' <summary>
    ''' Both "空白区" and "空白字" give 空白字. Any unknown text gives 实心字.
    ''' </summary>
    Public Shared Function 字样转换(ByVal s As String) As 实心字样
        Select Case s
            Case "示例字"
                Return 实心字样.示例字
            Case "描红字"
                Return 实心字样.描红字
            Case "半透字"
                Return 实心字样.半透字
            Case "实心字"
                Return 实心字样.实心字
            Case "空心字"
                Return 实心字样.空心字
            Case "散点字"
                Return 实心字样.散点字
            Case "空白区", "空白字"
                Return 实心字样.空白字
            Case "区块字"
                Return 实心字样.区块字
            Case "解析字"
                Return 实心字样.解析字
            Case Else
                Return 实心字样.实心字
        End Select
    End Function

    ''' <summary>
    ''' Only 可调 cells change: 实心字, 半透字, 空心字 and 描红字 collapse to 实心字. Locked cells and every other
    ''' style return unchanged.
    ''' </summary>
    Public Shared Function 锁定格过滤(ByVal c As 单元) As 单元

        If c.锁定 <> 锁定状态.可调 Then
            Return c
        Else
            Select Case c.字样
                Case 实心字样.实心字, 实心字样.半透字, 实心字样.空心字, 实心字样.描红字
                    c.字样 = 实心字样.实心字
                Case Else
                    Return c
            End Select

        End If
        Return c
    End Function
#End Region

    ''' <summary>
    ''' 控笔类开启使用，把单元的汉字型框架放到底格，对于楷书的底格单元是默认放置，其他的使用手动匹配楷书的底格
    ''' </summary>
    ''' <param name="元素">根据单元的元素不同赋值不同的默认底格</param>
    Public Shared Sub 单元赋值(ByVal 单元 As DWB, ByVal 序号 As Integer, ByVal 库 As CardLI, Optional ByVal 元素 As 内容类型 = 内容类型.文本)
        ' Fetches the card at 序号 from the library. It then records 序号 as the cell's 文号 and the
        ' card as its 卡片, for use by 特殊's row-default branch.
        Dim k As Card = 替换.提取(库.LI, 序号)

        单元.M.文号 = 序号
        单元.M.卡片 = k

    End Sub
End Class
