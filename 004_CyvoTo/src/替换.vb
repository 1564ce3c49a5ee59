Imports System.Text.RegularExpressions
Imports System.Windows

Namespace CyvoTo
''' <summary>
''' Text, number and list conversions shared by every part. Positions are 1-based where a start is
''' taken (as Mid), 0-based where an index is taken (as a list). Texts made of several parts keep
''' them apart with "ϟ".
''' </summary>
Public Class 替换
    Private Const 分段 As String = "ϟ"
    ''' <summary>The CJK stroke characters.</summary>
    Public Shared ReadOnly Property 笔划 As String = "㇀㇁㇂㇃㇄㇅㇆㇇㇈㇉㇊㇋㇌㇍㇎㇏㇐㇑㇒㇓㇔㇕㇖㇗㇘㇙㇚㇛㇜㇝㇞㇟㇠㇡㇢㇣"
    ''' <summary>The stroke names (Unicode's) in the order of 笔划.</summary>
    Private Shared ReadOnly 笔名 As String() = Split("T WG XG BXG SW HZZ HZG HP HZWG SZWG HZT HZZP HPWG HZW HZZZ N H S P SP D HZ HG SZ SWZ ST SG PD PZ TN SZZ SWG HXWG HZZZG PG Q")

#Region "数字"
    ''' <summary>The number at the start of s (Val rules); 0 for empty or non-numeric text.</summary>
    Public Shared Function 转数字(s As Object) As Double
        Try
            Return Val(CStr(s))
        Catch
            Return 0
        End Try
    End Function
    ''' <summary>s as a Single; 0 when it is no number.</summary>
    Public Shared Function 转浮点(s As String) As Single
        Dim v As Single
        If Single.TryParse(Trim(s), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) Then Return v
        Return 0
    End Function
    Public Shared Function 转一位小数(s As Object) As Double
        Return Math.Round(转数字(s), 1)
    End Function
    ''' <summary>s as a whole number; 默认 when it is none.</summary>
    Public Shared Function 提整数(s As String, 默认 As Integer) As Integer
        Dim v As Integer
        Return If(Integer.TryParse(Trim(s), v), v, 默认)
    End Function
    ''' <summary>s as a number; 默认 when it is none.</summary>
    Public Shared Function 提取数字(s As String, 默认 As Double) As Double
        Dim v As Double
        Return If(Double.TryParse(Trim(s), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v), v, 默认)
    End Function
    Public Shared Function 短整转字符串(v As IEnumerable(Of Short)) As String
        Return String.Join(",", v)
    End Function
    Public Shared Function 字符串转短整(s As String) As List(Of Short)
        Return Split(s, ",").Where(Function(x) IsNumeric(x)).Select(Function(x) CShort(x)).ToList
    End Function
    ''' <summary>96 dpi pixels in a length of millimetres.</summary>
    Public Shared Function 毫米转像素(mm As Double) As Double
        Return mm / 25.4 * 96
    End Function
    ''' <summary>The length in millimetres (one decimal) of 96 dpi pixels.</summary>
    Public Shared Function 像素为毫米(px As Double) As Double
        Return Math.Round(px * 25.4 / 96, 1)
    End Function
    ''' <summary>A cryptographically random whole number between 最小 and 最大 (inclusive), in either order.</summary>
    Public Shared Function 真随机(最大 As Integer, 最小 As Integer) As Integer
        Return New RealRand().Next(Math.Min(最大, 最小), Math.Max(最大, 最小) + 1)
    End Function
    ''' <summary>The handwriting address of a cell's character: its code × 10^14 + 编号 × 1000 + 字序, so a cell's
    ''' composite 编号 (page × 10^8 + …) stays below the character.</summary>
    Public Shared Function 手写入址(编号 As Long, 汉字 As String, 字序 As Integer) As Long
        Return 汉字转INT(汉字) * 100000000000000L + 编号 * 1000L + 字序
    End Function
