' Loads per-character drawing resources for a template row: stroke-style, stroke, radical,
' scatter-dot and analysis glyphs, each found under the application's Fonts directory. Each loader
' keeps what it loads in an in-memory list. A loader first searches its list by a key, which is
' the character or a folder path. The stroke-style, scatter and analysis lists only match entries
' touched within the last 100 seconds, and a hit moves the timestamp to now. On a miss the loader
' picks a file from the folder, sometimes decodes the PNG's embedded text, and appends a new
' entry. 多行 holds grid layout settings, and 特格 holds per-cell display settings that 合并特殊格 merges
' into the row by number.
Imports Newtonsoft.Json
Imports CyvoTo
Imports System.IO
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows
Imports System.Windows.Media.Animation

Partial Public Class 模板
    Inherits 基件
    Partial Public Class 行
        Inherits 基件
        ''' <summary>
        ''' Any deserialization failure returns a fresh default 行 instead of raising, so callers
        ''' always get an object back.
        ''' </summary>
        Public Shared Function 转表格(ByVal s As Object) As 行
            Try
                Return JsonConvert.DeserializeObject(Of 行)(s)
            Catch ex As Exception
                Return New 行
            End Try
        End Function
        ''' <summary>
        ''' A cache hit returns the cached object itself. Expired entries are never removed, so a
        ''' miss appends another entry for the same character. Errors are swallowed, which can
        ''' return a partly filled 笔势字.
        ''' </summary>
        Private Function 获取笔势字(ByVal C As Card) As 笔势字
            Dim 笔 As New 笔势字
            Try
                ' DateDiff("s", ...) counts seconds, and Abs makes the 100-second window apply on
                ' either side of now.
                Dim N = 笔势库.FindIndex(Function(x) x.Z = C.汉字 And Math.Abs(DateDiff("s", x.T, Now)) < 100)
                If N >= 0 Then
                    笔 = 笔势库(N).S
                    笔势库(N).T = Now
                Else
                    Dim fd As New Ford
                    Dim 笔数 As String = AppDomain.CurrentDomain.BaseDirectory & "Fonts\笔势区\" & C.汉字
                    fd.BulidMoreFord(笔数)
                    Dim fis As List(Of FileInfo) = fd.GetAllFF(笔数, True)
                    ' The last file that GetAllFF returns becomes the image, and an empty folder
                    ' leaves the image path blank.
                    If fis.Count > 0 Then
                        笔.图像 = fis.Last.FullName
                    Else
                        笔.图像 = ""
                    End If
                    笔.汉字 = C.汉字
                    ' A library is read from the PNG only when the card has none of its own. The
                    ' embedded text is converted by UT转汉字 and parsed as a 单元, and that unit's card
                    ' supplies the library.
                    If C.笔势.笔势库.Count <= 0 Then
                        Dim U = JsonConvert.DeserializeObject(Of 单元)(替换.UT转汉字(EXIF.Img.读PNG(笔.图像)))
                        笔.笔势库 = U.卡片.笔势.笔势库
                    End If
                    Dim N笔 As New 势
                    N笔.Z = C.汉字
                    N笔.S = 笔
                    笔势库.Add(N笔)
                End If
            Catch ex As Exception

            End Try
            Return 笔
        End Function
        Private Function 获取笔画字(ByVal C As Card) As 笔画字
            Dim 画 As New 笔画字
            ' Subtracting the length of 替换.笔划 makes characters found within the first that-many
            ' positions give NP <= 0, so they return an empty result.
            Dim NP = InStr(数据.汉字.三千五百字, C.汉字) - 替换.笔划.Length '排除偏旁部首
            If NP > 0 Then
                Try
                    ' This cache has no time window, so a found entry is reused for as long as it
                    ' stays in the list.
                    Dim N = 笔画库.FindIndex(Function(x) x.Z = C.汉字)
                    If N >= 0 Then
                        画 = 笔画库(N).S
                    Else
                        Dim fd As New Ford
                        Dim 笔画区 = AppDomain.CurrentDomain.BaseDirectory & "Fonts\笔画区\"
                        fd.BulidMoreFord(笔画区)
                        Dim fis As List(Of FileInfo) = fd.GetAllFF(笔画区, True)
                        If fis.Count > 0 Then
                            ' NP picks the file deterministically. With NP = 12 and 5 files, index
                            ' 12 Mod 5 = 2 is used, so a character keeps mapping to the same file
                            ' while the folder is unchanged.
                            Dim fi = fis.Item(NP Mod fis.Count)
                            Dim O = EXIF.Img.读PNG(fi.FullName)
                            ' Text without spaces is treated as encrypted and is decrypted with
                            ' MyDes default settings before it is used.
                            If Not 替换.包含空格(O) Then
                                O = New MyDes().decrypt(O, MyDes.编码类型.默认).Trim()
                            End If
                            ' Text starting with "M" is kept as vector data as is. Otherwise it is
                            ' parsed as a JSON list of 手写 and the first item's 矢量 is used. An
                            ' empty list throws here, and the character is then not cached.
                            If Not Left(O, 1) = "M" Then
                                O = JsonConvert.DeserializeObject(Of List(Of 手写字.手写))(O)(0).矢量
                            End If
                            Dim N笔画 As New 笔
                            画.图像 = fi.FullName
                            画.数据 = O
                            N笔画.Z = C.汉字
                            N笔画.S = 画
                            笔画库.Add(N笔画)
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
            Return 画
        End Function
        Private Function 获取部首字(ByVal C As Card) As 部首字
            Dim 字 As New 部首字
            ' NP is 0 for characters absent from 精简字符, so the check below skips such characters.
            Dim NP = InStr(数据.汉字.精简字符, C.汉字)
            If NP > 0 Then
                Try
                    Dim N部首库 = 部首库.FindIndex(Function(x) x.Z = C.汉字)
                    If N部首库 >= 0 Then
                        字 = 部首库(N部首库).S
                    Else
                        Dim fd As New Ford
                        Dim 部首区 = AppDomain.CurrentDomain.BaseDirectory & "Fonts\部首区\"
                        fd.BulidMoreFord(部首区)
                        Dim fis As List(Of FileInfo) = fd.GetAllFF(部首区, True)
                        If fis.Count > 0 Then
                            ' Unlike the stroke loader, this uses the raw position in 精简字符 with no
                            ' offset subtracted.
                            Dim fi = fis.Item(NP Mod fis.Count)
                            Dim O = EXIF.Img.读PNG(fi.FullName)
                            If Not 替换.包含空格(O) Then
                                O = New MyDes().decrypt(O, MyDes.编码类型.默认).Trim()
                            End If
                            If Not Left(O, 1) = "M" Then
                                O = JsonConvert.DeserializeObject(Of List(Of 手写字.手写))(O)(0).矢量
                            End If
                            Dim N As New 部
                            字.图像 = 寻址.相对地址(fi.FullName)
                            字.数据 = O
                            N.Z = C.汉字
                            N.S = 字
                            部首库.Add(N)
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
            Return 字
        End Function
        ''' <summary>
        ''' Follows the same cache pattern as 获取笔势字, but reads no data from the file and passes
        ''' failures to Tlog.抛出 instead of dropping them.
        ''' </summary>
        Private Function 获取散点字(ByVal C As Card) As 散点字
            Dim 散 As New 散点字
            Try
                Dim N = 散点库.FindIndex(Function(x) x.Z = C.汉字 And Math.Abs(DateDiff("s", x.T, Now)) < 100)
                If N >= 0 Then
                    散 = 散点库(N).S
                    散点库(N).T = Now
                Else
                    Dim fd As New Ford
                    Dim 笔数 As String = AppDomain.CurrentDomain.BaseDirectory & "Fonts\散点字\" & C.汉字
                    fd.BulidMoreFord(笔数)
                    Dim fis As List(Of FileInfo) = fd.GetAllFF(笔数, True)
                    If fis.Count > 0 Then
                        散.图像 = fis.Last.FullName
                    Else
                        散.图像 = ""
                    End If
                    Dim S As New 散
                    S.Z = C.汉字
                    S.S = 散
                    散点库.Add(S)
                End If
            Catch ex As Exception
                Tlog.抛出(ex)
            End Try
            Return 散
        End Function
        Private Function 获取解析字(ByVal C As Card, ByVal Z As 内容类型) As 解析字
            Dim 解析 As New 解析字
            Try
                ' The folder depends on Z, and the cache key is the folder path, so each Z keeps
                ' its own entry.
                Dim 解析区 As String = AppDomain.CurrentDomain.BaseDirectory & "Fonts\解析字\" & IIf(Z = 内容类型.笔划, 替换.汉字转笔画(C.汉字), C.汉字)
                ' The lookup key is the folder path, matched within the same 100-second window.
                Dim N = 解析库.FindIndex(Function(x) x.Z = 解析区 And Math.Abs(DateDiff("s", x.T, Now)) < 100)
                If N >= 0 Then
                    解析 = 解析库(N).S
                    解析库(N).T = Now
                Else
                    Dim fd As New Ford
                    fd.BulidMoreFord(解析区)
                    Dim fis As List(Of FileInfo) = fd.GetAllFF(解析区, True)
                    If fis.Count > 0 Then
                        解析.图像 = fis.Last.FullName
                    Else
                        解析.图像 = ""
                    End If
                    Dim S As New 解
                    S.Z = 解析区
                    S.S = 解析
                    解析库.Add(S)
                End If
            Catch ex As Exception

            End Try
            Return 解析
        End Function
        Public Sub 合并特殊格(ByVal T As 特格)
            ' T's 编号 is passed through 换组(…, 0) before comparing, but each stored 编号 is compared
            ' unchanged. A match is replaced by T; otherwise T is appended.
            Dim 查找一致号 = 特殊格.FindIndex(Function(x) x.编号 = New 数据.编号().换组(T.编号, 0))
            If 查找一致号 >= 0 Then
                特殊格(查找一致号) = T
            Else
                特殊格.Add(T)
            End If
        End Sub
    End Class
    Public Class 多行
        Inherits 行
        Public Property 单页 As Integer = 1
        Public Property 总宽 As Double = 600
        Public Property 总高 As Double = 300
        Public Property 字数 As Integer = 1
        Public Property 字倍 As Integer = 1
        Public Property 格倍 As Integer = 1
        Public Property 外列 As Integer = 1
        Public Property 单元格尺寸 As Size = New Size(60, 60)
        Public Property 内间距 As Double = 0
        Public Property 外间距 As Double = 0
        Public Property 线框 As Thickness = New Thickness(1)
    End Class
    Partial Public Class 特格
        Public Property 编号 As Long = 0
        Public Property 文字 As String = 原始字
        Public Property 属性 As 内容属性 = 内容属性.独立内容
        Public Property 格子 As String = "默认格"
        Public Property 格透 As Integer = 默认格透
        Public Property 边框 As Thickness = 默认边框
        Public Property 格色 As SolidColorBrush = 可调笔刷
        Public Property 尺寸 As Size = New Size(55, 55)
        Public Property 字样 As 实心字样 = 实心字样.默认字
        Public Property 背透 As Integer = 101
        Public Property 背色 As SolidColorBrush = 透明笔刷
        Public Property 字色 As SolidColorBrush = 笔刷(中国.青葱)
        Public Property 字透 As Integer = 默认字透
        Public Property 字号 As Double = 原始字号
        Public Property 字距 As Integer = 0
        Public Property 行距 As Integer = 0
        Public Property 形态 As 笔画形态 = 笔画形态.默认
        Public Property 笔划 As New 笔顺库 With {.落笔 = 0}
        Public Property 叠加 As 叠加形态 = 叠加形态.空白
        Public Property 底色 As SolidColorBrush = 可调笔刷
        Public Property 底透 As Single = 35
        Public Property 字体 As FontFamily = 字库.默认字体
        Public Property 状态 As 内容类型 = 内容类型.未知
        Public Property 图片 As String = ""
        Public Property 矢量 As String = ""
        Public Property 解析 As String = ""
        Public Property 解字 As 解析字 = New 解析字
        Public Property 笔势 As 笔势字 = New 笔势字
        Public Property 手写 As 手写字 = New 手写字
        Public Property 点阵 As 散点字 = New 散点字
        Public Property 位移 As Point = New Point(0, 0)
        Public Property 锁定 As 锁定状态 = 锁定状态.默认
        Public Property 控类 As DLineS.类型 = DLineS.类型.示例
    End Class
End Class
