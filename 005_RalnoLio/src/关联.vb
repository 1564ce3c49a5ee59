' Resolves the display properties of a template element (a row, stroke-order cell, graphic or
' text) against a current row M, so that one template can be repeated for many cells and pages.
' Each element carries a list of links, and for each property the presence of a link of the
' matching kind decides whether the value comes from M, is scaled from M, or stays the element's
' own. The content extractors cut a slice of M's text or card list from an anchor offset, the cell
' index and the page, in one of three page modes: 单独, 分页 and 统一. The builders 行, 笔, 元 and 文 clone
' a template element and fill every property through these extractors, and the nested types carry
' the multi-part results.
Imports System.Windows
Imports System.Windows.Media

''' <summary>
''' Shared lookup rule: every extractor uses FindIndex, so only the first link of a given kind is
''' read; any later duplicates of that kind are ignored.
''' </summary>
Public Class 关联
    ''' <summary>
    ''' Returns the zero-based start offset into M's text for cell 序号. Without an 输入文本 link the
    ''' element keeps its own 起点. The computed 长度 and 文字 do not affect the returned value.
    ''' </summary>
    Public Shared Function 提取起点(ByVal C As 模板.行, ByVal M As 模板.行, Optional ByVal 序号 As Integer = 0) As Integer
        Dim L当前行 = M
        Dim a = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.输入文本)
        If a >= 0 Then
            Dim 页码 = L当前行.扩展.总页.当前
            Dim 文字 = L当前行.内容
            Dim 锚点 = C.关联.列表(a).取值
            Dim 长度 As Integer = 关联.提取长度(C, L当前行)
            ' Default formula, kept only when the mode matches none of the cases below. Example:
            ' anchor 2, 序号 3, M.长度 4, page 2, 总数 5 gives 2 + 12 + 1·5·4 = 34.
            Dim 起点 As Integer = Int(锚点) + 序号 * L当前行.长度 + (页码 - 1) * L当前行.行列.总数 * L当前行.长度
            If 长度 = 0 Then 长度 = Len(文字) - 起点
            Select Case L当前行.扩展.模式
                ' 单独 pages carry their own text, so the page term is dropped: the same example
                ' gives 2 + 12 = 14.
                Case 模板.页码扩展.内容模式.单独
                    页码 = 1
                    Dim b = L当前行.扩展.补充.FindIndex(Function(x) x.页码 = L当前行.扩展.总页.当前)
                    If b >= 0 Then
                        文字 = L当前行.扩展.补充(b).文字
                    Else
                        文字 = ""
                    End If
                    起点 = Int(锚点) + 序号 * L当前行.长度
                ' In 分页 and in 统一 the start is the bare anchor, with neither the cell term nor the
                ' page term. Example: anchor 2 gives 2.
                Case 模板.页码扩展.内容模式.分页
                    页码 = L当前行.扩展.总页.当前
                    起点 = Int(锚点)
                Case 模板.页码扩展.内容模式.统一
                    页码 = 1
                    起点 = Int(锚点)
            End Select
            Return 起点
        End If
        Return C.起点
    End Function
    ''' <summary>
    ''' Returns the text for cell 序号. With an 输入文本 link it is a slice of M's text (or of its 单独
    ''' supplement). Without one it comes from the element's own content, chosen by element kind and
    ''' M's page mode. The result starts as a single space, and the linked branch always overwrites
    ''' it.
    ''' </summary>
    Public Shared Function 提取文字(ByVal C As 模板.行, ByVal M As 模板.行, Optional ByVal 序号 As Integer = 0) As String
        Dim L当前行 = M
        Dim 内容 As String = " "
        Dim a = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.输入文本)
        If a >= 0 Then
            Dim 页码 = L当前行.扩展.总页.当前
            Dim 文字 = L当前行.内容
            Dim 锚点 = C.关联.列表(a).取值
            Dim 长度 As Integer = 关联.提取长度(C, L当前行)
            Dim 起点 As Integer = Int(锚点) + 序号 * L当前行.长度 + (页码 - 1) * L当前行.行列.总数 * L当前行.长度
            ' A 文本长度 link value of 0 means the slice runs to the end of the text. Example: text
            ' length 20, start 14 gives 6.
            If 长度 = 0 Then 长度 = Len(文字) - 起点
            Select Case L当前行.扩展.模式
                Case 模板.页码扩展.内容模式.单独
                    页码 = 1
                    Dim b = L当前行.扩展.补充.FindIndex(Function(x) x.页码 = L当前行.扩展.总页.当前)
                    If b >= 0 Then
                        文字 = L当前行.扩展.补充(b).文字
                    Else
                        文字 = ""
                    End If
                    起点 = Int(锚点) + 序号 * L当前行.长度
                    ' The to-end length is recomputed against the supplement text, because the
                    ' text and start changed above. Example: supplement length 10, start 14 gives
                    ' a negative length.
                    If 关联.提取长度(C, L当前行) = 0 Then 长度 = Len(文字) - 起点
                ' Unlike 提取起点, 分页 here keeps the full page formula for the start, so text offsets
                ' advance page by page.
                Case 模板.页码扩展.内容模式.分页
                    页码 = L当前行.扩展.总页.当前
                Case 模板.页码扩展.内容模式.统一
                    页码 = 1
                    起点 = Int(锚点)
            End Select
            起点 += 1
            内容 = CyvoTo.替换.提取(文字, 起点, 长度)
        Else
            ' Unlinked elements of kind 部首 and 笔划 pick their content per page mode. Every other
            ' kind keeps its whole 内容.
            Select Case C.元素
                Case 模板.内容类型.部首
                    Select Case L当前行.扩展.模式
                        Case 模板.页码扩展.内容模式.统一
                            内容 = C.内容
                        Case 模板.页码扩展.内容模式.分页
                            ' Example: "甲ϟ乙ϟ丙" with 序号 1 gives "乙". With 序号 3 there are only 3
                            ' parts, so the result is an empty string.
                            Dim t = Split(C.内容, "ϟ")
                            If t.Length > 序号 Then
                                内容 = t(序号)
                            Else
                                内容 = ""
                            End If
                        ' This covers 单独 and any other mode: the element's own supplement for M's
                        ' current page is used, or a single space when there is none. In 分页 a
                        ' missing part gives an empty string instead.
                        Case Else
                            Dim r = C.扩展.补充.FindIndex(Function(x) x.页码 = L当前行.扩展.总页.当前)
                            If r >= 0 Then
                                内容 = C.扩展.补充(r).文字
                            Else
                                内容 = " "
                            End If
                    End Select
                Case 模板.内容类型.笔划
                    Select Case L当前行.扩展.模式
                        Case 模板.页码扩展.内容模式.统一
                            内容 = C.内容
                        Case 模板.页码扩展.内容模式.分页
                            Dim t = Split(C.内容, "ϟ")
                            If t.Length > 序号 Then
                                内容 = t(序号)
                            Else
                                内容 = ""
                            End If
                        Case Else
                            Dim r = C.扩展.补充.FindIndex(Function(x) x.页码 = L当前行.扩展.总页.当前)
                            If r >= 0 Then
                                内容 = C.扩展.补充(r).文字
                            Else
                                内容 = " "
                            End If
                    End Select
                Case Else
                    内容 = C.内容
            End Select
        End If
        Return 内容
    End Function
    ''' <summary>
    ''' The card-list counterpart of 提取文字, reading M.音画 instead of M.内容 and using the same start,
    ''' length and mode rules. It returns card objects taken from the source lists rather than
    ''' strings.
    ''' </summary>
    Public Shared Function 提取内容(ByVal C As 模板.行, ByVal M As 模板.行, Optional ByVal 序号 As Integer = 0) As List(Of CyvoTo.Card)
        Dim L当前行 = M
        Dim a = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.输入文本)
        If a >= 0 Then
            Dim 页码 = L当前行.扩展.总页.当前
            Dim 文字 = L当前行.音画
            Dim 锚点 = C.关联.列表(a).取值
            Dim 长度 As Integer = 关联.提取长度(C, L当前行)
            Dim 起点 As Integer = Int(锚点) + 序号 * L当前行.长度 + (页码 - 1) * L当前行.行列.总数 * L当前行.长度
            ' Length 0 means every card from the start to the end of M's card list.
            If 长度 = 0 Then 长度 = 文字.Count - 起点
            Select Case L当前行.扩展.模式
                Case 模板.页码扩展.内容模式.单独
                    页码 = 1
                    Dim b = L当前行.扩展.补充.FindIndex(Function(x) x.页码 = L当前行.扩展.总页.当前)
                    If b >= 0 Then
                        文字 = L当前行.扩展.补充(b).字卡
                    Else
                        文字 = New List(Of CyvoTo.Card)
                    End If
                    起点 = Int(锚点) + 序号 * L当前行.长度
                    If 关联.提取长度(C, L当前行) = 0 Then 长度 = 文字.Count - 起点
                Case 模板.页码扩展.内容模式.分页
                    页码 = L当前行.扩展.总页.当前
                Case 模板.页码扩展.内容模式.统一
                    页码 = 1
                    起点 = Int(锚点)
            End Select
            ' Builds exactly 长度 entries, where each position past the source's end stays a new
            ' blank Card. A negative length runs no iterations and returns an empty list. Example:
            ' start 3, length 4, 5 source cards gives cards 3 and 4 followed by two blanks.
            Dim Cd As New List(Of CyvoTo.Card)
            For I = 0 To 长度 - 1
                Cd.Add(New CyvoTo.Card)
                Dim ND = 起点 + I
                If 文字.Count > ND Then
                    Cd(I) = 文字(ND)
                End If
            Next
            Return Cd
        Else
            Select Case C.元素
                Case 模板.内容类型.部首
                    Select Case L当前行.扩展.模式
                        Case 模板.页码扩展.内容模式.统一
                            Return C.音画
                        ' "ϟ" cards act as separators and are never returned. n counts the
                        ' separators passed so far, and only cards in segment 序号 + (page - 1)·总数
                        ' are kept. Example: 序号 1, page 2, 总数 5 keeps segment 6, the run after the
                        ' sixth separator.
                        Case 模板.页码扩展.内容模式.分页
                            Dim cd As New List(Of CyvoTo.Card)
                            Dim n As Integer
                            For I = 0 To C.音画.Count - 1
                                If C.音画(I).汉字 = "ϟ" Then
                                    n += 1
                                Else
                                    If n = 序号 + (L当前行.扩展.总页.当前 - 1) * L当前行.行列.总数 Then
                                        cd.Add(C.音画(I))
                                    End If
                                End If
                            Next
                            Return cd
                        ' For 单独 and other modes the supplement's own card list for the current
                        ' page is returned directly, or a new empty list when none matches.
                        Case Else
                            Dim i = C.扩展.补充.FindIndex(Function(x) x.页码 = L当前行.扩展.总页.当前)
                            If i >= 0 Then
                                Return C.扩展.补充(i).字卡
                            Else
                                Return New List(Of CyvoTo.Card)
                            End If
                    End Select
                Case 模板.内容类型.笔划
                    Select Case L当前行.扩展.模式
                        Case 模板.页码扩展.内容模式.统一
                            Return C.音画
                        Case 模板.页码扩展.内容模式.分页
                            Dim cd As New List(Of CyvoTo.Card)
                            Dim n As Integer
                            For I = 0 To C.音画.Count - 1
                                If C.音画(I).汉字 = "ϟ" Then
                                    n += 1
                                Else
                                    If n = 序号 + (L当前行.扩展.总页.当前 - 1) * L当前行.行列.总数 Then
                                        cd.Add(C.音画(I))
                                    End If
                                End If
                            Next
                            Return cd
                        Case Else
                            Dim i = C.扩展.补充.FindIndex(Function(x) x.页码 = L当前行.扩展.总页.当前)
                            If i >= 0 Then
                                Return C.扩展.补充(i).字卡
                            Else
                                Return New List(Of CyvoTo.Card)
                            End If
                    End Select
                ' The element's whole card list is returned, not a copy made here.
                Case Else
                    Return C.音画
            End Select
        End If
    End Function
    ''' <summary>
    ''' The same slicing as the card-list 提取内容, but for a text element, and with no unlinked branch.
    ''' It never returns an empty list: with no link, or a length of 0 or less, a single blank Card
    ''' is returned.
    ''' </summary>
    Public Shared Function 提取卡片(ByVal C As 模板.文本, ByVal M As 模板.行, Optional ByVal 序号 As Integer = 0) As List(Of CyvoTo.Card)
        Dim L当前行 = M
        Dim b = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.输入文本)
        Dim Cd As New List(Of CyvoTo.Card)
        If b >= 0 Then
            Dim 页码 = L当前行.扩展.总页.当前
            Dim 文字 = L当前行.音画
            Dim 锚点 = C.关联.列表(b).取值
            Dim 长度 As Integer = 关联.提取长度(C, L当前行)
            Dim 起点 As Integer = Int(锚点) + 序号 * L当前行.长度 + (页码 - 1) * L当前行.行列.总数 * L当前行.长度
            If 长度 = 0 Then 长度 = 文字.Count - 起点
            Select Case L当前行.扩展.模式
                Case 模板.页码扩展.内容模式.单独
                    页码 = 1
                    Dim i = L当前行.扩展.补充.FindIndex(Function(x) x.页码 = L当前行.扩展.总页.当前)
                    If i >= 0 Then
                        文字 = L当前行.扩展.补充(i).字卡
                    Else
                        文字 = New List(Of CyvoTo.Card)
                    End If
                    起点 = Int(锚点) + 序号 * L当前行.长度
                    If 关联.提取长度(C, L当前行) = 0 Then 长度 = 文字.Count - 起点
                Case 模板.页码扩展.内容模式.分页
                    页码 = L当前行.扩展.总页.当前
                Case 模板.页码扩展.内容模式.统一
                    页码 = 1
                    起点 = Int(锚点)
            End Select
            For I = 0 To 长度 - 1
                Cd.Add(New CyvoTo.Card)
                Dim ND = 起点 + I
                If 文字.Count > ND Then
                    Cd(I) = 文字(ND)
                End If
            Next
        End If
        ' Guarantees at least one card, so callers may read the first entry without checking.
        If Cd.Count <= 0 Then Cd.Add(New CyvoTo.Card)
        Return Cd
    End Function
    ''' <summary>
    ''' Resolves the single character, stroke style and stroke order for cell 序号. It starts from the
    ''' element's own values, then with an 输入文本 link takes them from the one card at the computed
    ''' start. No length applies here.
    ''' </summary>
    Public Shared Function 提取内容(ByVal C As 模板.笔顺, ByVal M As 模板.行, ByVal 序号 As Integer) As 关联.字顺
        Dim L当前行 = M
        Dim a = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.输入文本)
        Dim Cx As New 关联.字顺
        Cx.单字 = C.单字
        Cx.笔势 = C.笔势
        Cx.笔顺 = C.笔划
        If a >= 0 Then
            Dim 页码 = L当前行.扩展.总页.当前
            Dim 文字 = L当前行.音画
            Dim 锚点 = C.关联.列表(a).取值
            ' Same start formula as the other extractors. 单独 keeps the cell term but drops the
            ' page term, and 统一 uses the bare anchor.
            Dim 起点 As Integer = Int(锚点) + 序号 * L当前行.长度 + (页码 - 1) * L当前行.行列.总数 * L当前行.长度
            Select Case L当前行.扩展.模式
                Case 模板.页码扩展.内容模式.单独
                    Dim i = L当前行.扩展.补充.FindIndex(Function(x) x.页码 = L当前行.扩展.总页.当前)
                    If i >= 0 Then
                        文字 = L当前行.扩展.补充(i).字卡
                    Else
                        文字 = New List(Of CyvoTo.Card)
                    End If
                    起点 = Int(锚点) + 序号 * L当前行.长度
                Case 模板.页码扩展.内容模式.分页
                    页码 = L当前行.扩展.总页.当前
                Case 模板.页码扩展.内容模式.统一
                    页码 = 1
                    起点 = Int(锚点)
            End Select
            Dim sk = New CyvoTo.笔顺库
            ' Past the end of the card list the character becomes a single space and the stroke
            ' order an empty 笔顺库, while 笔势 keeps the element's own value.
            If 文字.Count > 起点 Then
                Cx.单字 = 文字(起点).汉字
                Cx.笔势 = 文字(起点).笔势
                Cx.笔顺 = 文字(起点).笔顺
            Else
                Cx.单字 = " "
                Cx.笔顺 = sk
            End If
        End If
        Return Cx
    End Function
    ''' <summary>
    ''' Result holder for the stroke-order extractor. New instances start with an empty string, a
    ''' new 笔势字 and a new 笔顺库, so none of its properties is Nothing unless a caller assigns it.
    ''' </summary>
    Public Class 字顺
        Private _单字 As String = ""
        Public Property 单字 As String
            Get
                Return _单字
            End Get
            Set(ByVal sj As String)
                _单字 = sj
            End Set
        End Property
        Private _笔势 As New CyvoTo.笔势字
        Public Property 笔势 As CyvoTo.笔势字
            Get
                Return _笔势
            End Get
            Set(ByVal sj As CyvoTo.笔势字)
                _笔势 = sj
            End Set
        End Property
        Private _笔顺 As New CyvoTo.笔顺库
        Public Property 笔顺 As CyvoTo.笔顺库
            Get
                Return _笔顺
            End Get
            Set(ByVal sj As CyvoTo.笔顺库)
                _笔顺 = sj
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Returns the 文本长度 link value, or 0 when the element has no such link. Callers treat 0 as "to
    ''' the end". M is not read.
    ''' </summary>
    Public Shared Function 提取长度(ByVal c As 模板.行, ByVal M As 模板.行) As Integer
        Dim bu = c.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.文本长度)
        If bu >= 0 Then
            Return c.关联.列表(bu).取值
        End If
        Return 0
    End Function
    Public Shared Function 提取长度(ByVal c As 模板.文本, ByVal M As 模板.行) As Integer
        Dim bu = c.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.文本长度)
        If bu >= 0 Then
            Return c.关联.列表(bu).取值
        End If
        Return 0
    End Function
    ''' <summary>
    ''' A 文字字号 link value is a percentage of M's size. Example: M.字号 24, value 150 gives 36. The
    ''' Double result is converted to Integer by VB's rounding to nearest, with ties to even, so 25
    ''' at 50% gives 12.
    ''' </summary>
    Public Shared Function 提取字号(ByVal c As 模板.行, ByVal M As 模板.行) As Integer
        Dim bu = c.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.文字字号)
        If bu >= 0 Then
            Dim 关联 = c.关联.列表(bu).取值
            Return M.字号 * 关联 / 100
        Else
            Return c.字号
        End If
    End Function
    Public Shared Function 提取字号(ByVal c As 模板.笔顺, ByVal M As 模板.行) As Integer
        Dim bu = c.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.文字字号)
        If bu >= 0 Then
            Dim 关联 = c.关联.列表(bu).取值
            Return M.字号 * 关联 / 100
        Else
            Return c.字号
        End If
    End Function
    Public Shared Function 提取字号(ByVal c As 模板.文本, ByVal M As 模板.行) As Integer
        Dim bu = c.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.文字字号)
        If bu >= 0 Then
            Dim 关联 = c.关联.列表(bu).取值
            Return M.字号 * 关联 / 100
        Else
            Return c.字号
        End If
    End Function
    ''' <summary>
    ''' The font, like the grid, colours and offset below, is copied whole from M when linked, with
    ''' no scaling.
    ''' </summary>
    Public Shared Function 提取字体(ByVal C As 模板.行, ByVal M As 模板.行) As FontFamily
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.文字字体)
        If bu >= 0 Then
            Return M.字体
        Else
            Return C.字体
        End If
    End Function
    Public Shared Function 提取字体(ByVal C As 模板.文本, ByVal M As 模板.行) As FontFamily
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.文字字体)
        If bu >= 0 Then
            Return M.字体
        Else
            Return C.字体
        End If
    End Function
    Public Shared Function 提取底格(ByVal C As 模板.行, ByVal M As 模板.行) As DLineS
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.单元底格)
        If bu >= 0 Then
            Return M.底格
        Else
            Return C.底格
        End If
    End Function
    Public Shared Function 提取底格(ByVal C As 模板.笔顺, ByVal M As 模板.行) As DLineS
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.单元底格)
        If bu >= 0 Then
            Return M.底格
        Else
            Return C.底格
        End If
    End Function
    Public Shared Function 提取字色(ByVal C As 模板.行, ByVal M As 模板.行) As SolidColorBrush
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.文字颜色)
        If bu >= 0 Then
            Return M.文字颜色
        Else
            Return C.文字颜色
        End If
    End Function
    Public Shared Function 提取字色(ByVal C As 模板.笔顺, ByVal M As 模板.行) As SolidColorBrush
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.文字颜色)
        If bu >= 0 Then
            Return M.文字颜色
        Else
            Return C.文字颜色
        End If
    End Function
    ''' <summary>
    ''' Text elements keep their own colour in 字色, so that field is the fallback here instead of
    ''' 文字颜色.
    ''' </summary>
    Public Shared Function 提取字色(ByVal C As 模板.文本, ByVal M As 模板.行) As SolidColorBrush
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.文字颜色)
        If bu >= 0 Then
            Return M.文字颜色
        Else
            Return C.字色
        End If
    End Function
    ''' <summary>
    ''' The text opacity is the only opacity scaled as a percentage of M's value. Example: M opacity
    ''' 0.8, value 50 gives 0.4.
    ''' </summary>
    Public Shared Function 提取字透(ByVal C As 模板.行, ByVal M As 模板.行) As Single
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.文字透明)
        If bu >= 0 Then
            Dim 关联 = C.关联.列表(bu).取值
            Return M.文字透明度 * 关联 / 100
        Else
            Return C.文字透明度
        End If
    End Function
    Public Shared Function 提取字透(ByVal C As 模板.笔顺, ByVal M As 模板.行) As Single
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.文字透明)
        If bu >= 0 Then
            Dim 关联 = C.关联.列表(bu).取值
            Return M.文字透明度 * 关联 / 100
        Else
            Return C.文字透明度
        End If
    End Function
    Public Shared Function 提取字透(ByVal C As 模板.文本, ByVal M As 模板.行) As Single
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.文字透明)
        If bu >= 0 Then
            Dim 关联 = C.关联.列表(bu).取值
            Return M.文字透明度 * 关联 / 100
        Else
            Return C.透明
        End If
    End Function
    Public Shared Function 提取格色(ByVal C As 模板.行, ByVal M As 模板.行) As SolidColorBrush
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.底格颜色)
        If bu >= 0 Then
            Return M.底格颜色
        Else
            Return C.底格颜色
        End If
    End Function
    Public Shared Function 提取格色(ByVal C As 模板.笔顺, ByVal M As 模板.行) As SolidColorBrush
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.底格颜色)
        If bu >= 0 Then
            Return M.底格颜色
        Else
            Return C.底格颜色
        End If
    End Function
    ''' <summary>
    ''' Unlike the text opacity, the grid, line and frame opacities are taken from M unscaled; the
    ''' link's value is not read.
    ''' </summary>
    Public Shared Function 提取格透(ByVal C As 模板.行, ByVal M As 模板.行) As Single
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.底格透明)
        If bu >= 0 Then
            Return M.底格透明度
        Else
            Return C.底格透明度
        End If
    End Function
    Public Shared Function 提取格透(ByVal C As 模板.笔顺, ByVal M As 模板.行) As Single
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.底格透明)
        If bu >= 0 Then
            Return M.底格透明度
        Else
            Return C.底格透明度
        End If
    End Function
    ''' <summary>
    ''' Background result holder. Its defaults are 全否, the transparent brush and 0 opacity, which
    ''' stand whenever an extractor does not set a field.
    ''' </summary>
    Public Class 背景
        Private _形式 As 模板.背景样式 = 模板.背景样式.全否
        Public Property 形式 As 模板.背景样式
            Get
                Return _形式
            End Get
            Set(ByVal sj As 模板.背景样式)
                _形式 = sj
            End Set
        End Property
        Private _颜色 As SolidColorBrush = CyvoTo.颜色.透明笔刷
        Public Property 颜色 As SolidColorBrush
            Get
                Return _颜色
            End Get
            Set(ByVal sj As SolidColorBrush)
                _颜色 = sj
            End Set
        End Property
        Private _透明 As Single = 0
        Public Property 透明 As Single
            Get
                Return _透明
            End Get
            Set(ByVal sj As Single)
                _透明 = sj
            End Set
        End Property
    End Class
    ''' <summary>
    ''' For rows, 透明 is never set, so it stays 0. The opacity link instead changes the brush.
    ''' </summary>
    Public Shared Function 提取背景(ByVal C As 模板.行, ByVal M As 模板.行) As 背景
        Dim bj As New 背景
        bj.形式 = If(C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.底格背景) >= 0, M.使用背景, C.使用背景)
        bj.颜色 = If(C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.背景颜色) >= 0, M.背景颜色, C.背景颜色)
        Dim n = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.背景透明)
        If n >= 0 Then
            ' This runs after the colour is chosen, so the link's numeric value is applied to
            ' whichever brush was picked: M's or the element's own.
            bj.颜色 = CyvoTo.颜色.笔刷(CyvoTo.替换.转数字(C.关联.列表(n).取值), bj.颜色, True)
        End If
        Return bj
    End Function
    ''' <summary>
    ''' Reads C.路径(0), so the graphic must have at least one path. 元 adds one before calling. 形式 is
    ''' left at its default.
    ''' </summary>
    Public Shared Function 提取背景(ByVal C As 模板.图元, ByVal M As 模板.行) As 背景
        Dim bT As New 背景
        ' Without a colour link, a new brush is built from the path's fill colour rather than
        ' reusing the path's brush object.
        bT.颜色 = If(C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.背景颜色) >= 0, M.背景颜色, New SolidColorBrush(C.路径(0).填充.Color))
        Dim n = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.背景透明)
        If n >= 0 Then
            ' The link value is scaled by M's background alpha. Example: value 80 and alpha 128
            ' gives 80 × 128 / 255 ≈ 40.2, and an opaque M background keeps 80.
            bT.透明 = CyvoTo.替换.转数字(C.关联.列表(n).取值) * (M.背景颜色.Color.A / 255)
        Else
            bT.透明 = C.路径(0).透明
        End If
        Return bT
    End Function
    ''' <summary>
    ''' The unlinked fallback reads the first path, which throws on a graphic with no paths.
    ''' </summary>
    Public Shared Function 提取线色(ByVal C As 模板.图元, ByVal M As 模板.行) As SolidColorBrush
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.线框颜色)
        If bu >= 0 Then
            Return M.线框颜色
        Else
            Return C.路径.First.线色
        End If
    End Function
    ''' <summary>
    ''' Text elements store their border colour in 边色, and 提取线透 likewise falls back to 边透.
    ''' </summary>
    Public Shared Function 提取线色(ByVal C As 模板.文本, ByVal M As 模板.行) As SolidColorBrush
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.线框颜色)
        If bu >= 0 Then
            Return M.线框颜色
        Else
            Return C.边色
        End If
    End Function
    Public Shared Function 提取线色(ByVal C As 模板.行, ByVal M As 模板.行) As SolidColorBrush
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.线框颜色)
        If bu >= 0 Then
            Return M.线框颜色
        Else
            Return C.线框颜色
        End If
    End Function
    Public Shared Function 提取线色(ByVal C As 模板.笔顺, ByVal M As 模板.行) As SolidColorBrush
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.线框颜色)
        If bu >= 0 Then
            Return M.线框颜色
        Else
            Return C.线框颜色
        End If
    End Function
    Public Shared Function 提取框色(ByVal C As 模板.笔顺, ByVal M As 模板.行) As SolidColorBrush
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.外框颜色)
        If bu >= 0 Then
            Return M.外框颜色
        Else
            Return C.外框颜色
        End If
    End Function
    Public Shared Function 提取框色(ByVal C As 模板.行, ByVal M As 模板.行) As SolidColorBrush
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.外框颜色)
        If bu >= 0 Then
            Return M.外框颜色
        Else
            Return C.外框颜色
        End If
    End Function
    Public Shared Function 提取线透(ByVal C As 模板.图元, ByVal M As 模板.行) As Single
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.线框透明)
        If bu >= 0 Then
            Return M.线框透明度
        Else
            Return C.路径.First.线透
        End If
    End Function
    Public Shared Function 提取线透(ByVal C As 模板.文本, ByVal M As 模板.行) As Single
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.线框透明)
        If bu >= 0 Then
            Return M.线框透明度
        Else
            Return C.边透
        End If
    End Function
    Public Shared Function 提取线透(ByVal C As 模板.行, ByVal M As 模板.行) As Single
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.线框透明)
        If bu >= 0 Then
            Return M.线框透明度
        Else
            Return C.线框透明度
        End If
    End Function
    Public Shared Function 提取线透(ByVal C As 模板.笔顺, ByVal M As 模板.行) As Single
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.线框透明)
        If bu >= 0 Then
            Return M.线框透明度
        Else
            Return C.线框透明度
        End If
    End Function
    Public Shared Function 提取框透(ByVal C As 模板.行, ByVal M As 模板.行) As Single
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.外框透明)
        If bu >= 0 Then
            Return M.外框透明度
        Else
            Return C.外框透明度
        End If
    End Function
    Public Shared Function 提取框透(ByVal C As 模板.笔顺, ByVal M As 模板.行) As Single
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.外框透明)
        If bu >= 0 Then
            Return M.外框透明度
        Else
            Return C.外框透明度
        End If
    End Function
    ''' <summary>
    ''' The offset is copied whole from M when linked.
    ''' </summary>
    Public Shared Function 提取位移(ByVal C As 模板.行, ByVal M As 模板.行) As Thickness
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.坐标矫正)
        If bu >= 0 Then
            Return M.位移
        Else
            Return C.位移
        End If
    End Function
    ''' <summary>
    ''' A 单元尺寸 link value is a percentage of M's width. The height follows M's height times the
    ''' element's own height-to-width ratio.
    ''' </summary>
    Public Shared Function 提取单元尺寸(ByVal C As 模板.行, ByVal M As 模板.行) As Size
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.单元尺寸)
        If bu >= 0 Then
            Dim l As 模板.关联组.关联 = C.关联.列表(bu)
            ' Values below 5 are treated as 100%.
            If l.取值 < 5 Then l.取值 = 100
            ' Example: M 100×100, element 40×20, value 50 gives width 50 and height 100 × 0.5 ×
            ' 0.5 = 25.
            Return New Size(M.尺寸.Width * l.取值 / 100, M.尺寸.Height * C.尺寸.Height / C.尺寸.Width * l.取值 / 100)
        Else
            Return C.尺寸
        End If
    End Function
    ''' <summary>
    ''' The same rule with the link group, the element size S and the reference size M passed in
    ''' separately.
    ''' </summary>
    Public Shared Function 提取单元尺寸(ByVal G As 模板.关联组, ByVal S As Size, ByVal M As Size) As Size
        Dim bu = G.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.单元尺寸)
        If bu >= 0 Then
            Dim l As 模板.关联组.关联 = G.列表(bu)
            If l.取值 < 5 Then l.取值 = 100
            Return New Size(M.Width * l.取值 / 100, M.Height * S.Height / S.Width * l.取值 / 100)
        Else
            Return S
        End If
    End Function
    ''' <summary>
    ''' For stroke-order cells both dimensions scale by the same percentage, without the aspect
    ''' ratio term. The stored BiShun setting chooses whether M's size or the element's own size is
    ''' scaled.
    ''' </summary>
    Public Shared Function 提取单元尺寸(ByVal C As 模板.笔顺, ByVal M As 模板.行) As Size
        Dim bu = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.单元尺寸)
        If bu >= 0 Then
            Dim l As 模板.关联组.关联 = C.关联.列表(bu)
            If l.取值 < 5 Then l.取值 = 100
            If CyvoTo.Setting.Read("Temp", "BiShun", "") = False Then
                Return New Size(M.尺寸.Width * l.取值 / 100, M.尺寸.Height * l.取值 / 100)
            Else
                Return New Size(C.尺寸.Width * l.取值 / 100, C.尺寸.Height * l.取值 / 100)
            End If
        Else
            Return C.尺寸
        End If
    End Function
    ''' <summary>
    ''' Builds the row for cell I. It clones the template O and the current row M with 新行, then
    ''' fills each property through the extractors, which read the clone's links and fall back to
    ''' the clone's own values.
    ''' </summary>
    Public Shared Function 行(ByVal O As 模板.行, ByVal M As 模板.行, ByVal I As Integer) As 模板.行
        Dim L扩展后元素 = 模板.新行(O, 0)
        Dim L当前行 = 模板.新行(M, 0)
        L扩展后元素.起点 = 提取起点(L扩展后元素, M, I)
        L扩展后元素.内容 = 提取文字(L扩展后元素, M, I)
        L扩展后元素.字体 = 提取字体(L扩展后元素, M)
        ' Only the card extraction receives the cloned current row. The other extractors read M
        ' itself.
        L扩展后元素.音画 = 提取内容(L扩展后元素, L当前行, I)
        L扩展后元素.字号 = 提取字号(L扩展后元素, M)
        L扩展后元素.底格 = 提取底格(L扩展后元素, M)
        L扩展后元素.文字透明度 = 提取字透(L扩展后元素, M)
        L扩展后元素.文字颜色 = 提取字色(L扩展后元素, M)
        L扩展后元素.尺寸 = 提取单元尺寸(L扩展后元素, M)
        L扩展后元素.底格颜色 = 提取格色(L扩展后元素, M)
        L扩展后元素.底格透明度 = 提取格透(L扩展后元素, M)
        L扩展后元素.线框颜色 = 提取线色(L扩展后元素, M)
        L扩展后元素.线框透明度 = 提取线透(L扩展后元素, M)
        L扩展后元素.外框颜色 = 提取框色(L扩展后元素, M)
        L扩展后元素.外框透明度 = 提取框透(L扩展后元素, M)
        L扩展后元素.位移 = 提取位移(L扩展后元素, M)
        ' 提取背景 returns both the brush and the background form, and both are stored. Its 透明 field
        ' is not used here.
        Dim b = 提取背景(L扩展后元素, M)
        L扩展后元素.背景颜色 = b.颜色
        L扩展后元素.使用背景 = b.形式
        L扩展后元素.特殊格 = L当前行.特殊格
        Return L扩展后元素
    End Function
    ''' <summary>
    ''' Builds the stroke-order cell for index I. Content comes first from a single card, then the
    ''' size, colour, opacity and grid properties are resolved against M.
    ''' </summary>
    Public Shared Function 笔(ByVal O As 模板.笔顺, ByVal M As 模板.行, ByVal I As Integer) As 模板.笔顺
        Dim L扩展后元素 = 模板.新行(O, 0)
        Dim L当前行 = 模板.新行(M, 0)
        Dim 文 = 提取内容(L扩展后元素, L当前行, I)
        L扩展后元素.笔划 = 文.笔顺
        L扩展后元素.笔势 = 文.笔势
        L扩展后元素.单字 = 文.单字
        L扩展后元素.字号 = 提取字号(L扩展后元素, M)
        L扩展后元素.文字透明度 = 提取字透(L扩展后元素, M)
        L扩展后元素.文字颜色 = 提取字色(L扩展后元素, M)
        L扩展后元素.尺寸 = 提取单元尺寸(L扩展后元素, M)
        L扩展后元素.底格颜色 = 提取格色(L扩展后元素, M)
        L扩展后元素.底格透明度 = 提取格透(L扩展后元素, M)
        L扩展后元素.线框颜色 = 提取线色(L扩展后元素, M)
        L扩展后元素.线框透明度 = 提取线透(L扩展后元素, M)
        L扩展后元素.外框颜色 = 提取框色(L扩展后元素, M)
        L扩展后元素.外框透明度 = 提取框透(L扩展后元素, M)
        L扩展后元素.底格 = 提取底格(L扩展后元素, M)
        L扩展后元素.特殊格 = L当前行.特殊格
        Return L扩展后元素
    End Function
    ''' <summary>
    ''' Builds a graphic element from the template O with its line and fill resolved against M. Only
    ''' the first path receives these values.
    ''' </summary>
    Public Shared Function 元(ByVal O As 模板.图元, ByVal M As 模板.行) As 模板.图元
        Dim L扩展后元素 = 模板.新元(O)
        Dim L当前行 = 模板.新行(M, 0)
        ' The extractors below read the first path, so an empty path list is given one new path
        ' first.
        If L扩展后元素.路径.Count = 0 Then
            L扩展后元素.路径.Add(New 模板.图元.SVG)
        End If
        L扩展后元素.路径.First.线透 = 提取线透(L扩展后元素, M)
        L扩展后元素.路径.First.线色 = 提取线色(L扩展后元素, M)
        Dim b = 提取背景(L扩展后元素, M)
        L扩展后元素.路径.First.填充 = b.颜色
        L扩展后元素.路径.First.透明 = b.透明
        Return L扩展后元素
    End Function
    ''' <summary>
    ''' Resolves the text and the card for text element C in cell I. The default text is C.内容 with
    ''' "↹" removed, and the default card comes from a database lookup of its first character.
    ''' Appending a space makes an empty 内容 look up a single space.
    ''' </summary>
    Public Shared Function 提取内容(ByVal C As 模板.文本, ByVal M As 模板.行, ByVal I As Integer) As 关联.文卡
        Dim L当前行 = M
        Dim a = C.关联.列表.FindIndex(Function(x) x.类型 = 模板.关联组.关联.关联类型.输入文本)
        Dim Cy As New 关联.文卡
        Cy.文字 = C.内容.Replace("↹", "")
        Cy.卡片 = New Dbconn().GetLite("属性:::::提取内容", Left(C.内容 + " ", 1), -1, 2, 2)
        If a >= 0 Then
            Dim 页码 = L当前行.扩展.总页.当前
            Dim 文字 = L当前行.内容
            Dim 元素 = L当前行.音画
            Select Case L当前行.扩展.模式
                Case 模板.页码扩展.内容模式.单独
                    页码 = 1
                    Dim k = L当前行.扩展.补充.FindIndex(Function(x) x.页码 = L当前行.扩展.总页.当前)
                    If k >= 0 Then
                        文字 = L当前行.扩展.补充(k).文字
                        元素 = L当前行.扩展.补充(k).字卡
                    Else
                        文字 = ""
                        元素 = New List(Of CyvoTo.Card)
                    End If
                Case 模板.页码扩展.内容模式.分页
                    页码 = L当前行.扩展.总页.当前
                Case 模板.页码扩展.内容模式.统一
                    页码 = 1
            End Select
            Dim 锚点 = C.关联.列表(a).取值
            Dim 长度 As Integer = 关联.提取长度(C, L当前行)
            ' This start counts from one. Example: anchor 0, I 2, M.长度 3, page 1 gives 7, so the
            ' card read below is at index 6. 单独 and 统一 set the page to 1, which drops the page
            ' term, but the cell term stays in every mode.
            Dim 起点 As Integer = Int(锚点) + 1 + I * L当前行.长度 + (页码 - 1) * L当前行.行列.总数 * L当前行.长度
            ' Only 临时 and 文本 types take their text from M. Other types keep their own text but can
            ' still take M's card.
            If C.类型 = 模板.文本类型.临时 Or C.类型 = 模板.文本类型.文本 Then
                ' A length of 0 takes M.长度 minus the anchor, unlike the other extractors, which
                ' measure to the end of the text.
                Cy.文字 = CyvoTo.替换.连续字符("", I) + CyvoTo.替换.提取(文字, 起点, IIf(长度 = 0, L当前行.长度 - Int(锚点), 长度))
            End If
            If 元素.Count >= 起点 Then
                Dim a1 = 元素(起点 - 1)
                ' A card without a 读音 is replaced by a fresh lookup of its character.
                If a1.读音 = "" Then
                    a1 = New Dbconn().GetLite("属性>>>>>>>提取内容", 元素(起点 - 1).汉字, -1, 0, 2)
                End If
                Cy.卡片 = a1
            End If
        Else
            ' Without a link the text element's own mode is used, not M's. The page number still
            ' comes from M.
            Dim 当前页 As Integer = L当前行.扩展.总页.当前
            Dim 文字 = ""
            Dim 元素 = L当前行.音画
            Select Case C.扩展.模式
                Case 模板.页码扩展.内容模式.统一
                    Return Cy
                Case 模板.页码扩展.内容模式.分页
                    Dim t = Split(C.内容, "↹")
                    ' The "↹" parts are numbered by page from 1. A page of 0 or less, or past the
                    ' last part, gives a single space. Example: "一↹二↹三" on page 2 gives "二".
                    If t.Length >= 当前页 And 当前页 > 0 Then
                        Cy.文字 = t(当前页 - 1)
                    Else
                        Cy.文字 = " "
                    End If
                Case 模板.页码扩展.内容模式.单独
                    Dim s = C.扩展.补充.FindIndex(Function(x) x.页码 = 当前页)
                    If s >= 0 Then
                        文字 = C.扩展.补充(s).文字
                        元素 = C.扩展.补充(s).字卡
                    Else
                        文字 = ""
                        元素 = New List(Of CyvoTo.Card)
                    End If
                    Cy.文字 = 文字
                    ' With no supplement cards, the card from the initial lookup is kept.
                    If 元素.Count > 0 Then
                        Cy.卡片 = 元素.First
                    End If
                Case Else
                    Return Cy
            End Select
        End If
        Return Cy
    End Function
    ''' <summary>
    ''' Clones the text template, resolves its content against M, then copies M's page state and
    ''' mode and resolves its font, size, colours and opacities.
    ''' </summary>
    Public Shared Function 文(ByVal o As 模板.文本, ByVal M As 模板.行, ByVal I As Integer) As 模板.文本
        Dim T = 模板.新文(o, 0)
        ' This runs before the mode is copied from M, so an unlinked text reads its own original
        ' mode in 提取内容.
        Dim C = 提取内容(T, M, I)
        T.扩展.总页.总页 = M.扩展.总页.总页
        T.扩展.总页.当前 = M.扩展.总页.当前
        T.扩展.模式 = M.扩展.模式
        T.内容 = C.文字
        T.卡片 = C.卡片
        T.字体 = 提取字体(T, M)
        T.字号 = 提取字号(T, M)
        T.字色 = 提取字色(T, M)
        T.透明 = 提取字透(T, M)
        T.边色 = 提取线色(T, M)
        T.边透 = 提取线透(T, M)
        Return T
    End Function
    ''' <summary>
    ''' Result holder for the text extractor. New instances start with an empty string and a new
    ''' Card, which the extractor then overwrites.
    ''' </summary>
    Public Class 文卡
        Private _文字 As String = ""
        Public Property 文字 As String
            Get
                Return _文字
            End Get
            Set(ByVal sj As String)
                _文字 = sj
            End Set
        End Property
        Private _卡片 As New CyvoTo.Card
        Public Property 卡片 As CyvoTo.Card
            Get
                Return _卡片
            End Get
            Set(ByVal sj As CyvoTo.Card)
                _卡片 = sj
            End Set
        End Property
    End Class
End Class