#End Region

#Region "序列"
    Private Shared Function 序列(s As String) As List(Of String)
        Return Split(If(s, ""), ",").Select(Function(x) x.Trim).Where(Function(x) x <> "").ToList
    End Function
    ''' <summary>True when n is one of the items of a comma list (or of a list of numbers).</summary>
    Public Shared Function 数字在序列(n As Long, 列 As Object) As Boolean
        If TypeOf 列 Is String OrElse 列 Is Nothing Then Return 序列(列).Contains(CStr(n))
        Return CType(列, IEnumerable).Cast(Of Object).Any(Function(x) 转数字(x) = n)
    End Function
    ''' <summary>True when the cell's column (or, with 整号, the whole cell number) is in the comma list.</summary>
    Public Shared Function 单元在序列(编号 As Long, 列 As String, 整号 As Boolean) As Boolean
        Return 序列(列).Contains(CStr(If(整号, 编号, 编号 Mod 1000)))
    End Function
    ''' <summary>The comma list with n added (once).</summary>
    Public Shared Function 序列加字串(n As Long, s As String) As String
        Dim l = 序列(s)
        If Not l.Contains(CStr(n)) Then l.Add(CStr(n))
        Return String.Join(",", l)
    End Function
    ''' <summary>The comma list without n.</summary>
    Public Shared Function 序列减字串(n As Long, s As String) As String
        Return String.Join(",", 序列(s).Where(Function(x) x <> CStr(n)))
    End Function
    Public Shared Function 追加(s As String, n As Long) As String
        Return 序列加字串(n, s)
    End Function
    Public Shared Function 减去(s As String, n As Long) As String
        Return 序列减字串(n, s)
    End Function
    Public Shared Function 追加(l As List(Of Long), n As Long) As List(Of Long)
        If Not l.Contains(n) Then l.Add(n)
        Return l
    End Function
    ''' <summary>数量 copies of 字符, each followed by a line break when 换行 is set.</summary>
    Public Shared Function 追加(数量 As Integer, 字符 As String, 换行 As Boolean) As String
        Return String.Concat(Enumerable.Repeat(字符 & If(换行, vbCrLf, ""), Math.Max(数量, 0)))
    End Function
    ''' <summary>n copies of c; an empty c stands for the part separator "ϟ".</summary>
    Public Shared Function 连续字符(c As String, n As Integer) As String
        Return String.Concat(Enumerable.Repeat(If(c = "", 分段, c), Math.Max(n, 0)))
    End Function
    Public Shared Function 去首尾(s As String) As String
        Return If(s, "").Trim(","c, " "c)
    End Function
    Public Shared Function 列表转字符串(l As IEnumerable) As String
        Return String.Join(",", l.Cast(Of Object).Select(Function(x) If(TypeOf x Is KeyVal, DirectCast(x, KeyVal).Val, CStr(x))))
    End Function
    Public Shared Function 字符串转列表(s As String, 分隔 As String) As List(Of String)
        Return Split(If(s, ""), 分隔).ToList
    End Function
    Public Shared Function 生成数组(s As String, 分隔 As String) As Array
        Return Split(If(s, ""), 分隔)
    End Function
#End Region

