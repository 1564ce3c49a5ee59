Namespace CyvoTo
''' <summary>
''' Text, number and list conversions shared by every part. Positions are 1-based where a start is
''' taken (as Mid), 0-based where an index is taken (as a list).
''' </summary>
Public Class 替换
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
    ''' <summary>Runs of spaces (half- or full-width) become one space.</summary>
    Public Shared Function 连续空格(s As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(s, "[ 　]+", " ")
    End Function
    ''' <summary>Runs of commas (with spaces between them) become one comma.</summary>
    Public Shared Function 连续逗号(s As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(s, ",[\s,]*,", ",")
    End Function
    ''' <summary>A cryptographically random whole number between 最小 and 最大 (inclusive), in either order.</summary>
    Public Shared Function 真随机(最大 As Integer, 最小 As Integer) As Integer
        Return New RealRand().Next(Math.Min(最大, 最小), Math.Max(最大, 最小) + 1)
    End Function
    ''' <summary>长度 characters of s from the 1-based 起点; "" past the end.</summary>
    Public Shared Function 提取(s As String, 起点 As Integer, 长度 As Integer) As String
        If s Is Nothing OrElse 起点 < 1 OrElse 起点 > s.Length OrElse 长度 < 1 Then Return ""
        Return Mid(s, 起点, 长度)
    End Function
    ''' <summary>The card at 0-based index i; a blank card when i is outside the list.</summary>
    Public Shared Function 提取(LI As List(Of Card), i As Integer) As Card
        If LI Is Nothing OrElse i < 0 OrElse i >= LI.Count Then Return New Card
        Return LI(i)
    End Function
    ''' <summary>数量 cards from the 1-based 起点; fewer past the end.</summary>
    Public Shared Function 提取(LI As List(Of Card), 起点 As Integer, 数量 As Integer) As List(Of Card)
        If LI Is Nothing Then Return New List(Of Card)
        Dim a = Math.Max(起点 - 1, 0)
        Return LI.Skip(a).Take(Math.Max(数量, 0)).ToList
    End Function
    ''' <summary>s with the 长度 characters at 0-based 位置 replaced by 新文; s is padded with spaces to reach 位置.</summary>
    Public Shared Function 文本更新(s As String, 新文 As String, 位置 As Integer, 长度 As Integer) As String
        s = If(s, "")
        If 位置 < 0 Then 位置 = 0
        If s.Length < 位置 Then s = s.PadRight(位置)
        Return s.Substring(0, 位置) & 新文 & If(位置 + 长度 < s.Length, s.Substring(位置 + 长度), "")
    End Function
End Class
End Namespace
