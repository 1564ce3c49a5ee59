' Keeps a template row's text (内容) and its list of Card objects (音画) aligned position by position,
' building the cards from the text or writing incoming card data into one slot and patching the
' text to match. Writes by index first pad 音画 with blank cards numbered by position, so any index
' up to the requested one exists. A "ϟ" character or card splits the row into numbered segments
' that the 按序号 methods read and write. The 入音画 writers route by 扩展.模式: 统一 writes into this row's
' own list, 单独 hands the card to the supplementary page whose 页码 matches 扩展.总页.当前 (or the last
' one), and 分页 is handled only by the single-argument overloads. The row also computes its drawn
' size and its internal page count from rows, columns, spans and gaps.
Imports System.Windows
Partial Public Class 模板
    Inherits 基件
    Partial Public Class 行
        Inherits 基件
        Private _循环次数 As Integer
        Private _鼠标 As 鼠标动作
        Private _事件 As 单元事件
        Public Property 循环次数() As Integer
            Get
                Return _循环次数
            End Get
            Set(ByVal lgh As Integer)
                _循环次数 = lgh
            End Set
        End Property
        Public Property 鼠标() As 鼠标动作
            Get
                Return _鼠标
            End Get
            Set(ByVal m As 鼠标动作)
                _鼠标 = m
            End Set
        End Property
        Public Property 事件() As 单元事件
            Get
                Return _事件
            End Get
            Set(ByVal m As 单元事件)
                _事件 = m
            End Set
        End Property
        ''' <summary>
        ''' Counts display rows when each one takes 跨行 + 1 grid rows, rounding up: 行数 = 7, 跨行 = 1
        ''' gives 7 Mod 2 = 1, so Int(3.5) + 1 = 4.
        ''' </summary>
        Public Function 真行() As Integer
            If 行数 Mod (跨行 + 1) = 0 Then
                Return 行数 / (跨行 + 1)
            Else
                Return Int(行数 / (跨行 + 1)) + 1
            End If
        End Function
        ''' <summary>
        ''' Turns the brush alpha (0 to 255) into a percentage, so A = 128 gives 50.19, stored as
        ''' 50.
        ''' </summary>
        Public Function 背景透明() As Integer
            Return 背景颜色.Color.A / 255 * 100
        End Function
        Public Function 整体背透() As Integer
            Return 整体背色.Color.A / 255 * 100
        End Function
        ''' <summary>
        ''' Any failure of the index lookup, such as an Id outside 音画, yields a new blank Card
        ''' instead of an exception.
        ''' </summary>
        Public Function 卡片(ByVal Id As Integer) As CyvoTo.Card
            Try
                Return 音画(Id)
            Catch ex As Exception
                Return New CyvoTo.Card
            End Try
        End Function
        ''' <summary>
        ''' For letter content the list is rebuilt from scratch. For any other content the existing
        ''' cards are patched in place and then cut back to the text's length.
        ''' </summary>
        Public Sub 内容转音画(ByVal 提示 As String, Optional ByVal 词数 As Integer = 0, Optional ByVal 词长 As Integer = 2)
            If 元素 = 内容类型.字母 Then
                音画.Clear()
                ' The trimmed text decides between words and characters. The character loop still
                ' walks the untrimmed 内容, so leading or trailing spaces become cards of their own.
                Dim j As Array = Split(Me.内容.Trim, " ")
                If j.Length <= 1 Then
                    For i As Integer = 0 To Len(内容) - 1
                        Dim c As String = CyvoTo.替换.提取(内容, i + 1, 1)
                        Dim card As New CyvoTo.Card
                        ' 音画 was just cleared, so 赋值 finds no earlier card at index i to reuse.
                        card = 赋值(i, c)
                        音画.Add(card)
                        card.编号 = i
                    Next
                Else
                    For i As Integer = 0 To j.Length - 1
                        Dim c As String = j(i)
                        Dim card As New CyvoTo.Card
                        card = 赋值(i, c)
                        音画.Add(card)
                        card.编号 = i
                    Next
                End If

            Else
                ' A card already at index i is kept when its 汉字 matches the character. For
                ' example, cards 你/他/们 against text 你好 keep 你, replace 他 with the database card,
                ' and the RemoveRange after the loop drops 们.
                For i As Integer = 0 To Len(内容) - 1
                    Dim c As String = CyvoTo.替换.提取(内容, i + 1, 1)
                    Dim card As New CyvoTo.Card
                    Dim db As New Dbconn
                    card = db.GetLite(提示, c, i, 词数, 词长)

                    If i < 音画.Count Then
                        If 音画(i).汉字 <> c Then
                            音画(i) = card
                        End If
                    Else
                        音画.Add(card)
                    End If

                    card.编号 = i
                Next
                音画.RemoveRange(Len(内容), 音画.Count - Len(内容))
            End If
        End Sub
        ''' <summary>
        ''' Same walk as the non-letter branch above, but every slot is overwritten with 赋值's
        ''' result, so a matching card survives only through 赋值 itself.
        ''' </summary>
        Public Sub 音画初赋值()
            For i As Integer = 0 To Len(Me.内容) - 1
                Dim c As String = CyvoTo.替换.提取(内容, i + 1, 1)
                Dim card As New CyvoTo.Card
                card = 赋值(i, c)

                If i < 音画.Count Then
                    音画(i) = card
                Else
                    音画.Add(card)
                End If

                card.编号 = i
            Next
            音画.RemoveRange(Len(内容), 音画.Count - Len(内容))
        End Sub
        ''' <summary>
        ''' The default result is a bare card holding 字 and index S. It is replaced by the card
        ''' already at position S when that card's 汉字 matches, and by a database card when it
        ''' differs.
        ''' </summary>
        Public Function 赋值(ByVal S As Integer, ByVal 字 As String) As CyvoTo.Card
            Dim 中 As New CyvoTo.Card
            中.汉字 = 字
            中.编号 = S
            赋值 = 中
            Try
                ' 提取 is called with the 1-based position S + 1. If the result is empty, First
                ' throws, the Catch swallows it, and the bare default card is returned.
                Dim b As List(Of CyvoTo.Card) = CyvoTo.替换.提取(音画, S + 1, 1)
                赋值 = b.First()
                If b.Count > 0 AndAlso b.First.汉字 <> 字 Then
                    Dim db As Dbconn = New Dbconn
                    赋值 = db.GetLite("模板>>>>>>>>赋值", 字, S, 0, 2)
                End If
            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' Pads the list up to index I, writes C's character into 内容 at I, and stores C in that
        ''' slot. Failures are logged rather than raised.
        ''' </summary>
        Public Sub 音画赋值(ByVal C As CyvoTo.Card, Optional ByVal I As Integer = 0)
            Try
                ' This adds I − Count + 1 cards when the list is short: with Count 2 and I 4 it
                ' adds cards numbered 2, 3 and 4. It adds nothing otherwise.
                For n As Integer = 音画.Count To I
                    音画.Add(New CyvoTo.Card With {.编号 = n})
                Next
                内容 = CyvoTo.替换.文本更新(内容, C.汉字, I, 1)
                Me.音画(I) = C
            Catch ex As Exception
                CyvoTo.Tlog.输出(ex)
            End Try
        End Sub
        Public Sub 类型赋值(ByVal C As CyvoTo.Card, ByVal I As Integer, ByVal 类型 As 文本类型)
            Try
                For n As Integer = 音画.Count To I
                    音画.Add(New CyvoTo.Card With {.编号 = n})
                Next


                ' Only the attribute picked by 类型 is copied into the existing card. Any other 文本类型
                ' value pads the list and changes nothing else.
                Select Case 类型
                    Case 文本类型.结构
                        Me.音画(I).结构 = C.结构
                    Case 文本类型.部首
                        Me.音画(I).部首 = C.部首
                    Case 文本类型.拼音
                        Me.音画(I).读音 = C.读音
                End Select

            Catch ex As Exception
                CyvoTo.Tlog.输出(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Treats 内容 as segments separated by "ϟ" and returns segment 序号, after appending 连续字符("",
        ''' 序号) to the text.
        ''' </summary>
        Public Function 按序号内容取值(ByVal 序号 As Integer) As String
            Return Split(Me.内容 + CyvoTo.替换.连续字符("", 序号), "ϟ")(序号)
        End Function
        ''' <summary>
        ''' Separator cards only advance the segment counter and are never returned. For A, B, ϟ, C,
        ''' 序号 1 gives [C], and an out-of-range 序号 gives an empty list.
        ''' </summary>
        Public Function 按序号音画取值(ByVal 序号 As Integer) As List(Of CyvoTo.Card)
            Dim cs As New List(Of CyvoTo.Card)
            Dim s As Integer = 0
            For i As Integer = 0 To Me.音画.Count - 1
                If Me.音画(i).汉字 = "ϟ" Then
                    s += 1
                Else
                    If s = 序号 Then
                        cs.Add(音画(i))
                    End If
                End If
            Next
            Return cs
        End Function
        ''' <summary>
        ''' Splits 音画 into segments at "ϟ" cards, pads the target segment and position with blank
        ''' cards, sets the card, then flattens the segments back into a new list.
        ''' </summary>
        Public Sub 按序号音画赋值(ByVal C As CyvoTo.Card, ByVal 位置 As Integer, ByVal 序号 As Integer)
            Try
                Dim x As New List(Of List(Of CyvoTo.Card))
                Dim s As Integer = 0
                x.Add(New List(Of CyvoTo.Card))
                For i As Integer = 0 To Me.音画.Count - 1
                    If Me.音画(i).汉字 = "ϟ" Then
                        s += 1
                        x.Add(New List(Of CyvoTo.Card))
                    Else
                        x(s).Add(音画(i))
                    End If
                Next
                For i As Integer = x.Count To 序号
                    x.Add(New List(Of CyvoTo.Card))
                Next
                For i As Integer = x(序号).Count To 位置
                    x(序号).Add(New CyvoTo.Card)
                Next
                x(序号)(位置) = C

                ' Fresh separator cards holding only 汉字 "ϟ" go between segments, so the original
                ' separator cards are not carried over.
                Dim k As New List(Of CyvoTo.Card)
                For i As Integer = 0 To x.Count - 1
                    If i > 0 Then k.Add(New CyvoTo.Card With {.汉字 = "ϟ"})
                    For j As Integer = 0 To x(i).Count - 1
                        k.Add(x(i)(j))
                    Next
                Next
                内容 = CyvoTo.替换.按序号更新位置文本(内容, C.汉字, 位置, 序号)
                ' The list is swapped only after the text update succeeds. If that update throws,
                ' the old 音画 stays in place and the error is logged.
                Me.音画 = k
            Catch ex As Exception
                CyvoTo.Tlog.输出(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Copies only the character and the handwriting image and vector into the existing card at
        ''' 列值, and keeps that card's other data.
        ''' </summary>
        Public Sub 手写入音画(ByVal C As CyvoTo.Card, ByVal 列值 As Integer)
            For i As Integer = 音画.Count To 列值
                音画.Add(New CyvoTo.Card With {.编号 = i})
            Next
            内容 = CyvoTo.替换.文本更新(内容, C.汉字, 列值, 1)
            音画(列值).汉字 = C.汉字
            音画(列值).手写.图像 = C.手写.图像
            音画(列值).手写.矢量 = C.手写.矢量
        End Sub
        ''' <summary>
        ''' Same as the overload above, using the card's own 字序 as the index.
        ''' </summary>
        Public Sub 手写入音画(ByVal C As CyvoTo.Card)
            For i As Integer = 音画.Count To C.字序
                音画.Add(New CyvoTo.Card With {.编号 = i})
            Next
            内容 = CyvoTo.替换.文本更新(内容, C.汉字, C.字序, 1)
            音画(C.字序).汉字 = C.汉字
            音画(C.字序).手写.图像 = C.手写.图像
            音画(C.字序).手写.矢量 = C.手写.矢量
        End Sub
        ''' <summary>
        ''' Acts only when this row's 编号 equals 序列. In 统一 mode it pads to C.编号 and sets 汉字 and 点阵.
        ''' Exceptions, such as from an empty 补充 list, are swallowed.
        ''' </summary>
        Public Sub 散点入音画(ByVal C As CyvoTo.Card, ByVal 序列 As Long)
            If Me.编号 = 序列 Then
                Try
                    Select Case 扩展.模式
                        Case 页码扩展.内容模式.统一
                            For i As Integer = 音画.Count To C.编号
                                音画.Add(New CyvoTo.Card With {.编号 = i})
                            Next
                            音画(C.编号).汉字 = C.汉字
                            音画(C.编号).点阵 = C.点阵
                        Case 页码扩展.内容模式.单独
                            ' Looks for the supplementary page for the current page number and
                            ' falls back to the last supplementary page when none matches.
                            Dim i As Integer = 扩展.补充.FindIndex(Function(ByVal x As 页码扩展.补充页) x.页码 = 扩展.总页.当前)
                            If i >= 0 Then
                                扩展.补充(i).散点赋值(C)
                            Else
                                扩展.补充.Last.散点赋值(C)
                            End If
                        ' 分页 leaves the card unwritten in this overload.
                        Case 页码扩展.内容模式.分页

                    End Select
                Catch ex As Exception

                End Try
            End If
        End Sub
        ''' <summary>
        ''' Same routing as 散点入音画, copying 解析 instead of 点阵.
        ''' </summary>
        Public Sub 解析入音画(ByVal C As CyvoTo.Card, ByVal 序列 As Long)
            If Me.编号 = 序列 Then
                Try
                    Select Case 扩展.模式
                        Case 页码扩展.内容模式.统一
                            For i As Integer = 音画.Count To C.编号
                                音画.Add(New CyvoTo.Card With {.编号 = i})
                            Next
                            音画(C.编号).汉字 = C.汉字
                            音画(C.编号).解析 = C.解析
                        Case 页码扩展.内容模式.单独
                            Dim i As Integer = 扩展.补充.FindIndex(Function(ByVal x As 页码扩展.补充页) x.页码 = 扩展.总页.当前)
                            If i >= 0 Then
                                扩展.补充(i).解析赋值(C)
                            Else
                                扩展.补充.Last.解析赋值(C)
                            End If
                        Case 页码扩展.内容模式.分页

                    End Select
                Catch ex As Exception

                End Try
            End If
        End Sub
        ''' <summary>
        ''' Has no row check and accepts only 编号 up to 1000. After writing, it rebuilds 内容 from the
        ''' cards. A negative 编号 pads nothing, fails on the index, and is silently ignored.
        ''' </summary>
        Public Sub 解析入音画(ByVal C As CyvoTo.Card)
            If C.编号 <= 1000 Then
                Try
                    Select Case 扩展.模式
                        ' 分页 (an Auto page after a page turn) reads the same list at the page's offset
                        ' (单元内容), so the card goes in under its 编号 there too, as 笔势入音画 does.
                        Case 页码扩展.内容模式.统一, 页码扩展.内容模式.分页
                            For i As Integer = 音画.Count To C.编号
                                音画.Add(New CyvoTo.Card With {.编号 = i})
                            Next
                            音画(C.编号).汉字 = C.汉字
                            音画(C.编号).解析 = C.解析
                            更新内容()
                        Case 页码扩展.内容模式.单独
                            Dim i As Integer = 扩展.补充.FindIndex(Function(ByVal x As 页码扩展.补充页) x.页码 = 扩展.总页.当前)
                            If i >= 0 Then
                                扩展.补充(i).解析赋值(C)
                            Else
                                扩展.补充.Last.解析赋值(C)
                            End If
                    End Select
                Catch ex As Exception

                End Try
            End If
        End Sub
        ''' <summary>
        ''' Same routing as 散点入音画, copying 笔势. Each call writes this row's number, 序列, mode and card
        ''' index to the trace output.
        ''' </summary>
        Public Sub 笔势入音画(ByVal C As CyvoTo.Card, ByVal 序列 As Long)
            If Me.编号 = 序列 Then
                Try
                    Trace.WriteLine("编号==" & Me.编号 & "    序列====" & 序列 & "   扩展.模式===" & 扩展.模式.ToString & "     C.编号====" & C.编号)
                    Select Case 扩展.模式
                        Case 页码扩展.内容模式.统一
                            For i As Integer = 音画.Count To C.编号
                                音画.Add(New CyvoTo.Card With {.编号 = i})
                            Next
                            音画(C.编号).汉字 = C.汉字
                            音画(C.编号).笔势 = C.笔势
                        Case 页码扩展.内容模式.单独
                            Dim i As Integer = 扩展.补充.FindIndex(Function(ByVal x As 页码扩展.补充页) x.页码 = 扩展.总页.当前)
                            If i >= 0 Then
                                扩展.补充(i).笔势赋值(C)
                            Else
                                扩展.补充.Last.笔势赋值(C)
                            End If
                        Case 页码扩展.内容模式.分页

                    End Select
                Catch ex As Exception

                End Try
            End If
        End Sub
        ''' <summary>
        ''' Joins every card's 汉字, putting a space where it is empty so text positions stay aligned
        ''' with card indexes: cards 你, "", 好 give "你 好".
        ''' </summary>
        Private Sub 更新内容()
            内容 = ""
            For i As Integer = 0 To Me.音画.Count - 1
                If Me.音画(i).汉字 = "" Then
                    内容 &= " "
                Else
                    内容 &= Me.音画(i).汉字
                End If
            Next
        End Sub
        ''' <summary>
        ''' Unlike the single-argument 解析入音画, this sets 汉字 on the card but does not rebuild 内容
        ''' afterwards.
        ''' </summary>
        Public Sub 笔势入音画(ByVal C As CyvoTo.Card)
            If C.编号 <= 1000 Then
                Try
                    Select Case 扩展.模式
                        ' 分页 (an Auto page after a page turn) reads the same list at the page's offset
                        ' (单元内容), so the card goes in under its 编号 there too.
                        Case 页码扩展.内容模式.统一, 页码扩展.内容模式.分页
                            For i As Integer = 音画.Count To C.编号
                                音画.Add(New CyvoTo.Card With {.编号 = i})
                            Next
                            音画(C.编号).汉字 = C.汉字
                            音画(C.编号).笔势 = C.笔势
                        Case 页码扩展.内容模式.单独
                            Dim i As Integer = 扩展.补充.FindIndex(Function(ByVal x As 页码扩展.补充页) x.页码 = 扩展.总页.当前)
                            If i >= 0 Then
                                扩展.补充(i).笔势赋值(C)
                            Else
                                扩展.补充.Last.笔势赋值(C)
                            End If
                    End Select
                Catch ex As Exception

                End Try
            End If
        End Sub
        ''' <summary>
        ''' Has no row check or index limit, copies only 读音, and does nothing in 分页 mode.
        ''' </summary>
        Public Sub 读音入音画(ByVal C As CyvoTo.Card)
            Try
                Select Case 扩展.模式
                    Case 页码扩展.内容模式.统一
                        For i As Integer = 音画.Count To C.编号
                            音画.Add(New CyvoTo.Card With {.编号 = i})
                        Next
                        音画(C.编号).读音 = C.读音
                    Case 页码扩展.内容模式.单独
                        Dim i As Integer = 扩展.补充.FindIndex(Function(ByVal x As 页码扩展.补充页) x.页码 = 扩展.总页.当前)
                        If i >= 0 Then
                            扩展.补充(i).读音赋值(C)
                        Else
                            扩展.补充.Last.读音赋值(C)
                        End If
                    Case 页码扩展.内容模式.分页

                End Select
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' On an empty list, a first card holding the whole 内容 as its character is created.
        ''' </summary>
        Public Function 首项() As CyvoTo.Card
            If Me.音画.Count <= 0 Then Me.音画.Add(New CyvoTo.Card With {.汉字 = Me.内容, .编号 = 0})
            Return 音画.First
        End Function
        ''' <summary>
        ''' Replaces the first card, or adds C when the list is empty.
        ''' </summary>
        Public Function 首项(ByVal C As CyvoTo.Card) As CyvoTo.Card
            If Me.音画.Count <= 0 Then
                Me.音画.Add(C)

            Else
                Me.音画(0) = C
            End If
            Return 音画.First
        End Function

        ''' <summary>
        ''' Changes only the first card's 汉字, creating a blank card numbered 0 if needed.
        ''' </summary>
        Public Function 首项(ByVal C As String) As CyvoTo.Card
            If Me.音画.Count <= 0 Then Me.音画.Add(New CyvoTo.Card With {.编号 = 0})
            Me.音画(0).汉字 = C
            Return 音画.First
        End Function
        ''' <summary>
        ''' Rebuilds 音画 with one card per space-separated piece of 内容, storing each piece as 读音.
        ''' </summary>
        Public Sub 拼音转音画()
            音画.Clear()
            Dim c As List(Of String) = CyvoTo.替换.字符串转列表(Me.内容, " ")
            For i As Integer = 0 To c.Count - 1
                音画.Add(New CyvoTo.Card With {.读音 = c(i), .编号 = i})
            Next
        End Sub
        ''' <summary>
        ''' Clears each card's 矢量 and resets its 笔顺 in place, leaving the rest of each card
        ''' untouched.
        ''' </summary>
        Public Sub 音画压缩()
            音画.ForEach(Sub(x As CyvoTo.Card)
                           x.矢量 = ""
                           x.笔顺 = New CyvoTo.笔顺库
                       End Sub)
        End Sub
        ''' <summary>
        ''' Starts from a 60 by 60 fallback. An exception from the width line keeps both values at
        ''' 60, while one from the height line keeps the computed width with a height of 60.
        ''' </summary>
        Public Function 长宽(ByVal M As Size) As Size
            Dim 宽 As Integer = 60 '超出边缘矩形长宽
            Dim 高 As Integer = 60 '超出边缘矩形长宽
            Try
                ' This writes the clamped values back to 列数 and 行数, not just to locals.
                If 列数 <= 0 Then 列数 = 1
                If 行数 <= 0 Then 行数 = 1
                ' Width is columns × cell width, plus one 间距 per group of 内列 columns (rounded up),
                ' plus the side margins, minus one 间距. For example, 列数 5, 内列 2, cell 40, 间距 10 and
                ' margins 5 + 5 give 200 + 30 + 10 − 10 = 230. Height is computed the same way
                ' from rows, 内行 and 行距.
                Dim c As Size = 关联.提取单元尺寸(Me.关联, 尺寸, M)
                宽 = (列数 * c.Width) + ((Int(列数 / 内列) + IIf(列数 Mod 内列 = 0, 0, 1)) * 间距) + 框距.Left + 框距.Right - 间距
                高 = (行数 * c.Height) + ((Int(行数 / 内行) + IIf(行数 Mod 内行 = 0, 0, 1)) * 行距) + 框距.Top + 框距.Bottom - 行距
            Catch ex As Exception

            End Try
            Return New Size(宽, 高)
        End Function
        ''' <summary>
        ''' b is the number of display rows per page, as in 真行, and a is the number of pages the
        ''' cards fill under the repeat type.
        ''' </summary>
        Public Function 内部总页() As Integer
            '计算单元内部总页数
            Dim a As Integer = 1
            Dim r As Integer = 跨行 + 1
            Dim b As Integer = Int(行数 / r) + IIf(行数 Mod r = 0, 0, 1)
            Dim 内部编号 As New CyvoTo.数据.编号
            内部编号.分解(编号)
            ' 一次 divides the cards by a full page of 列数 × b, rounding up: 25 cards with 4 columns
            ' and b = 3 need 3 pages. 循环 counts one page per card, and 单行 divides by b alone.
            Select Case 重复
                Case 重复类型.一次
                    '计算方式按照单元包含的总单元数/每页单元数得出单元总页数即为单元重复次数
                    a = Int(音画.Count / (列数 * b)) + IIf(音画.Count Mod (列数 * b) = 0, 0, 1)
                Case 重复类型.循环
                    '单元处于循环状态
                    a = 音画.Count
                Case 重复类型.单行
                    a = Int(音画.Count / b) + IIf(音画.Count Mod b = 0, 0, 1)
            End Select
            ' a is used only for 分页 with 全部页, which adds it to the start page taken from 编号 (page
            ' 2 with a = 3 gives 4). Other 分页 types return that start page, and every other mode
            ' returns 页码.
            Select Case 扩展.模式
                Case 页码扩展.内容模式.分页
                    Select Case 扩展.类型
                        Case 页码扩展.扩展类型.全部页
                            内部总页 = 内部编号.页 - 1 + a
                        Case Else
                            内部总页 = 内部编号.页
                    End Select
                Case Else
                    内部总页 = 页码
            End Select


        End Function
    End Class

End Class