#Region "文本"
    ''' <summary>Runs of spaces (half- or full-width) become one space.</summary>
    Public Shared Function 连续空格(s As String) As String
        Return Regex.Replace(If(s, ""), "[ 　]+", " ")
    End Function
    ''' <summary>Runs of commas (with spaces between them) become one comma.</summary>
    Public Shared Function 连续逗号(s As String) As String
        Return Regex.Replace(If(s, ""), ",[\s,]*,", ",")
    End Function
    Public Shared Function 包含字符串(s As String, 子串 As String) As Boolean
        Return InStr(s, 子串) > 0
    End Function
    Public Shared Function 包含空格(s As String) As Boolean
        Return InStr(s, " ") > 0
    End Function
    Public Shared Function 删除空格(s As String) As String
        Return Regex.Replace(If(s, ""), "[ 　]", "")
    End Function
    Public Shared Function 删除回车(s As String) As String
        Return If(s, "").Replace(vbCr, "").Replace(vbLf, "")
    End Function
    ''' <summary>Every character that is not Chinese becomes a space.</summary>
    Public Shared Function 非汉字(s As String) As String
        Return Regex.Replace(If(s, ""), "[^\u4e00-\u9fa5]", " ")
    End Function
    Public Shared Function 保留汉字(s As String) As String
        Return Regex.Replace(If(s, ""), "[^\u4e00-\u9fa5]", "")
    End Function
    ''' <summary>The runs of Chinese characters in s, in order.</summary>
    Public Shared Function 汉字分词(s As String) As List(Of String)
        Return 空格分词(非汉字(s))
    End Function
    Public Shared Function 空格分词(s As String) As List(Of String)
        Return Split(Trim(连续空格(s)), " ").Where(Function(x) x <> "").ToList
    End Function
    ''' <summary>The 序号-th (1-based) word of s; "" past the end.</summary>
    Public Shared Function 提词(s As String, 序号 As Integer, 模式 As Integer) As String
        Dim l = 空格分词(s)
        Return If(序号 >= 1 AndAlso 序号 <= l.Count, l(序号 - 1), "")
    End Function
    Public Shared Function 补齐(s As String, 长度 As Integer) As String
        Return If(s, "").PadRight(长度)
    End Function
    ''' <summary>长度 characters of s from the 1-based 起点; "" past the end.</summary>
    Public Shared Function 提取(s As String, 起点 As Integer, 长度 As Integer) As String
        If s Is Nothing OrElse 起点 < 1 OrElse 起点 > s.Length OrElse 长度 < 1 Then Return ""
        Return Mid(s, 起点, 长度)
    End Function
    ''' <summary>s with the 长度 characters at 0-based 位置 replaced by 新文; s is padded with spaces to reach 位置.</summary>
    Public Shared Function 文本更新(s As String, 新文 As String, 位置 As Integer, 长度 As Integer) As String
        s = If(s, "")
        If 位置 < 0 Then 位置 = 0
        If s.Length < 位置 Then s = s.PadRight(位置)
        Return s.Substring(0, 位置) & 新文 & If(位置 + 长度 < s.Length, s.Substring(位置 + 长度), "")
    End Function
    Public Shared Function 位置(s As String, 新字 As String, 位 As Integer) As String
        Return 文本更新(s, 新字, 位, 1)
    End Function
    ''' <summary>Part 序号 (0-based) of a "ϟ"-separated text; "" past the end.</summary>
    Public Shared Function 按序号提取文本(s As String, 序号 As Integer) As String
        Dim a = Split(If(s, ""), 分段)
        Return If(序号 >= 0 AndAlso 序号 < a.Length, a(序号), "")
    End Function
    ''' <summary>The text with part 序号 replaced by 新文 (parts are added as needed).</summary>
    Public Shared Function 按序号填充文本(s As String, 序号 As Integer, 新文 As String) As String
        Dim a = Split(If(s, ""), 分段).ToList
        Do While a.Count <= 序号 : a.Add("") : Loop
        a(序号) = 新文
        Return String.Join(分段, a)
    End Function
    ''' <summary>The text with the character at 位置 of part 序号 replaced by 新字.</summary>
    Public Shared Function 按序号更新位置文本(s As String, 新字 As String, 位置 As Integer, 序号 As Integer) As String
        Return 按序号填充文本(s, 序号, 文本更新(按序号提取文本(s, 序号), 新字, 位置, 1))
    End Function
    ''' <summary>True for one Latin letter, pinyin's marked vowels included.</summary>
    Public Shared Function 字母库(c As String) As Boolean
        Return c IsNot Nothing AndAlso Regex.IsMatch(c, "^[A-Za-zāáǎàēéěèīíǐìōóǒòūúǔùǖǘǚǜüÜ]$")
    End Function
    ''' <summary>True for one punctuation mark or symbol (half- or full-width).</summary>
    Public Shared Function 是符号(c As String) As Boolean
        Return c <> "" AndAlso (Char.IsPunctuation(c, 0) OrElse Char.IsSymbol(c, 0))
    End Function
    ''' <summary>Full-width letters and digits as half-width ones.</summary>
    Public Shared Function 汉字转字母(s As String) As String
        Return String.Concat(If(s, "").Select(Function(c) If(c >= "！"c AndAlso c <= "～"c, ChrW(AscW(c) - &HFEE0), c)))
    End Function
    ''' <summary>Pinyin with tone numbers in tone marks ("hao3" gives "hǎo", "lv4" gives "lǜ").</summary>
    Public Shared Function 数字转声调(s As String) As String
        Return Regex.Replace(If(s, ""), "([a-zA-ZüÜ]+)([1-5])", AddressOf 标调)
    End Function
    Private Shared Function 标调(m As Match) As String
        Dim 音 = m.Groups(1).Value.Replace("v", "ü").Replace("V", "Ü")
        Dim 调 = CInt(m.Groups(2).Value)
        Dim 小 = 音.ToLower
        ' The mark goes on a or e, else on the o of "ou", else on the last vowel.
        Dim 位 = 小.IndexOfAny({"a"c, "e"c})
        If 位 < 0 Then 位 = 小.IndexOf("ou")
        If 位 < 0 Then 位 = 小.LastIndexOfAny({"a"c, "e"c, "i"c, "o"c, "u"c, "ü"c})
        If 调 = 5 OrElse 位 < 0 Then Return 音
        Dim 元 = "aeiouüAEIOUÜ".IndexOf(音(位))
        Dim 标 = Split("āēīōūǖĀĒĪŌŪǕ áéíóúǘÁÉÍÓÚǗ ǎěǐǒǔǚǍĚǏǑǓǙ àèìòùǜÀÈÌÒÙǛ")(调 - 1)
        Return 音.Substring(0, 位) & 标(元) & 音.Substring(位 + 1)
    End Function
    ''' <summary>A whole number in Chinese numerals (105 gives "一百零五", 12 gives "十二").</summary>
    Public Shared Function 阿拉伯转中文(n As Integer) As String
        Const 数 As String = "零一二三四五六七八九"
        If n < 0 Then Return "负" & 阿拉伯转中文(-n)
        If n < 10 Then Return 数(n)
        If n < 20 Then Return "十" & If(n Mod 10 = 0, "", 数(n Mod 10))
        Dim 单位 = {"亿", "万", "千", "百", "十"}, 值 = {100000000, 10000, 1000, 100, 10}
        Dim k = 0
        Do While n < 值(k) : k += 1 : Loop
        Dim 余 = n Mod 值(k)
        Dim 后 = If(余 = 0, "", If(余 < 值(k) \ 10, "零", "") & If(余 >= 10 AndAlso 余 < 20, "一", "") & 阿拉伯转中文(余))
        Return 阿拉伯转中文(n \ 值(k)) & 单位(k) & 后
    End Function
    ''' <summary>A whole number (1 to 3999) in Roman numerals (12 gives "XII").</summary>
    Public Shared Function 阿拉伯转希腊(n As Integer) As String
        Dim 值 = {1000, 900, 500, 400, 100, 90, 50, 40, 10, 9, 5, 4, 1}
        Dim 字 = {"M", "CM", "D", "CD", "C", "XC", "L", "XL", "X", "IX", "V", "IV", "I"}
        Dim r As New System.Text.StringBuilder
        For k = 0 To 12
            Do While n >= 值(k)
                r.Append(字(k)) : n -= 值(k)
            Loop
        Next
        Return r.ToString
    End Function
