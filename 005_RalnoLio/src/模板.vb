' Holds page and style defaults for a template, plus static helpers that build grid cells from row
' settings. Rows, texts, cards, pages and other objects are deep-copied by a Json.NET
' serialize/deserialize round trip, and the row-based copies can also shift 行号. 特殊 resolves one
' cell: it splits the cell's 编号, derives style and lock state from the row, then lets the first
' matching entry in the row's 特殊格 override those values. 特殊边框 repeats that matching to pick only a
' border, and both use 边框取值 so that a default-marker border keeps the earlier one.
Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Media
Imports Newtonsoft.Json
Imports CyvoTo.颜色
Imports CyvoTo.替换
Imports CyvoTo.数据
Imports CyvoTo

Partial Public Class 模板
    Inherits 基件
    ''' <summary>
    ''' Marker value: in 特殊, a special cell whose card text equals this keeps the row's own
    ''' character.
    ''' </summary>
    Public Const 原始字 As String = "♋"
    Public Const 原始字号 As Double = 49.99
    Public Const 原始字样 As 实心字样 = 实心字样.默认字
    Public Const 默认字透 As Integer = 101
    ''' <summary>
    ''' Marker: a special cell whose 底格透明 equals this takes the row's 底格透明度 instead.
    ''' </summary>
    Public Const 默认格透 As Integer = 101
    ''' <summary>
    ''' Compared exactly in 边框取值; a border equal to this means "keep the existing border".
    ''' </summary>
    Public Shared ReadOnly 默认边框 As New Thickness(0.9, 0.9, 0.9, 0.9)
    Public Shared ReadOnly 默认位移 As New Thickness(0.0123456789) '无位移时以此值代替0显示，为此目前无法定位到极小的相对偏移
    Public Shared ReadOnly 默认图片 As String = AppDomain.CurrentDomain.BaseDirectory & "img\LoadPicOld.jpg"
    Public Property 总页 As Integer = 1
    Public Property 大小 As 纸张 = 打印纸.A4()
    Public Property 方向 As String = "纵向"
    Public Property 字号 As Double = 45
    Public Property 字体 As FontFamily = 字体库.楷体
    Public Property 文字透明度 As Double = 100
    Public Property 底格透明度 As Double = 100
    Public Property 线框透明度 As Double = 100
    Public Property 文字颜色 As SolidColorBrush = 黑色笔刷
    Public Property 底格颜色 As SolidColorBrush = 黑色笔刷
    Public Property 线框颜色 As SolidColorBrush = 黑色笔刷
    Public Property 控件库 As New List(Of 控件)

    ''' <summary>
    ''' Writes the same 页数 onto every control, so all of them move to page 页 together.
    ''' </summary>
    Public Sub 改当前页(页 As Integer)
        Me.控件库.ForEach(Sub(x) x.页数 = 页)
    End Sub
    ''' <summary>
    ''' Max throws on an empty list; the catch turns that (and any other failure) into 1.
    ''' </summary>
    Public Function 最大页() As Integer
        Try
            Return Me.控件库.Max(Function(x) x.页数)

        Catch ex As Exception
            Return 1
        End Try
    End Function
    ''' <summary>
    ''' Any Type other than "汉字" yields the Latin-letter syllables.
    ''' </summary>
    Private Shared Function 默认文本(Optional Type As String = "汉字") As List(Of String)
        Dim 文字 As New List(Of String)
        If Type = "汉字" Then
            文字.Add("易")
            文字.Add("字")
            文字.Add("帖")
        Else
            文字.Add("yi")
            文字.Add("zi")
            文字.Add("tie")
        End If
        Return 文字
    End Function
    ''' <summary>
    ''' With a non-empty 标记, returns the last matching item itself (not a copy), ignoring X, Y, 行
    ''' and 列; otherwise returns a new item at (X, Y).
    ''' </summary>
    Public Shared Function 基础(标记 As String, 基组 As List(Of 基本), X As Double, Y As Double, 行 As Integer, 列 As Integer) As 基本
        Dim B As New 基本 With {.坐标 = New Point(X, Y), .行 = 行, .列 = 列}
        If 标记 <> "" Then
            Dim D = 基组.FindLast(Function(项) 项.标记 = 标记)
            If D IsNot Nothing Then B = D
        End If
        Return B
    End Function
    ''' <summary>
    ''' The JSON round trip gives an independent copy holding only what Json.NET serializes; 加 then
    ''' shifts it, e.g. 行号 3 with 加 2 becomes 5.
    ''' </summary>
    Public Shared Function 新行(L As 行, Optional 加 As Integer = 0) As 行 '行序运算
        Dim newL = JsonConvert.DeserializeObject(Of 行)(JsonConvert.SerializeObject(L))
        newL.行号 += 加
        Return newL
    End Function
    Public Shared Function 新文(L As 文本, Optional 加 As Integer = 0) As 文本 '行序运算
        Dim newL = JsonConvert.DeserializeObject(Of 文本)(JsonConvert.SerializeObject(L))
        newL.行号 += 加
        Return newL
    End Function
    Public Shared Function 新行(L As 笔顺, Optional 加 As Integer = 0) As 笔顺 '行序运算
        Dim newL = JsonConvert.DeserializeObject(Of 笔顺)(JsonConvert.SerializeObject(L))
        newL.行号 += 加
        Return newL
    End Function
    ''' <summary>
    ''' Same round-trip copy as 新行, without renumbering.
    ''' </summary>
    Public Shared Function 新单(D As 单元) As 单元
        Return JsonConvert.DeserializeObject(Of 单元)(JsonConvert.SerializeObject(D))
    End Function
    Public Shared Function 新卡(L As 字卡) As 字卡
        Return JsonConvert.DeserializeObject(Of 字卡)(JsonConvert.SerializeObject(L))
    End Function
    Public Shared Function 新元(T As 图元) As 图元
        Return JsonConvert.DeserializeObject(Of 图元)(JsonConvert.SerializeObject(T))
    End Function
    Public Shared Function NewCard(C As Card) As Card
        Return JsonConvert.DeserializeObject(Of Card)(JsonConvert.SerializeObject(C))
    End Function
    Public Shared Function 新页(P As Page) As Page
        Return JsonConvert.DeserializeObject(Of Page)(JsonConvert.SerializeObject(P))
    End Function
    ''' <summary>
    ''' Copies style and layout members from L onto the existing X; members not listed (such as 行号)
    ''' keep X's values, and reference-type members end up shared by both.
    ''' </summary>
    Public Shared Sub 行赋值(X As 行, L As 行)
        X.扩展 = L.扩展
        X.组距 = L.组距
        X.首行 = L.首行
        X.形态 = L.形态
        X.特殊格 = L.特殊格
        X.重复 = L.重复
        X.间距 = L.间距
        X.行距 = L.行距
        X.可调 = L.可调
        X.锁定 = L.锁定

        X.尺寸 = L.尺寸
        X.位移 = L.位移
        X.字样 = L.字样
        X.字号 = L.字号
        X.字体 = L.字体
        X.文字透明度 = L.文字透明度
        X.默认字色 = L.默认字色
        X.文字颜色 = L.文字颜色
        X.跨行 = L.跨行
        X.内框 = L.内框
        X.外框颜色 = L.外框颜色
        X.线框颜色 = L.线框颜色
        X.底格颜色 = L.底格颜色
        X.背景颜色 = L.背景颜色
        X.使用背景 = L.使用背景
        X.外框透明度 = L.外框透明度
        X.底格透明度 = L.底格透明度
        X.线框透明度 = L.线框透明度
        X.底格 = L.底格
        X.事件 = L.事件
        X.元素 = L.元素
    End Sub
    ''' <summary>
    ''' Builds a cell from row MM: first from the row and the card returned by 单元内容, then overridden
    ''' by the first matching special cell.
    ''' </summary>
    Public Shared Function 特殊(编号 As Int64, MM As 行, Optional 提示 As String = "") As 单元
        Dim M = MM
        Dim C As New Card
        Dim D As New 编号
        D.分解(编号)
        C = 单元内容(D.列, M, 提示)

        Dim S = New 单元 With {.特格 = False,
            .编号 = 编号,
            .状态 = M.元素,
            .底格 = M.底格,
            .底格透明 = M.底格透明度, .底格颜色 = M.底格颜色,
            .字体 = M.字体,
            .字号 = M.字号}


        ' Single-row repeat, 列数 5, left-right-top-down order: 列 0, 5, 10 become 示例字 (列 Mod 5 = 0),
        ' as do columns whose remainder is listed in 锁定. In 循环 mode only 列 0 is the sample;
        ' otherwise the row style applies only when 可调 is "-1" or lists this cell, and other cells
        ' are blank.
        S.字样 = IIf(M.重复 = 重复类型.单行, IIf(数字在序列(D.列 Mod M.列数, M.锁定) Or D.列 Mod IIf(M.排列 = 流式排列.左右上下, M.列数, M.行数) = 0, 实心字样.示例字, M.字样),
                        IIf(M.重复 = 重复类型.循环, IIf(D.列 = 0, 实心字样.示例字, M.字样),
                        IIf(M.可调 = "-1" OrElse 单元在序列(编号, M.可调, False), M.字样, 实心字样.空白字)))

        S.尺寸 = M.尺寸
        S.位移 = M.位移
        ' Sample cells are fully opaque and use 默认字色, whatever the row's text settings.
        S.文字透明 = IIf(S.字样 = 实心字样.示例字, 100, M.文字透明度)
        S.文字颜色 = IIf(S.字样 = 实心字样.示例字, M.默认字色, M.文字颜色)
        S.线框透明 = M.线框透明度
        S.线框颜色 = M.线框颜色
        S.背景颜色 = 背景色(M, D.列)
        ' Priority: listed in 锁定 gives 锁定; else listed in 可调, or 可调 = "-1", gives 可调; else 空白.
        S.锁定 = IIf(单元在序列(编号, M.锁定, False), 锁定状态.锁定, IIf(单元在序列(编号, M.可调, False) Or M.可调 = "-1", 锁定状态.可调, 锁定状态.空白))


        ' 单元事件.无 means the row sets no event, so one is derived from the row's style and element.
        S.事件 = IIf(M.事件 = 单元事件.无, 字样类型转单元事件(M.字样, M.元素), M.事件)


        With S
            .叠加 = 叠加形态.叠加 '不要改
            .卡片.字序 = C.字序
            .卡片.编号 = C.编号
            .卡片.矢量 = C.矢量
            .卡片.手写 = C.手写
            .卡片.解析 = C.解析
            .卡片.笔势 = C.笔势
            .卡片.点阵 = C.点阵


            ' An empty character becomes a single space.
            .卡片.汉字 = IIf(C.汉字 = "", " ", C.汉字)

            .卡片.读音 = C.读音
            .卡片.音库 = C.音库
            .卡片.部首 = C.部首
            .卡片.图片 = C.图片

            ' Only the first special cell that passes the page, follow, row and group tests
            ' applies (Exit For), so the order of 特殊格 decides conflicts.
            For i = 0 To M.特殊格.Count - 1
                Dim T = 特格转单元(M.特殊格(i))
                Dim S1 As New 编号
                S1.分解(T.编号)

                ' Column 999 matches any column. Example with 列数 4: cell 列 6 and special 列 5 share
                ' block Int(6/4) = Int(5/4) = 1.
                Dim 跨列相同 As Boolean = Int(D.列 / M.列数) = Int(S1.列 / M.列数) Or S1.列 = D.列 Or S1.列 = 999
                ' Blocks are compared modulo 跨行 + 1; with 跨行 = 1, blocks 0 and 2 match.
                Dim 跨行相同 As Boolean = IIf(Int(D.列 / M.列数) Mod (M.跨行 + 1) = Int(S1.列 / M.列数) Mod (M.跨行 + 1), True, False)
                Dim 跨行跟随 As Boolean = IIf(T.规则.整格同步 = True, IIf(S1.行 = D.行, True, False), False)
                Dim 跨行统随 As Boolean = IIf(T.规则.整组同步 = True, IIf(S1.组 = D.组, True, IIf(S1.行 = D.行, True, False)), IIf(S1.行 = D.行, True, False))

                Dim 整列同步 As Boolean = Int(D.列 / M.列数) = Int(S1.列 / M.列数) Or D.列 Mod M.列数 = S1.列 Mod M.列数

                Dim 跨行同步 As Boolean = IIf(M.排列 = 流式排列.左右上下, (D.列 Mod M.列数 = S1.列 Mod M.列数) And (S1.行 = D.行 Or D.行 = 0 Or S1.行 = 0), (Int(D.列 / M.行数) = Int(S1.列 / M.行数) And S1.行 = D.行))
                Dim 整行同步 As Boolean = IIf(T.规则.整行同步 = True, 跨行相同, (S1.列 Mod M.列数 = D.列 Mod M.列数) And 跨行相同)
                Dim 跨列同步 As Boolean = IIf(T.规则.整行同步 = True, 跨列相同, S1.列 = D.列 OrElse S1.列 = 999)
                ' 整列 plus 整行 uses 整列同步; 整列 alone uses 跨行同步; otherwise 跨行同步 picks 整行同步, else 跨列同步.
                ' 整格同步 with the same 行 always follows.
                Dim 格跟随 As Boolean = IIf(T.规则.整列同步 = True, IIf(T.规则.整行同步 = True, 整列同步, 跨行同步), IIf(T.规则.跨行同步 = True, 整行同步, 跨列同步)) Or 跨行跟随


                ' Page 0 and group 0 act as wildcards, and 跨页同步 ignores the page entirely.
                If (S1.页 = M.页码 Or S1.页 = 0 Or T.规则.跨页同步) And 格跟随 And 跨行统随 And (S1.组 = D.组 Or D.组 = 0 Or S1.组 = 0) Then
                    ' Kept before the card is overwritten, so 原始内容 or 原始字 restores the row's
                    ' character.
                    Dim 原字 = C.汉字
                    S.特格 = True
                    S.状态 = IIf(T.状态 = 内容类型.未知, M.元素, T.状态)
                    ' "默认格" and 默认格透 are markers that fall back to the row values.
                    S.底格 = IIf(T.底格.Name = "默认格", M.底格, T.底格)
                    S.底格透明 = IIf(T.底格透明 = 默认格透, M.底格透明度, T.底格透明)
                    S.属性 = T.属性
                    With S.卡片
                        .汉字 = IIf(T.属性 = 内容属性.原始内容 Or T.卡片.汉字 = 原始字, 原字, T.卡片.汉字)
                        .读音 = IIf(T.卡片.读音 = "", C.读音, T.卡片.读音)
                        .音库 = T.卡片.音库
                        .手写 = IIf(T.卡片.手写.矢量 = "", C.手写, T.卡片.手写)
                        .部首 = IIf(T.卡片.部首 = "", C.部首, T.卡片.部首)
                        .图片 = T.卡片.图片
                        .矢量 = T.卡片.矢量
                        .解析 = T.卡片.解析
                        .点阵 = T.卡片.点阵
                        .笔势 = T.卡片.笔势
                    End With
                    ' Unlike most fields, 位移 is copied from the special cell with no marker check.
                    S.位移 = T.位移

                    S.字体 = IIf(T.字体.Source = 字库.默认字体.Source, M.字体, T.字体)
                    ' 原始字号 and 默认字透 act as "not set" markers that fall back to the row values.
                    S.字号 = IIf(T.字号 = 原始字号, M.字号, T.字号)
                    S.字样 = IIf(T.字样 = 实心字样.默认字, S.字样, T.字样)
                    S.文字透明 = IIf(T.字样 = 实心字样.示例字, 100, IIf(T.文字透明 = 默认字透, M.文字透明度, T.文字透明))
                    S.文字颜色 = IIf(T.字样 = 实心字样.示例字, M.默认字色, IIf(T.文字颜色.Color = 可调笔刷.Color, S.文字颜色, T.文字颜色))
                    S.边框 = 边框取值(S.边框, T.边框)
                    S.底格颜色 = IIf(T.底格颜色.Color = 可调笔刷.Color, M.底格颜色, T.底格颜色)
                    ' 可调笔刷 keeps the colour already computed; 被动笔刷 takes the row's 背景颜色.
                    S.背景颜色 = IIf(T.背景颜色.Color = 可调笔刷.Color, S.背景颜色, IIf(T.背景颜色.Color = 被动笔刷.Color, M.背景颜色, T.背景颜色))
                    S.控类 = T.控类
                    S.事件 = IIf(T.事件 = 单元事件.无, M.事件, T.事件)
                    S.叠加 = T.叠加
                    Exit For
                End If

            Next
        End With

        Return S
    End Function
    ''' <summary>
    ''' Same matching as 特殊, but with no group test; returns 旧 unchanged when nothing matches.
    ''' </summary>
    Public Shared Function 特殊边框(编号 As Int64, M As 行, 旧 As Thickness, Optional 提示 As String = "") As Thickness
        Dim D As New 编号
        D.分解(编号)
        Dim 大小 = 旧
        For i = 0 To M.特殊格.Count - 1
            Dim T = 特格转单元(M.特殊格(i))
            Dim S As New 编号
            S.分解(T.编号)
            Dim 跨列相同 As Boolean = Int(D.列 / M.列数) = Int(S.列 / M.列数) Or (S.列 = D.列 Or S.列 = 999)
            Dim 跨行相同 As Boolean = IIf(Int(D.列 / M.列数) Mod (M.跨行 + 1) = Int(S.列 / M.列数) Mod (M.跨行 + 1), True, False)
            Dim 跨行跟随 As Boolean = IIf(T.规则.整格同步 = True, IIf(S.行 = D.行, True, False), False)
            Dim 跨行统随 As Boolean = IIf(T.规则.整组同步 = True, IIf(S.组 = D.组, True, IIf(S.行 = D.行, True, False)), IIf(S.行 = D.行, True, False))
            Dim 整列同步 As Boolean = Int(D.列 / M.列数) = Int(S.列 / M.列数) Or D.列 Mod M.列数 = S.列 Mod M.列数
            Dim 跨行同步 As Boolean = IIf(M.排列 = 流式排列.左右上下, (D.列 Mod M.列数 = S.列 Mod M.列数) And (S.行 = D.行 Or D.行 = 0 Or S.行 = 0), (Int(D.列 / M.行数) = Int(S.列 / M.行数) And S.行 = D.行))
            Dim 整行同步 As Boolean = IIf(T.规则.整行同步 = True, 跨行相同, (S.列 Mod M.列数 = D.列 Mod M.列数) And 跨行相同)
            Dim 跨列同步 As Boolean = IIf(T.规则.整行同步 = True, 跨列相同, S.列 = D.列 OrElse S.列 = 999)
            Dim 格跟随 As Boolean = IIf(T.规则.整列同步 = True, IIf(T.规则.整行同步 = True, 整列同步, 跨行同步), IIf(T.规则.跨行同步 = True, 整行同步, 跨列同步)) Or 跨行跟随

            If (S.页 = M.页码 Or S.页 = 0 Or T.规则.跨页同步) And 格跟随 And 跨行统随 Then

                大小 = 边框取值(大小, T.边框)
                Exit For
            End If
        Next
        Return 大小
    End Function
    ''' <summary>
    ''' Returns 旧 when 新 equals 默认边框 or the fixed (6, 9, 5, 9) thickness, compared as exact doubles;
    ''' otherwise returns 新.
    ''' </summary>
    Public Shared Function 边框取值(旧 As Thickness, 新 As Thickness) As Thickness
        If (新.Left = 默认边框.Left And 新.Top = 默认边框.Top And 新.Right = 默认边框.Right And 新.Bottom = 默认边框.Bottom) Or (新.Left = 6 And 新.Top = 9 And 新.Right = 5 And 新.Bottom = 9) Then
            Return 旧
        Else
            Return 新
        End If
    End Function


End Class
