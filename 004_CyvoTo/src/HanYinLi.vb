' Holds one Chinese character's record (reading, structure, word groups, stroke path) as HanYin,
' with a Card subtype that converts to and from it. HanYin keeps word groups as a JSON string
' while Card keeps them as a List(Of Card.Zu), so ToCard deserializes and ToHanyin serializes
' through Newtonsoft.Json. CardLI wraps a list of Cards with indexed access, padding growth and
' lookups that hand back a fresh unlisted Card when nothing matches. 笔顺库 stores a whole stroke
' path as one string of "Z"-terminated segments, and 拆分 must run after 全笔 changes to refresh 列笔
' and 笔画.
Imports System
Imports System.Collections.Generic

Imports Newtonsoft.Json

Namespace CyvoTo
    ' 汉音类，初始化类存为JSON文件。
    Public Class HanYin
        Private Path As String = ""
        '轨迹
        Public Event 返回指令(ByVal 指令 As 数据指令, ByVal 编号 As Long)

        Public Property 编号 As Integer = -1
        Public Property 页码 As Integer = 0
        Public Property 组号 As Integer = 0
        Public Property 可见 As System.Windows.Visibility = System.Windows.Visibility.Visible
        Public Property 读音 As String = ""
        Public Property 音库 As New List(Of String)
        Public Property 部首 As String = ""
        Public Property 结构 As String = ""
        Public Property 造句 As String = ""
        Public Property 组词 As String = ""
        Public Property 附加 As String = ""
        Public Property 偏移 As System.Windows.Point = New System.Windows.Point(0, 0)
        Public Property 缩放 As Integer = 1
        Public Property 字色 As System.Windows.Media.SolidColorBrush = 颜色.可调笔刷
        Public Property 自行 As Integer = 1
        Public Property 词数 As Integer = 0
        Public Property 词长 As Integer = 2
        Public Property 区域 As System.Windows.Rect = New System.Windows.Rect With {
            .X = 0,
            .Y = 0,
            .Width = 0,
            .Height = 0
        }
        '手写
        Public Property 手写 As New 手写字
        Public Property 汉字 As String = ""
        Public Property 字体 As New System.Windows.Media.FontFamily("Kaiti")
        Public Property 图片 As String = ""
        Public Property 点阵 As New 散点字
        Public Property 区块 As String = ""

        '临时
        Dim I As Integer = 0
        Public Function [Next]() As String
            Try

                I += 1
                读音 = 音库(I Mod 音库.Count)
            Catch ex As Exception
                读音 = ""
            End Try
            Return 读音
        End Function

        Private Function 笔画数()
            ' UBound of the split counts "Z" separators: "aZbZ" splits into three parts, so the
            ' result is 2.
            Return UBound(Split(Path, "Z"))
        End Function

        Public Function ToCard() As Card
            Dim u As New Card
            u.汉字 = 汉字
            u.结构 = 结构
            u.编号 = 编号
            u.读音 = 读音
            u.造句 = 造句
            u.部首 = 部首
            u.附加 = 附加
            ' Assigning a List copies the reference, so the Card and this HanYin share one 音库 and
            ' later 增拼音 calls show in both.
            u.音库 = 音库
            u.笔顺 = 笔顺
            ' u is typed Card, so this sets Card's list rather than the inherited string. When
            ' deserialization yields Nothing, the If falls back to a new empty list.
            u.组词 = If(JsonConvert.DeserializeObject(Of List(Of Card.Zu))(组词), New List(Of Card.Zu))
            Return u
        End Function

        Public Sub 增拼音(ByVal P As String)
            ' Adds P only when no equal string is present, so duplicate readings are ignored.
            If 音库.FindIndex(Function(x) x = P) < 0 Then 音库.Add(P)
        End Sub

        Public Property 解析 As New 解析字
        Public Property 笔势 As New 笔势字
        Public Property 笔画 As New 笔画字
        Public Property 偏旁 As New 部首字
        Public Property 矢量 As String = ""
        Public Property 已拆解 As Boolean = False
        Public Property 笔顺 As 笔顺库 = New 笔顺库
    End Class


    Public Class Card
        Inherits HanYin
        Public Property 音序 As String = ""

        Public Property 字序 As Integer = 0

        ''' <summary>
        ''' This list hides the inherited string 组词. Conversion moves it through that string as
        ''' JSON, so the string must hold a serialized List(Of Zu), or be empty for no groups.
        ''' </summary>
        Public Property 组词 As New List(Of Card.Zu)
        ''' <summary>
        ''' Joins each group's Cizu with no separator and groups with one space. Groups ["大","小"]
        ''' and ["人"] give "大小 人"; Trim drops the space added before the first group.
        ''' </summary>
        Public Function 词组() As String
            Dim s As String = ""
            For i As Integer = 0 To 组词.Count - 1
                Dim uu As String = ""
                For j As Integer = 0 To 组词(i).Cizu.Count - 1
                    uu = uu + 组词(i).Cizu(j)
                Next
                s = s + " " + uu
            Next
            s = Trim(s)
            Return s

        End Function

        ''' <summary>
        ''' Serializes Card's list back into HanYin's string form. It also copies 词数 and 词长, which
        ''' ToCard does not set.
        ''' </summary>
        Public Function ToHanyin() As HanYin
            Dim uu = New HanYin
            uu.汉字 = 汉字
            uu.组词 = JsonConvert.SerializeObject(组词)
            uu.结构 = 结构
            uu.编号 = 编号
            uu.读音 = 读音
            uu.造句 = 造句
            uu.部首 = 部首
            uu.附加 = 附加
            uu.音库 = 音库
            uu.词数 = 词数
            uu.词长 = 词长
            uu.笔顺 = 笔顺
            Return uu
        End Function

        ''' <summary>
        ''' One word group. ZuCi concatenates Cizu exactly as the inner loop of 词组 does.
        ''' </summary>
        Public Class Zu
            Public Property Id As Integer = 0
            Public Property Pinyin As New List(Of String)
            Public Property Cizu As New List(Of String)

            Public Function ZuCi() As String
                Dim s As String = ""
                For i As Integer = 0 To Cizu.Count - 1
                    s = s & Cizu(i)
                Next
                Return s
            End Function
        End Class
        Public Class Ci
            Public Property Id As Integer = 0
            Property Ci As String = ""
        End Class
    End Class

    Public Class CardLI
        Public Property 词数 As Integer = 0
        Public Property 词长 As Integer = 2
        Public Property 总页 As Integer = 0
        Public Property 加载 As Boolean = False
        Public Sub New()
        End Sub

        ' 属性：让集合可以直接访问
        Public Property LI As New List(Of Card)
        ' 通过索引取集合，类名[下标]
        Default Public Property Item(ByVal i As Integer) As Card
            Get
                ' Negative indexes are clamped to 0 on read. The setter below has no clamp and
                ' writes LI directly, so it needs an index that already exists.
                If i < 0 Then i = 0
                Return 替换.提取(LI, i)
            End Get
            Set(ByVal value As Card)
                LI(i) = value
            End Set
        End Property

        Public Function Count() As Integer
            Return LI.Count
        End Function
        Public Sub RemoveAt(id As Integer)
            LI.RemoveAt(id)
        End Sub
        Public Sub RemoveRange(id As Integer, cou As Integer)
            LI.RemoveRange(id, cou)
        End Sub
        Public Sub Add(c As Card)
            LI.Add(c)
        End Sub
        ''' <summary>
        ''' Appends cards from the current Count through index N inclusive, numbering each by its
        ''' index and passing 1-based position i + 1 into S. With Count 3 and N 5 it adds cards 3, 4
        ''' and 5; when Count already exceeds N nothing is added.
        ''' </summary>
        Public Sub Add(N As Integer, S As String)
            For i = LI.Count To N
                Dim cc As New Card
                cc.编号 = i
                cc.汉字 = 替换.提取(S, i + 1, 1)
                LI.Add(cc)
            Next

        End Sub

        ''' <summary>
        ''' S is ByVal, so the updated text is local and only feeds the padding cards. The list is
        ''' padded through index 字序, so with Count 2 and 字序 4 cards 2 and 3 are added, then slot 4
        ''' is filled with CC.
        ''' </summary>
        Public Sub Edit(S As String, CC As Card)
            S = 替换.文本更新(S, CC.汉字, CC.字序, 1)
            CC.编号 = CC.字序

            For i = LI.Count To CC.字序
                Dim 新卡 As New Card
                新卡.编号 = i
                新卡.汉字 = 替换.提取(S, i + 1, 1)
                LI.Add(新卡)
            Next
            LI(CC.字序) = CC
        End Sub

        Public Sub Clear()
            LI.Clear()
        End Sub
        ''' <summary>
        ''' Setting 全笔 to "" makes 拆分 take its short-path branch, so every card ends with 笔画 0 and
        ''' an empty 列笔.
        ''' </summary>
        Public Sub ClearPath()
            For i As Integer = 0 To LI.Count - 1
                LI(i).笔顺.全笔 = ""
                LI(i).笔顺.拆分("CardLI>>ClearPath")
            Next
        End Sub
        Public Sub ClearZuci()
            For i As Integer = 0 To LI.Count - 1
                LI(i).组词 = New List(Of Card.Zu)
            Next
        End Sub

        ''' <summary>
        ''' Picks the 序列-th card on the given page in list order. If the page has fewer cards, the
        ''' new Card carrying the requested 页码 and 编号 is returned without being added to LI. A
        ''' negative 序列 throws inside the Try, and the placeholder is returned.
        ''' </summary>
        Public Function 提取(ByVal 页码 As Integer, ByVal 序列 As Integer) As Card
            Dim u As New Card With {.页码 = 页码, .编号 = 序列}
            Try
                Dim p = LI.FindAll(Function(x) x.页码 = 页码)
                If p.Count > 序列 Then
                    u = p(序列)
                End If
            Catch ex As Exception
                Tlog.输出(ex)
            End Try
            Return u
        End Function

        ''' <summary>
        ''' Returns the first card in list order whose 编号 matches, otherwise a new unlisted Card
        ''' with that 编号.
        ''' </summary>
        Public Function 提取(ByVal 编号 As Integer) As Card
            Dim u As New Card With {.编号 = 编号}
            Try
                Dim p = LI.FindAll(Function(x) x.编号 = 编号)
                If p.Count > 0 Then
                    u = p.First
                End If
            Catch ex As Exception
                Tlog.输出(ex.ToString(), False)
            End Try
            Return u
        End Function

    End Class

    Public Class HanYinLi

        Public Property Li As List(Of HanYin) = New List(Of HanYin)
    End Class
    Public Class 笔顺库
        Private _全部 As String = ""
        Property 全笔 As String = ""
        '多笔顺
        Property 默认 As Boolean = True

        '笔画
        Property 笔画 As Integer = 0
        Property 显示 As String = ""
        Property 起笔 As Integer = 1
        Property 落笔 As Integer = 1
        Property 列笔 As List(Of String) = New List(Of String)

        ''' <summary>
        ''' When i exceeds 列笔.Count it returns index 笔画 - 1, the last real stroke. When i equals
        ''' Count, 列笔(i) throws and "" is returned.
        ''' </summary>
        Public Function 分笔(ByVal i As Integer) As String
            Try
                If 列笔.Count < i Then Return 列笔(笔画 - 1)
                Return 列笔(i)
            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Rebuilds segments 起 through 落 - 1 with their "Z" restored; "aZbZcZ" with 起 0 and 落 2
        ''' gives "aZbZ". If indexing fails midway, the text built so far is returned.
        ''' </summary>
        Public Function 区间(ByVal 起 As Integer, 落 As Integer) As String
            Dim 单笔 As String = ""

            Try
                If 列笔.Count < 落 Then 落 = 笔画
                Dim u() = Split(全笔, "Z")
                For j = 起 To 落 - 1
                    单笔 = 单笔 & u(j) & "Z"
                Next

            Catch ex As Exception
            End Try

            Return 单笔
        End Function

        ''' <summary>
        ''' Paths under 10 characters count as no strokes. "abcdZefghZ" splits into "abcd", "efgh"
        ''' and "", giving 笔画 2 and 列笔 ["abcdZ", "efghZ", "Z"], so 列笔 holds one entry more than 笔画.
        ''' </summary>
        Sub 拆分(ByVal 提示 As String)
            Try
                列笔.Clear()
                If 全笔.Length < 10 Then
                    笔画 = 0
                Else
                    Dim u() = Split(全笔, "Z")
                    笔画 = UBound(u)
                    For j As Integer = 0 To UBound(u)
                        列笔.Add(u(j) & "Z")
                    Next

                End If
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                笔画 = 0
                列笔.Clear()
            End Try

        End Sub
    End Class
    Public Class SubStr

        ''' <summary>
        ''' Drops the first star characters: ("abcdef", 2) gives "cdef". A star larger than the
        ''' length makes Right's count negative, which throws.
        ''' </summary>
        Shared Function Mid(ByVal str As String, star As Integer)
            Dim len = str.Length

            Return Microsoft.VisualBasic.Right(str, len - star)
        End Function
    End Class

End Namespace