#End Region

#Region "字码"
    ''' <summary>Every non-ASCII character as \uXXXX, so the text is plain ASCII (and stays valid JSON).</summary>
    Public Shared Function 汉字转UT(s As String) As String
        Return String.Concat(If(s, "").Select(Function(c) If(AscW(c) < 128, CStr(c), "\u" & Hex(AscW(c)).PadLeft(4, "0"c).ToLower)))
    End Function
    ''' <summary>The reverse of 汉字转UT.</summary>
    Public Shared Function UT转汉字(s As String) As String
        Return Regex.Replace(If(s, ""), "\\u([0-9a-fA-F]{4})", Function(m) ChrW(Convert.ToInt32(m.Groups(1).Value, 16)))
    End Function
    Public Shared Function 汉字转INT(c As String) As Integer
        Return If(c = "", 0, AscW(c))
    End Function
    Public Shared Function INT转汉字(n As Integer, 偏移 As Integer, 模式 As Integer) As String
        Return ChrW(n + 偏移)
    End Function
    ''' <summary>A stroke character's name (e.g. ㇐ gives "H"); other characters stay as they are.</summary>
    Public Shared Function 汉字转笔画(c As String) As String
        Dim i = InStr(笔划, c)
        Return If(c <> "" AndAlso i > 0, 笔名(i - 1), c)
    End Function
    ''' <summary>The upper-case initial of a pinyin reading, tone marks dropped ("hǎo" gives "H").</summary>
    Public Shared Function 音序(读音 As String) As String
        Dim s = If(读音, "").Trim.Normalize(System.Text.NormalizationForm.FormD)
        Return If(s = "", "", UCase(s.Substring(0, 1)).Replace("Ü", "U"))
    End Function
    ''' <summary>The pen-control shapes (private-use characters from U+E000, one per control grid).</summary>
    Public Shared Function 汉字编号() As List(Of String)
        Return Enumerable.Range(&HE000, 82).Select(Function(i) ChrW(i).ToString).ToList
    End Function
    ''' <summary>Stroke-picture numbers of characters whose picture is not named by their code (none are listed).</summary>
    Public Shared ReadOnly Property 对应表 As New List(Of 数据.对应)
    Public Shared Function 相对地址(p As String) As String
        Return 寻址.相对地址(p)
    End Function
    ''' <summary>The icon font character of a hex code of 4 to 6 digits (e.g. "F055"); text that is no code passes unchanged.</summary>
    Public Shared Function 图标输入(代码 As String) As String
        Dim n As Integer
        If Len(代码) >= 4 AndAlso Integer.TryParse(代码, Globalization.NumberStyles.AllowHexSpecifier, Nothing, n) AndAlso n <= &H10FFFF AndAlso (n < &HD800 OrElse n > &HDFFF) Then Return Char.ConvertFromUtf32(n)
        Return If(代码, "")
    End Function
    ''' <summary>An icon given as hex code or as its character: the character, its code and the icon font's
    ''' name; other text stands for itself, with no font.</summary>
    Public Class 字体图标
        Public Property 图标 As String = ""
        Public Property 文本 As String = ""
        Public Property 字体 As String = ""
    End Class
    Public Shared Function 图标(s As String) As 字体图标
        Dim 字 = 图标输入(s)
        Dim 码 = If(字 <> If(s, ""), UCase(s), If(字.Length = 1 AndAlso 字 >= ChrW(&HE000) AndAlso 字 <= ChrW(&HF8FF), Hex(AscW(字)), ""))
        Return New 字体图标 With {.图标 = 字, .文本 = If(码 = "", 字, 码), .字体 = If(码 = "", "", "FontAwesome")}
    End Function
    ''' <summary>The picture of a file (">>>::" marks the program folder); the placeholder resource when it is missing.</summary>
    Public Shared Function 绝对路径(p As String) As Media.ImageSource
        p = 文件.提取(寻址.绝对地址(p))
        If 文件.内嵌(p) Then Return New Media.Imaging.BitmapImage(New Uri(p, UriKind.Relative))
        Dim b As New Media.Imaging.BitmapImage
        b.BeginInit()
        b.CacheOption = Media.Imaging.BitmapCacheOption.OnLoad
        b.UriSource = New Uri(p)
        b.EndInit()
        Return b
    End Function
    ''' <summary>Conversions of the annotation (标注) text to and from its stored form.</summary>
    Public Class 学名印注
        Public Shared Function 标注转UTSTR(s As String) As String
            Return 汉字转UT(s)
        End Function
        Public Shared Function UTSTR转标注(s As String) As String
            Return UT转汉字(s)
        End Function
        Public Shared Function 解密后(s As String) As String
            Return UT转汉字(s)
        End Function
    End Class
    ''' <summary>Thickness with one side replaced.</summary>
    Public Class 边框
        Public Shared Function 左(t As Thickness, v As Double) As Thickness
            t.Left = v : Return t
        End Function
        Public Shared Function 上(t As Thickness, v As Double) As Thickness
            t.Top = v : Return t
        End Function
        Public Shared Function 右(t As Thickness, v As Double) As Thickness
            t.Right = v : Return t
        End Function
        Public Shared Function 下(t As Thickness, v As Double) As Thickness
            t.Bottom = v : Return t
        End Function
        ''' <summary>The widest side.</summary>
        Public Shared Function 最大(t As Thickness) As Double
            Return Math.Max(Math.Max(t.Left, t.Top), Math.Max(t.Right, t.Bottom))
        End Function
    End Class
#End Region

#Region "字卡"
    ''' <summary>The card at 0-based index i; a blank card when i is outside the list.</summary>
    Public Shared Function 提取(LI As List(Of Card), i As Integer) As Card
        If LI Is Nothing OrElse i < 0 OrElse i >= LI.Count Then Return New Card
        Return LI(i)
    End Function
    ''' <summary>数量 cards from the 1-based 起点; fewer past the end.</summary>
    Public Shared Function 提取(LI As List(Of Card), 起点 As Integer, 数量 As Integer) As List(Of Card)
        If LI Is Nothing Then Return New List(Of Card)
        Return LI.Skip(Math.Max(起点 - 1, 0)).Take(Math.Max(数量, 0)).ToList
    End Function
    ''' <summary>The cards of page 页 (0-based), pages being separated by "ϟ" cards.</summary>
    Public Shared Function 按页提词(LI As List(Of Card), 页 As Integer) As List(Of Card)
        Dim 页组 As New List(Of List(Of Card)) From {New List(Of Card)}
        For Each c In LI
            If c.汉字 = 分段 Then 页组.Add(New List(Of Card)) Else 页组.Last.Add(c)
        Next
        Return If(页 >= 0 AndAlso 页 < 页组.Count, 页组(页), New List(Of Card))
    End Function
    ''' <summary>Puts card c at its 字序 (the list already reaches it).</summary>
    Public Shared Sub 更新卡片(LI As List(Of Card), c As Card)
        If c.字序 >= 0 AndAlso c.字序 < LI.Count Then LI(c.字序) = c
    End Sub
    ''' <summary>Adds one card per character of word 词 (the 序号-th word), numbered on from 起点.</summary>
    Public Shared Sub 字符串入字卡(LI As List(Of Card), 词 As String, 序号 As Integer, 起点 As Integer)
        For k = 0 To Len(词) - 1
            LI.Add(New Card With {.汉字 = 词(k), .字序 = 起点 + k, .编号 = 起点 + k, .词数 = 序号, .词长 = Len(词)})
        Next
    End Sub
#End Region
End Class
End Namespace
