''' <summary>
''' Pinyin for the 拼音组合器: the initials and finals it offers, a toned reading split into initial,
''' final and tone, and the tone mark put back on a final.
''' </summary>
Public Class 拼音
    ''' <summary>One reading: initial, final, tone 0 (neutral) to 4, and the whole toned syllable.</summary>
    Public Class 组合
        Public Property 编号 As Long = -1
        Public Property 声母 As String = ""
        Public Property 韵母 As String = ""
        Public Property 声调 As Integer = 0
        Public Property 全拼 As String = ""
    End Class

    Private Const 声母表 As String = "b p m f d t n l g k h j q x zh ch sh r z c s y w"
    Private Const 韵母表 As String = "a o e i u ü ai ei ui ao ou iu ie üe er an en in un ün ang eng ing ong"
    ''' <summary>Each vowel followed by its four tone marks.</summary>
    Private Shared ReadOnly 标调 As String() = {"aāáǎà", "oōóǒò", "eēéěè", "iīíǐì", "uūúǔù", "üǖǘǚǜ"}

    Public Shared Function 声部(分隔 As String) As String()
        Return Split(声母表, 分隔)
    End Function

    Public Shared Function 韵部(分隔 As String) As String()
        Return Split(韵母表, 分隔)
    End Function

    ''' <summary>Splits a toned reading such as "zhōng" into zh + ong, tone 1.</summary>
    Public Shared Function 新提取(读音 As String) As 组合
        Dim R As New 组合 With {.全拼 = If(读音, "").Trim}
        Dim 无调 As String = ""
        For Each c As Char In R.全拼
            Dim 基 As Char = c
            For Each 组 In 标调
                Dim i = 组.IndexOf(c)
                If i > 0 Then 基 = 组(0) : R.声调 = i
            Next
            无调 &= 基
        Next
        ' Two-letter initials are tried before one-letter ones, so "zh" wins over "z".
        For Each s In 声部(" ").OrderByDescending(Function(x) x.Length)
            If 无调.StartsWith(s) AndAlso 无调.Length > s.Length Then R.声母 = s : Exit For
        Next
        R.韵母 = 无调.Substring(R.声母.Length)
        Return R
    End Function

    ''' <summary>
    ''' Marks the tone on a final: on a or e when present, on o in "ou", else on the last vowel
    ''' (so "iu" gives iū and "ui" gives uī). Tone 0 leaves the final unmarked.
    ''' </summary>
    Public Shared Function 韵调(韵母 As String, 声调 As Integer) As String
        If 声调 < 1 OrElse 声调 > 4 OrElse String.IsNullOrEmpty(韵母) Then Return 韵母
        Dim 位 As Integer
        If 韵母.Contains("a") Then
            位 = 韵母.IndexOf("a")
        ElseIf 韵母.Contains("e") Then
            位 = 韵母.IndexOf("e")
        ElseIf 韵母.Contains("ou") Then
            位 = 韵母.IndexOf("o")
        Else
            位 = 韵母.LastIndexOfAny("iouü".ToCharArray())
        End If
        If 位 < 0 Then Return 韵母
        Dim 组 = 标调.First(Function(x) x(0) = 韵母(位))
        Return 韵母.Substring(0, 位) & 组(声调) & 韵母.Substring(位 + 1)
    End Function
End Class
