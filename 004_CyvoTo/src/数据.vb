Imports System.Windows

Namespace CyvoTo
''' <summary>
''' Shared data helpers: cell numbers, coordinates, character sets, numbers and text rules.
''' </summary>
Public Class 数据
    ''' <summary>
    ''' A cell number packs page, group, row and column into one Long:
    ''' 页 × 10^8 + 组 × 10^6 + 行 × 10^3 + 列 (group below 100, row and column below 1000).
    ''' </summary>
    Public Class 编号
        Public Property 页 As Long
        Public Property 组 As Long
        Public Property 行 As Long
        Public Property 列 As Long
        Public Sub New()
        End Sub
        Public Sub New(编号 As Long)
            分解(编号)
        End Sub
        Public Sub New(页 As Long, 组 As Long, 行 As Long, Optional 列 As Long = 0)
            Me.页 = 页 : Me.组 = 组 : Me.行 = 行 : Me.列 = 列
        End Sub
        Public ReadOnly Property 合成 As Long
            Get
                Return 页 * 100000000L + 组 * 1000000L + 行 * 1000L + 列
            End Get
        End Property
        Public Sub 分解(编号 As Long)
            页 = 编号 \ 100000000L
            组 = 编号 \ 1000000L Mod 100
            行 = 编号 \ 1000L Mod 1000
            列 = 编号 Mod 1000
        End Sub
        ''' <summary>编号 with its group replaced by 组.</summary>
        Public Function 换组(编号 As Long, 组 As Long) As Long
            分解(编号)
            Me.组 = 组
            Return 合成
        End Function
        ''' <summary>编号 moved to page 页.</summary>
        Public Function 新码(编号 As Long, 页 As Long) As Long
            分解(编号)
            Me.页 = 页
            Return 合成
        End Function
        Public Function 行号(编号 As Long) As Long
            Return New 编号(编号).行
        End Function
        Public Function 列值(编号 As Long) As Long
            Return 编号 Mod 1000
        End Function
        ''' <summary>编号 with its lowest 级 parts (column, then row, then group) cleared.</summary>
        Public Function 分组(编号 As Long, Optional 级 As Integer = 1) As Long
            Return 编号 - 分列(编号, 级)
        End Function
        ''' <summary>The lowest 级 parts of 编号 (级 1: the column).</summary>
        Public Function 分列(编号 As Long, Optional 级 As Integer = 1) As Long
            Return 编号 Mod CLng(1000 ^ 级)
        End Function
    End Class

    ''' <summary>The page, group and row of a cell number.</summary>
    Public Class 字段
        Public Property 页码 As Long
        Public Property 组号 As Long
        Public Property 行号 As Long
    End Class
    Public Shared Function 分野(编号 As Long) As 字段
        Dim b As New 编号(编号)
        Return New 字段 With {.页码 = b.页, .组号 = b.组, .行号 = b.行}
    End Function
    Public Shared Function 取行号(编号 As Long) As Long
        Return New 编号(编号).行
    End Function
    Public Shared Function 取组号(编号 As Long) As Long
        Return New 编号(编号).组
    End Function

    ''' <summary>What an input box accepts: 数字 whole numbers from 0, 双向 the same stepped both ways,
    ''' 可负 any whole number, 正数 from 1, 整数 text rounded to a whole number, 滑块 a slider's value,
    ''' 无 and 闲置 no stepping.</summary>
    Public Enum 输入类型
        文本 = 0
        数字 = 1
        双向 = 2
        可负 = 3
        正数 = 4
        整数 = 5
        滑块 = 6
        无 = 7
        闲置 = 8
    End Enum

    ''' <summary>A value shown after its label (e.g. "X:" and 12).</summary>
    Public Class 列表
        Public Property 前缀 As String = ""
        Public Property 数值 As Double
    End Class
    ''' <summary>One choice of a list box: its number and its text.</summary>
    Public Class 列表项
        Public Property ID As Integer
        Public Property Info As String = ""
    End Class

    ''' <summary>A character and the number of its stroke picture.</summary>
    Public Class 对应
        Public Property 文字 As String = ""
        Public Property 编号 As Long
    End Class

    Public Class 坐标
        Public Enum 方向
            上
            下
            左
            右
        End Enum
        ''' <summary>A polar coordinate: 角度 in degrees (counter-clockwise, y up) and 距离 from the origin.</summary>
        Public Class 极
            Public Property 角度 As Double
            Public Property 距离 As Double
        End Class
        ''' <summary>The cartesian point of a polar coordinate (y up).</summary>
        Public Shared Function 直坐标(p As 极) As Point
            Return New Point(p.距离 * Triangle.Cos(p.角度), p.距离 * Triangle.Sin(p.角度))
        End Function
        ''' <summary>The polar coordinate of a point about the origin (y up).</summary>
        Public Shared Function 极坐标(p As Point) As 极
            Return New 极 With {.距离 = Math.Sqrt(p.X * p.X + p.Y * p.Y), .角度 = Triangle.RtoA(Math.Atan2(p.Y, p.X))}
        End Function
        ''' <summary>An offset given in a frame turned by 角度 degrees (clockwise on screen), in the unturned frame.</summary>
        Public Shared Function 转坐标(p As Point, 角度 As Double) As Point
            Return New Point(p.X * Triangle.Cos(角度) - p.Y * Triangle.Sin(角度), p.X * Triangle.Sin(角度) + p.Y * Triangle.Cos(角度))
        End Function
        ''' <summary>The point written as "x,y" (or "x y"); (0, 0) for anything else.</summary>
        Public Shared Function 转坐标(s As String) As Point
            Dim a = Split(替换.连续空格(Trim(Replace(s, ",", " "))), " ")
            Return New Point(替换.转浮点(a(0)), If(a.Length > 1, 替换.转浮点(a(1)), 0))
        End Function
        Public Shared Function 增加(p As Point, 偏移 As Point) As Point
            Return New Point(p.X + 偏移.X, p.Y + 偏移.Y)
        End Function
        ''' <summary>点 mirrored across the line through 轴点 and 参照.</summary>
        Public Shared Function 镜像(轴点 As Point, 点 As Point, 参照 As Point) As Point
            Dim d = 参照 - 轴点
            If d.Length = 0 Then Return New Point(2 * 轴点.X - 点.X, 2 * 轴点.Y - 点.Y)
            d.Normalize()
            Dim v = 点 - 轴点
            Dim 投影 = d * (v * d)
            Return 轴点 + 投影 * 2 - v
        End Function
        ''' <summary>参照 when 点 lies within 距离 of it, else 点.</summary>
        Public Shared Function 捕捉(参照 As Point, 点 As Point, 距离 As Double) As Point
            Return If((点 - 参照).Length <= 距离, 参照, 点)
        End Function
    End Class

    ''' <summary>
    ''' Character sets from the GB2312 table: its first level (3755 common characters) and its
    ''' second level.
    ''' </summary>
    Public Class 汉字
        Private Shared Function GB(首 As Integer, 尾 As Integer) As String
            Dim gb2312 = System.Text.Encoding.GetEncoding(936)
            Dim sb As New System.Text.StringBuilder
            For hi = 首 To 尾
                For lo = &HA1 To &HFE
                    If hi = &HD7 AndAlso lo > &HF9 Then Exit For
                    sb.Append(gb2312.GetString({CByte(hi), CByte(lo)}))
                Next
            Next
            Return sb.ToString
        End Function
        ''' <summary>The common characters.</summary>
        Public Shared ReadOnly Property 精简字符 As String = GB(&HB0, &HD7)
        ''' <summary>The strokes (替换.笔划) followed by the common characters.</summary>
        Public Shared ReadOnly Property 三千五百字 As String = 替换.笔划 & 精简字符
        ''' <summary>The less common characters.</summary>
        Public Shared ReadOnly Property 字符 As String = GB(&HD8, &HF7)
        Public Shared Function 常用字(c As String) As Boolean
            Return c <> "" AndAlso 精简字符.Contains(c)
        End Function
    End Class

    Public Class 正则
        ''' <summary>True when s is one or more Chinese characters and nothing else.</summary>
        Public Shared Function 汉字(s As String) As Boolean
            Return s IsNot Nothing AndAlso System.Text.RegularExpressions.Regex.IsMatch(s, "^[\u4e00-\u9fa5]+$")
        End Function
    End Class

    Public Class 整数
        Public Shared Function 正整数(v As Double) As Double
            Return Math.Abs(v)
        End Function
        Public Shared Function 转小数(v As Double, 小数位 As Integer) As Double
            Return Math.Round(v, 小数位)
        End Function
    End Class

    Public Class 边界
        ''' <summary>The width of a uniform thickness (its left side), as a whole number.</summary>
        Public Shared Function 转整数(t As Thickness) As Integer
            Return CInt(t.Left)
        End Function
    End Class

    Public Class 字典
        ''' <summary>The traditional form of simplified text (the text itself where the system has no mapping).</summary>
        Public Shared Function 繁体(s As String) As String
            Try
                Return StrConv(s, VbStrConv.TraditionalChinese, &H804)
            Catch
                Return s
            End Try
        End Function
    End Class

    Public Class Json
        ''' <summary>obj as JSON with every non-ASCII character escaped (ASCII-only, for PNG text).</summary>
        Public Shared Function 编码(obj As Object) As String
            Return 替换.汉字转UT(Newtonsoft.Json.JsonConvert.SerializeObject(obj))
        End Function
    End Class

    Public Class 密文
        ''' <summary>
        ''' The plain text of a PNG payload: escaped text (optionally behind "(") is unescaped,
        ''' anything else is taken as MyDes ciphertext.
        ''' </summary>
        Public Shared Function 提取(s As String) As String
            s = If(s, "")
            If s.StartsWith("(") OrElse s.StartsWith("{") OrElse s.StartsWith("[") OrElse s.StartsWith("muban") Then Return 替换.UT转汉字(s.TrimStart("("c))
            Return New MyDes().decrypt(s, MyDes.编码类型.默认)
        End Function
    End Class
End Class
End Namespace
