' Turns WPF font references into display names, absolute file locations and identifier strings.
' Made rewrites the first "Font" value inside a JSON string, and 转绝对 rewrites a FontFamily whose
' text carries ">>>::". Both keep the last two path segments, place them under the application
' base directory, and fall back to Fonts/楷体.ttf#STKaiti. 字标 and 手标 pass the character, a font
' string, size and state to Md5.MD5. 字体 adds a name lookup with a wider fallback.
Imports Newtonsoft.Json
Imports System.Windows.Markup
Imports System.Text.RegularExpressions

Namespace CyvoTo
Public Class mFont
    ''' <summary>
    ''' 获取字体名称
    ''' </summary>
    ''' <param name="f">字体</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Name(ByVal f As System.Windows.Media.FontFamily) As String
        ' Only the zh-cn name is read. A font without one gives "UnKnow", a Nothing font gives
        ' "NUll", and an exception is logged and gives "Error".
        Try
            If f IsNot Nothing Then
                Dim dict As System.Windows.Media.LanguageSpecificStringDictionary = f.FamilyNames
                If dict.ContainsKey(System.Windows.Markup.XmlLanguage.GetLanguage("zh-cn")) Then
                    Dim outVar As String = Nothing
                    If dict.TryGetValue(System.Windows.Markup.XmlLanguage.GetLanguage("zh-cn"), outVar) Then
                        Return outVar
                    Else
                        Return "UnKnow"
                    End If
                Else
                    Return "UnKnow"
                End If
            Else
                Return "NUll"
            End If
        Catch ex As Exception
            Tlog.写日志(ex)
            Return "Error"
        End Try

    End Function

    ''' <summary>
    ''' 路径转化
    ''' </summary>
    ''' <param name="Str">json字符串</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Made(ByVal Str As String) As String
        ' If there is no match, Matches(0) throws. If the path has no '#', Left gets -1 and
        ' throws. Either way the error is logged and the input comes back unchanged.
        Try
            ' The value must be a run with no quote or whitespace up to the closing quote, so a
            ' path containing spaces is not matched.
            Dim REXstr As String = """Font"":""[^\""\f\n\r\t\v]+\"""
            Dim reg As New System.Text.RegularExpressions.Regex(REXstr)
            Dim First As String = reg.Matches(Str)(0).ToString()  '提取第一个字体路径
            Dim Sub_First As String = First.Replace("""Font"":""", "").Replace("""", "").Replace("file:///", "").Replace(">>>::", "") '得到路径“(.\Fonts\楷体.ttf)#STKaiti”
            Dim File_Path As String = Left(Sub_First, InStrRev(Sub_First, "#") - 1)  '得到路径“(.\Fonts\楷体.ttf)”
            Dim Hash As String = "" '得到子字符串
            Dim arr As Array = Split(Sub_First, "/") '得到子字符串数组
            Dim ub As Integer = UBound(arr) '得到数组上界
            If ub >= 1 Then
                ' Example: Sub_First "C:/old/Fonts/a.ttf#A" splits into four parts, so ub = 3 and
                ' MyFilePath is "Fonts/a.ttf#A". That is appended to the base directory after its
                ' backslashes become slashes.
                Dim MyFilePath As String = arr(ub - 1) & "/" & arr(ub)
                Hash = """Font"":""file:///" & AppDomain.CurrentDomain.BaseDirectory.Replace("\", "/") + MyFilePath & """"
            Else
                Hash = """Font"":""file:///" & AppDomain.CurrentDomain.BaseDirectory.Replace("\", "/") + "Fonts/楷体.ttf#STKaiti""" '(.\Fonts\楷体.ttf)#STKaiti
            End If
            Str = Str.Replace(First, Hash)
        Catch ex As Exception : Tlog.WriteLine(ex.ToString()) : End Try
        Return Str
    End Function

    ''' <summary>
    ''' 转绝对路径
    ''' </summary>
    ''' <param name="TTF"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function 转绝对(ByVal TTF As System.Windows.Media.FontFamily) As System.Windows.Media.FontFamily
        ' Fonts without ">>>::" are returned as passed. Any failure, a Nothing TTF included, is
        ' logged and the TTF passed in is returned.
        Try
            Dim Str As String = TTF.ToString()
            If InStr(Str, ">>>::") > 0 Then
                Dim Sub_First As String = Str.Replace("file:///", "").Replace(">>>::", "") '得到路径“(.\Fonts\楷体.ttf)#STKaiti”
                Dim File_Path As String = Left(Sub_First, InStrRev(Sub_First, "#") - 1)  '得到路径“(.\Fonts\楷体.ttf)”
                Dim Hash As String = "" '得到子字符串
                ' The split uses File_Path, which already has the '#family' part cut off, so the
                ' ub >= 1 branch names only the file. The fallback branch keeps #STKaiti.
                Dim arr As Array = Split(File_Path, "/") '得到子字符串数组
                Dim ub As Integer = UBound(arr) '得到数组上界
                If ub >= 1 Then
                    Dim MyFilePath As String = arr(ub - 1) & "/" & arr(ub)
                    Hash = "file:///" & AppDomain.CurrentDomain.BaseDirectory.Replace("\", "/") + MyFilePath
                Else
                    Hash = ("file:///" & AppDomain.CurrentDomain.BaseDirectory.Replace("\", "/")) + "Fonts/楷体.ttf#STKaiti"
                End If
                Str = Str.Replace(Str, Hash)
                ' Takes the first family found at the rebuilt location. If none is found, the
                ' index throws and the original TTF is kept.
                TTF = Windows.Media.Fonts.GetFontFamilies(Str)(0)
            End If
        Catch ex As Exception
            Tlog.WriteLine(ex.ToString())
        End Try
        Return TTF
    End Function
    ''' <summary>
    ''' 字体标识
    ''' </summary>
    ''' <param name="字体">字体</param>
    ''' <param name="字">需要判断的字</param>
    ''' <param name="字号">字号</param>
    ''' <param name="状态">状态</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function 字标(ByVal 字体 As System.Windows.Media.FontFamily,
                               ByVal 字 As String,
                               ByVal 字号 As Integer,
                               ByVal 状态 As Integer) As String
        ' If serialization throws, the fixed text "weizhi" is used as the font part.
        Dim 字体串 As String = ""
        Try
            字体串 = JsonConvert.SerializeObject(字体)
        Catch ex As Exception
            字体串 = "weizhi"
        End Try

        Return Md5.MD5(字 & 字体串 & 字号 & 状态, 32)
    End Function
    ''' <summary>
    ''' 手标
    ''' </summary>
    ''' <param name="手写"></param>
    ''' <param name="字"></param>
    ''' <param name="字号"></param>
    ''' <param name="状态"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function 手标(ByVal 手写 As String,
                               ByVal 字 As String,
                               ByVal 字号 As Integer,
                               ByVal 状态 As Integer) As String

        ' The font part comes from 文件.名称 applied to the handwriting string instead of a JSON form
        ' of a FontFamily.
        Dim 字体串 As String = 文件.名称(手写)
        Return Md5.MD5(字 & 字体串 & 字号 & 状态, 32)
    End Function
End Class
Public Class 字体
    Inherits mFont
    ''' <summary>
    ''' 获取字体名称
    ''' </summary>
    ''' <param name="f">字体</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Shadows Function 名称(ByVal f As System.Windows.Media.FontFamily) As String
        ' A font without a zh-cn name falls back to the first FamilyNames entry. Every failure, a
        ' Nothing f included, returns "未知" without logging.
        Try
            Dim dict As System.Windows.Media.LanguageSpecificStringDictionary = f.FamilyNames
            If dict.ContainsKey(XmlLanguage.GetLanguage("zh-cn")) Then
                Dim outVar As String = Nothing
                If dict.TryGetValue(XmlLanguage.GetLanguage("zh-cn"), outVar) Then
                    Return outVar
                Else
                    Return "未知"
                End If
            Else
                If dict.Count > 0 Then
                    Return dict.First.Value
                Else
                    Return "未知"
                End If
            End If
        Catch ex As Exception
            Return "未知"
        End Try

    End Function

End Class
End Namespace
