' A WPF element that shows one text item of a page template, with each character in its own
' OutlinedText cell inside Tbox. 输入 picks the string from the template data and fills the cell
' pool, then hands off to 布局. 更新 applies brushes, flow direction, margins and alignment, then also
' ends in 布局. 布局 sets stroke and fill, sizes the panel and calls 单元尺寸 on each visible cell. 单元尺寸
' records each cell's rectangle in TRect so the next cell can measure the space left on its row.
' Mouse enter and leave report the item as JSON through 返回指令.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports CyvoTo
Imports Newtonsoft.Json

Public Class 文本框
    Public Property 文 As New 模板.文本
    ''' <summary>
    ''' Which chunk of the content this box shows; in paged mode it is the offset within the current
    ''' page.
    ''' </summary>
    Public Property 序号 As Integer = 0
    ''' <summary>
    ''' Number of chunks per page, used to skip earlier pages' chunks in paged mode.
    ''' </summary>
    Public Property 总量 As Integer = 1

    Private 文本 As String = ""
    ''' <summary>
    ''' Pool of character cells, one per character; it grows as needed but never shrinks, and
    ''' surplus cells are hidden instead of removed.
    ''' </summary>
    Private Tlib As New List(Of OutlinedText)
    Public Event 返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
    ''' <summary>Raises 返回指令 for ED_Text, whose frame commands report through it.</summary>
    Protected Sub 发出指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        RaiseEvent 返回指令(指令, 内容)
    End Sub
    ''' <summary>
    ''' Rectangles of the laid-out cells, rebuilt on every 输入, which 单元尺寸 reads to find where the
    ''' previous cell ended.
    ''' </summary>
    Private TRect As New List(Of Rect)

    Public Sub 输入()
        Select Case 文.扩展.模式
            Case 模板.页码扩展.内容模式.单独
                Dim IPage As 模板.页码扩展.补充页 = 文.扩展.提取()
                文本 = 按序号提取文本(IPage.文字, 序号)
            Case 模板.页码扩展.内容模式.分页
                ' Absolute page number; with 总量 = 4, 当前 = 2 and 该页 = 1, c = 2 and the chunk index
                ' is 4 + 序号. If c is zero or less, 文本 keeps its earlier value.
                Dim c As Integer = 文.扩展.总页.当前 + 文.扩展.该页 - 1
                If c > 0 Then
                    文本 = 按序号提取文本(文.内容, (总量 * (c - 1)) + 序号)
                End If
            Case Else
                文本 = 按序号提取文本(文.内容.Replace("☇", ""), 序号)
        End Select
        ' Empty text gets the prompt string, so the box is never blank and always has at least one
        ' cell.
        If 文本 = "" Then
            文本 = "右侧属性栏输入文本"
        End If
        Select Case 文.类型
            ' In template mode the letter X in 文.内容 is replaced by the card value, with a fallback
            ' for missing data (a space for pinyin, 0 for strokes, - otherwise). Outside template
            ' mode the card value alone becomes the text.
            Case 模板.文本类型.拼音 : 文本 = IIf(文.为模, 文.内容.Replace("X", IIf(文.卡片.读音 = "", " ", 文.卡片.读音)), 文.卡片.读音)
            Case 模板.文本类型.笔数 : 文本 = IIf(文.为模, 文.内容.Replace("X", IIf(文.卡片.笔顺.笔画 <= 0, "0", 文.卡片.笔顺.笔画)), 文.卡片.笔顺.笔画)
            ' This assignment removes the word 结构 from the card's own 结构 field, so the card stays
            ' changed after this call.
            Case 模板.文本类型.结构 : 文.卡片.结构 = 文.卡片.结构.Replace("结构", "") : 文本 = IIf(文.为模, 文.内容.Replace("X", IIf(文.卡片.结构 = "", "-", 文.卡片.结构)), 文.卡片.结构)
            Case 模板.文本类型.部首 : 文本 = IIf(文.为模, 文.内容.Replace("X", IIf(文.卡片.部首 = "", "-", 文.卡片.部首)), 文.卡片.部首)
            Case 模板.文本类型.组词 : 文本 = IIf(文.为模, 文.内容.Replace("X", IIf(组词() = "", "-", 组词())), 组词())
            ' Page-number format: X becomes the current page and Y the total, both converted by
            ' 数字转换 to the chosen numeral style.
            Case 模板.文本类型.页码 : 文本 = 文.扩展.总页.格式 : 文本 = 文本.Replace("X", 数字转换(文.扩展.总页.当前, 文.扩展.总页.字形)).Replace("Y", 数字转换(文.扩展.总页.总页, 文.扩展.总页.字形))
        End Select
        文本 = 文本.TrimEnd()
        文本 = Replace(文本, Space(1), "□")
        ' Creates cells only for characters beyond the current pool size. Spaces were already
        ' turned into □, so each space still gets its own cell.
        Dim m As Integer = Tlib.Count
        For i As Integer = m To Len(文本) - 1
            Dim _OutlinedText As New OutlinedText
            Tlib.Add(_OutlinedText)
            Tbox.Children.Add(_OutlinedText)
        Next
        ' Every pooled cell is visited; those past the text length are hidden, so they keep their
        ' space in layout but show nothing.
        TRect.Clear()
        For i As Integer = 1 To Tlib.Count
            Dim _OutlinedText As OutlinedText = Tlib(i - 1)
            If i <= Len(文本) Then
                Dim s As String = 提取(文本, i, 1)
                _OutlinedText.Text = s
                _OutlinedText.FontSize = 文.字号
                ' For pinyin text, characters accepted by 字母库 use the pinyin font, and all others
                ' use the template font.
                _OutlinedText.Font = IIf(文.类型 = 模板.文本类型.拼音, IIf(字母库(s), 模板.字库.拼音, 文.字体), 文.字体)
                _OutlinedText.Fill = 文.字色
                _OutlinedText.Opacity = IIf(s = "□", 0, 文.透明 / 100)
                _OutlinedText.Visibility = Windows.Visibility.Visible
            Else
                _OutlinedText.Visibility = Windows.Visibility.Hidden
            End If
        Next
        缓存.Text = 文本
        缓存.FontFamily = 文.字体
        缓存.FontSize = 文.字号
        布局(Tlog.类名)
    End Sub
    ''' <summary>
    ''' Sets the size of character i (1-based). A 占位.Z of 0 means automatic sizing. Otherwise the
    ''' cell gets the fixed 占位 size, and punctuation is narrowed or wrapped based on the room left
    ''' on the row.
    ''' </summary>
    Public Sub 单元尺寸(T As OutlinedText, i As Integer)
        If 文.占位.Z = 0 Then
            T.Width = Double.NaN
            T.Height = Double.NaN
        Else
            TrectAdd(New Rect(0, 0, 文.占位.X, 文.占位.Y), i)
            ' Only inner characters are adjusted; the first character and the last three keep the
            ' full cell width.
            If i < Len(文本) - 2 And i > 1 Then
                Dim 前 As String = Mid(文本, i - 1, 1)
                Dim 本 As String = Mid(文本, i, 1)
                Dim 后 As String = Mid(文本, i + 1, 1)
                ' A is where the previous cell ended and C is the room left in the panel; if none
                ' is left, A falls back to 0 as the start of a new row.
                Dim A As Single = TRect(i - 1).X + TRect(i - 1).Width
                Dim B As Single = Tbox.ActualWidth - 文.占位.X
                Dim C As Single = Tbox.ActualWidth - A
                If C <= 0 Then
                    A = 0
                End If
                ' Consecutive symbols are packed. A symbol followed by another symbol takes one
                ' third of a cell, and a symbol after a symbol takes two thirds, so with 占位.X = 30
                ' they become 10 and 20.
                If 是符号(本) And 是符号(后) Then
                    T.MinWidth = 文.占位.X / 3
                    T.Width = 文.占位.X / 3
                    TrectAdd(New Rect(A, 0, T.Width, 文.占位.Y), i)
                ElseIf 是符号(本) And 是符号(前) Then
                    T.MinWidth = 文.占位.X / 3 * 2
                    T.Width = 文.占位.X / 3 * 2
                    TrectAdd(New Rect(A, 0, T.Width, 文.占位.Y), i)
                ElseIf Not 是符号(本) And 是符号(后) Then
                    ' A character followed by a symbol gets a full cell if two cells fit. If only
                    ' one to two cells fit, it shrinks to two thirds so the symbol can still fit
                    ' on the same row. Otherwise it starts a new row at X = 0.
                    If C >= 文.占位.X Then
                        If C >= 文.占位.X * 2 Then
                            T.Width = 文.占位.X
                            TrectAdd(New Rect(A, 0, T.Width, 文.占位.Y), i)
                        Else
                            T.MinWidth = 文.占位.X / 3 * 2
                            T.Width = 文.占位.X / 3 * 2
                            TrectAdd(New Rect(A, 0, T.Width, 文.占位.Y), i)
                        End If
                    Else
                        T.Width = 文.占位.X
                        TrectAdd(New Rect(0, 0, T.Width, 文.占位.Y), i)
                    End If
                ElseIf Not 是符号(前) And 是符号(本) Then
                    ' A symbol after a normal character is squeezed into the remaining space. With
                    ' 占位.X = 30, ActualWidth 100 and A = 80, C = 20, so the symbol becomes 20
                    ' wide.
                    If C >= 文.占位.X Then
                        T.Width = 文.占位.X
                        TrectAdd(New Rect(A, 0, T.Width, 文.占位.Y), i)
                    ElseIf C > 0 Then
                        ' Character code 8220 is never squeezed; it takes a full cell at the start
                        ' of a new row.
                        If AscW(本) = 8220 Then
                            T.Width = 文.占位.X
                            TrectAdd(New Rect(0, 0, T.Width, 文.占位.Y), i)
                        Else
                            T.MinWidth = C
                            T.Width = C
                            TrectAdd(New Rect(A, 0, T.Width, 文.占位.Y), i)
                        End If
                    Else
                        T.Width = 文.占位.X
                        TrectAdd(New Rect(0, 0, T.Width, 文.占位.Y), i)
                    End If
                Else
                    T.Width = 文.占位.X
                    TrectAdd(New Rect(A, 0, 文.占位.X, 文.占位.Y), i)
                End If
            Else
                T.Width = 文.占位.X
            End If
            T.Height = 文.占位.Y
        End If
    End Sub
    ''' <summary>
    ''' Overwrites the entry at index i if the list already reaches it, and otherwise appends, so
    ''' repeated calls for the same position reuse the slot.
    ''' </summary>
    Private Sub TrectAdd(R As Rect, i As Integer)
        If TRect.Count > i Then
            TRect(i) = R
        Else
            TRect.Add(R)
        End If
    End Sub

    ''' <summary>
    ''' Count of the separator spaces placed before each word in 组词.
    ''' </summary>
    Public Property 空格数 As Integer
        Get
            Return Len(空格)
        End Get
        Set(value As Integer)
            ' Earlier spaces are cleared and the loop runs value times, so setting 2 leaves 2
            ' spaces.
            空格 = ""
            For i As Integer = 1 To value
                空格 += " "
            Next
        End Set
    End Property
    Private 空格 As String = ""
    Public Property 回车 As Integer = 0
    ''' <summary>
    ''' Joins the pieces of each word into one string and puts 空格 before it. When 回车 is nonzero, a
    ''' vbCr goes before every word whose index is a multiple of 回车. With 回车 = 2 and three words,
    ''' the result is CR, w0, w1, CR, w2, each word led by the spaces.
    ''' </summary>
    Private Function 组词() As String
        Dim S As String = ""
        For i As Integer = 0 To 文.卡片.组词.Count - 1
            Dim C As String = ""
            For c1 As Integer = 0 To 文.卡片.组词(i).Cizu.Count - 1
                C += 文.卡片.组词(i).Cizu(c1)
            Next
            If 回车 <> 0 Then
                If i Mod 回车 = 0 Then
                    S &= vbCr
                End If
            End If
            S = S & 空格 & C
        Next
        Return S
    End Function
    ''' <summary>
    ''' Formats a page number: Chinese numerals, Roman numerals through 阿拉伯转希腊, or plain digits for
    ''' any other type.
    ''' </summary>
    Private Function 数字转换(原 As Integer, 结果 As 模板.数字类型) As String
        Dim R As String
        Select Case 结果
            Case 模板.数字类型.中文数字 : R = 阿拉伯转中文(原)
            Case 模板.数字类型.罗马数字 : R = 阿拉伯转希腊(原)
            Case Else : R = 原.ToString
        End Select
        Return R
    End Function
    ''' <summary>
    ''' Reapplies appearance and flow direction without reselecting text. The optional hint is only
    ''' appended to the label passed to 布局.
    ''' </summary>
    Public Sub 更新(Optional 提示 As String = "")
        Background = 笔刷(文.背透, 文.背色, False)
        BorderBrush = 笔刷(文.边透, 文.边色, False)
        BorderThickness = 文.边框
        Select Case 文.方向
            Case 模板.流式排列.左右上下
                '左->右-上->下
                Tbox.Orientation = Orientation.Horizontal
                Tbox.LayoutTransform = New ScaleTransform(1, 1)
                Dim i As Integer = 0
                Tlib.ForEach(Sub(x As OutlinedText)
                                 x.LayoutTransform = New ScaleTransform(1, 1)
                                 If 文.类型 = 模板.文本类型.组词 Then
                                     Select Case x.Text

                                         Case Space(1)
                                             x.Margin = New Thickness(文.间距.X / 2, 文.间距.Y / 2, 文.间距.X / 2, 文.间距.Y / 2)
                                         Case vbCr
                                             ' For word lists, a vbCr cell is stretched from its
                                             ' own left edge to the control's right edge, with a
                                             ' height of 1, so the following words start on the
                                             ' next row.
                                             x.Width = ActualWidth - x.TransformToAncestor(Tbox).Transform(New Point(0, 0)).X
                                             x.Height = 1
                                             x.Margin = New Thickness(0, 文.间距.Y / 2, 0, 文.间距.Y / 2)

                                         Case Else
                                             x.Margin = New Thickness(0, 文.间距.Y / 2, 0, 文.间距.Y / 2)
                                     End Select
                                 Else
                                     x.Margin = New Thickness(文.间距.X / 2, 文.间距.Y / 2, 文.间距.X / 2, 文.间距.Y / 2)
                                 End If
                                 i += 1
                             End Sub)
            Case 模板.流式排列.上下右左
                '上->下-右->左
                Tbox.Orientation = Orientation.Vertical
                ' Right-to-left vertical flow mirrors the panel horizontally. Each cell is
                ' mirrored again so its glyph reads normally while columns run from right to left.
                Tbox.LayoutTransform = New System.Windows.Media.ScaleTransform(-1, 1)
                Tlib.ForEach(Sub(x As OutlinedText)
                                 If 文.占位.Z = 0 Then
                                     x.Width = Double.NaN
                                     x.Height = Double.NaN
                                 Else
                                     x.Width = 文.占位.X
                                     x.Height = 文.占位.Y
                                 End If
                                 x.LayoutTransform = New System.Windows.Media.ScaleTransform(-1, 1)
                                 x.Margin = New Thickness(文.间距.X / 2, 文.间距.Y / 2, 文.间距.X / 2, 文.间距.Y / 2)
                             End Sub)
            Case 模板.流式排列.上下左右
                '上->下-左->右
                Tbox.Orientation = Orientation.Vertical
                Tbox.LayoutTransform = New System.Windows.Media.ScaleTransform(1, 1)
                Tlib.ForEach(Sub(x As OutlinedText)
                                 If 文.占位.Z = 0 Then
                                     x.Width = Double.NaN
                                     x.Height = Double.NaN
                                 Else
                                     x.Width = 文.占位.X
                                     x.Height = 文.占位.Y
                                 End If
                                 x.LayoutTransform = New System.Windows.Media.ScaleTransform(1, 1)
                                 x.Margin = New Thickness(文.间距.X / 2, 文.间距.Y / 2, 文.间距.X / 2, 文.间距.Y / 2)
                             End Sub)
        End Select
        ' 偏左 and 偏右 map to Left and Right, and any other value centres the panel; the vertical
        ' line below does the same for top and bottom.
        Tbox.HorizontalAlignment = IIf(文.居中 = 模板.水平布局.偏左, Windows.HorizontalAlignment.Left, IIf(文.居中 = 模板.水平布局.偏右, Windows.HorizontalAlignment.Right, Windows.HorizontalAlignment.Center))
        Tbox.VerticalAlignment = IIf(文.垂直 = 模板.垂直布局.偏上, Windows.VerticalAlignment.Top, IIf(文.垂直 = 模板.垂直布局.偏下, Windows.VerticalAlignment.Bottom, Windows.VerticalAlignment.Center))
        Tbox.Margin = 文.留白
        布局(Tlog.类名 & "(" & 提示 & ")")
    End Sub
    Private Sub 缓存_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        布局(Tlog.类名)
    End Sub
    ''' <summary>
    ''' Gives the largest offset of any cell from the first cell as the position, and the largest
    ''' cell width and height as the size. Each list starts with 0 so Max always has a value, and
    ''' any failure keeps the font-size-based defaults.
    ''' </summary>
    Private Function TSize() As Rect
        Dim L As Double = IIf(文.适应, 文.字号, 0)
        Dim T As Double = IIf(文.适应, 文.字号, 0)
        Dim W As Double = 文.字号 / 2
        Dim H As Double = 文.字号 / 2
        Try
            Dim c As Integer = 文本.Length
            'X轴数组
            Dim X As List(Of Double) = New List(Of Double) From {0}
            'y轴数组
            Dim Y As List(Of Double) = New List(Of Double) From {0}
            '宽度数组
            Dim w1 As List(Of Double) = New List(Of Double) From {0}
            '高度数组
            Dim h1 As List(Of Double) = New List(Of Double) From {0}
            For i As Integer = 0 To 文本.Length - 1
                Dim item As OutlinedText = Me.Tlib(i)
                ' Offsets are taken relative to the first cell, so the first character sits at (0,
                ' 0).
                X.Add(item.TranslatePoint(New Point, Me.Tlib.First).X)
                Y.Add(item.TranslatePoint(New Point, Me.Tlib.First).Y)
                w1.Add(item.ActualWidth)
                h1.Add(item.ActualHeight)
            Next
            L = X.Max
            T = Y.Max
            W = w1.Max
            H = h1.Max
        Catch ex As Exception
        End Try
        Return New Rect(New Point(L, T), New Size(W, H))
    End Function
    ''' <summary>
    ''' Returns the summed width and height of all characters as the position, and the largest
    ''' single cell as the size. With three characters and 占位 = 30×40 (Z nonzero), the result is
    ''' point (90, 120) and size 30×40.
    ''' </summary>
    Private Function Dsize() As Rect
        Dim W As Double = 0
        Dim H As Double = 0
        Dim L As Double = 文.字号 / 2
        Dim T As Double = 文.字号 / 2
        Try
            Dim c As Integer = 文本.Length
            Dim X As List(Of Double) = New List(Of Double) From {0}
            Dim Y As List(Of Double) = New List(Of Double) From {0}
            For i As Integer = 0 To c - 1
                Dim item As OutlinedText = Me.Tlib(i)
                W += item.ActualWidth
                H += item.ActualHeight
                X.Add(item.ActualWidth)
                Y.Add(item.ActualHeight)
            Next
            W = IIf(文.占位.Z = 0, W, 文.占位.X * c)
            H = IIf(文.占位.Z = 0, H, 文.占位.Y * c)
            L = IIf(文.占位.Z = 0, X.Max, 文.占位.X)
            T = IIf(文.占位.Z = 0, Y.Max, 文.占位.Y)
        Catch ex As Exception
        End Try
        ' The arguments are crossed on purpose for 布局: the point holds the totals and the size
        ' holds a single cell's extent.
        Return New Rect(New Point(W, H), New Size(L, T))
    End Function
    ''' <summary>
    ''' Applies the solid or outline style, sizes the panel and the control, and then gives every
    ''' visible character its cell size in order, because 单元尺寸 relies on the rectangle of the cell
    ''' before it.
    ''' </summary>
    Private Sub 布局(提示 As String)
        Tlib.ForEach(Sub(x As OutlinedText)
                         ' Solid text is filled in the text colour with no stroke. Outlined text
                         ' has a white fill and a 0.5-wide stroke in the text colour.
                         x.Stroke = IIf(文.字样 = 模板.实心字样.实心字, 透明笔刷, 文.字色)
                         x.Fill = IIf(文.字样 = 模板.实心字样.实心字, 文.字色, 白色笔刷)
                         x.Stroke = IIf(文.字样 = 模板.实心字样.实心字, 透明笔刷, 文.字色)
                         x.StrokeThickness = IIf(文.字样 = 模板.实心字样.实心字, 0, 0.5)
                         x.Bold = 文.黑体
                     End Sub)
        ' In auto-fit mode, horizontal flow uses the total width by one cell's height, and
        ' vertical flow uses one cell's width by the total height; 文.自动 stores the panel's
        ' ActualWidth and ActualHeight from the last layout pass.
        If 文.适应 Then
            缓存.TextWrapping = TextWrapping.NoWrap
            Dim 矩 As Rect = Dsize()
            Select Case 文.方向
                Case 模板.流式排列.左右上下
                    Tbox.Width = 矩.X
                    Tbox.Height = 矩.Height
                Case Else
                    Tbox.Width = 矩.Width
                    Tbox.Height = 矩.Y
            End Select
            Width = Tbox.Width
            Height = Tbox.Height
            文.自动 = New Size(Tbox.ActualWidth, Tbox.ActualHeight)
        Else
            Tbox.Height = Double.NaN
            Tbox.Width = Double.NaN
            Width = 文.尺寸.Width
            Height = 文.尺寸.Height
        End If
        ' The loop is 1-based to match 单元尺寸's character position and the 1-based Mid calls inside
        ' it.
        For i As Integer = 1 To Tlib.Count
            Dim _OutlinedText As OutlinedText = Tlib(i - 1)
            If i <= Len(文本) Then
                单元尺寸(_OutlinedText, i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sets the panel height to the lowest cell offset plus the tallest cell, and then sizes the
    ''' control by auto-fit or by the template's fixed size.
    ''' </summary>
    Private Sub 宽度改变()
        Dim 矩 As Rect = TSize()
        Tbox.Height = 矩.Y + 矩.Height
        If 文.适应 Then
            Width = Tbox.ActualWidth
            Height = Tbox.ActualHeight
        Else
            Width = 文.尺寸.Width
            Height = 文.尺寸.Height
        End If
    End Sub
#Region "图形鼠标事件"
    ''' <summary>
    ''' The item is sent as JSON under its 编号 so the receiver can show the drag handles;
    ''' serialization or handler errors are ignored.
    ''' </summary>
    Private Sub 文本框_MouseEnter(sender As Object, e As MouseEventArgs) Handles MyClass.MouseEnter
        Try
            Dim 参数 As New 模板.事件内容(文.编号)
            参数.信息 = JsonConvert.SerializeObject(文)
            RaiseEvent 返回指令(模板.单元事件.拖动显示, 参数)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same payload as on enter, but it asks the receiver to hide the drag handles.
    ''' </summary>
    Private Sub 文本框_MouseLeave(sender As Object, e As MouseEventArgs) Handles MyClass.MouseLeave
        Try
            Dim 参数 As New 模板.事件内容(文.编号)
            参数.信息 = JsonConvert.SerializeObject(文)
            RaiseEvent 返回指令(模板.单元事件.拖动隐藏, 参数)
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
