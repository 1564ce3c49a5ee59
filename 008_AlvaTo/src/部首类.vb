' Produces cells for a radical picker one at a time through the 返回部首 event instead of returning a
' list. 加载部首 first picks the font from 类. Unless 已加载 is set, it then raises one cell per character
' of 库 with Ids 1 to 库.Length. If 支持手写 is set, it adds cells for numerically named files under
' Fonts\部首区\ and then an icon cell with Id 10000. Events are raised synchronously between sleeps
' on the calling thread.
Imports CyvoTo 
Imports RalnoLio
Imports RalnoLio.模板 
Imports System.Windows
Imports System.Windows.Media

Public Class 部首类

    Public Event 返回部首(ByVal M As RalnoLio.模板.单元)
    Public Property 已加载 As Boolean = False
    Public Property 支持手写 As Boolean = False
    Public Property 库 As String = 模板.文字库.部首
    Public Property 类 As 模板.内容类型 = 模板.内容类型.部首集
    ''' <summary>
    ''' Kept across calls, so a 类 the Select does not match, such as 内容类型.部首, reuses the previous
    ''' call's font.
    ''' </summary>
    Dim 字体 As FontFamily = 字体库.正楷
    Public Sub 加载部首() 
        Select Case 类
            Case 模板.内容类型.单笔拆解
                字体 = 字库.单笔
            Case 模板.内容类型.部首集, 模板.内容类型.偏旁集
                字体 = 字体库.正楷
            Case 模板.内容类型.笔顺拆解
                字体 = 字体库.正楷
        End Select        
        ' 已加载 only gates this loop and is not changed here.
        If 已加载 = False Then 
            For I = 1 To 库.Length
                Try
                    Dim M As New 模板.单元 With {.Id = I, .尺寸 = New Size(45, 45)}
                    With M
                        .底格 = New DLineS With {.Name = "方格"}

                        .字号 = 40
                        .字体 = 字体
                        .卡片.汉字 = IIf(I <= 库.Length, Mid(库, I, 1), Mid(CyvoTo.数据.汉字.精简字符, Math.Abs(I - 库.Length) + 1, 1))
                        .状态 = 模板.内容类型.部首集
                        .边框 = New Thickness(1)
                        M.卡片.偏旁.自带 = True
                        M.卡片.部首 = Mid(库, I, 1)
                    End With
                    ' At 10 ms per cell, a 库 of 200 characters blocks the calling thread for at
                    ' least 2 s.
                    System.Threading.Thread.Sleep(10)
                    RaiseEvent 返回部首(M)

                Catch ex As Exception
                    Trace.WriteLine(ex.ToString)
                End Try 
            Next
        End If

        ' The handwritten cells and the trailing icon cell are both raised only when 支持手写 is set.
        If 支持手写 = True Then 
            If 类 = 模板.内容类型.部首集 Or 类 =  内容类型.偏旁集 Or 类 = 内容类型.部首 Then '添加手写部首
                Dim 提取位置 As String 
                Dim JF As New CyvoTo.Ford
                '//字体集搜索
                提取位置 = AppDomain.CurrentDomain.BaseDirectory & "Fonts\部首区\"
                JF.BulidMoreFord(提取位置)
                Dim FInfo As List(Of IO.FileInfo) = JF.GetAllFF(提取位置, True)
                Dim KP As Integer = 库.Length
                For Each FI In FInfo
                    Dim ST As String = FI.Name.Replace(FI.Extension, "")
                    Dim vr As Integer = 替换.提整数(ST, 0)
                    ST = 替换.INT转汉字(vr, 0, 0)
                    ' A file is kept only if its number maps to a character in 精简字符 and is below
                    ' &H10000, one UTF-16 unit. With 库.Length 50, the first kept file gets Id 51,
                    ' and rejected files use no Id.
                    If Not InStr(数据.汉字.精简字符, ST) = 0 And vr < &H10000 Then
                        KP += 1
                        Try

                            Dim M As New 单元 With {.Id = KP, .尺寸 = New Size(45, 45)}
                            With M
                                .底格 = New DLineS With {.Name = "方格"}

                                .字号 = 40
                                .字体 = 字体
                                .卡片.汉字 = ST 
                                .状态 = 内容类型.部首集
                                .边框 = New Thickness(1)
                                ' 自带 False marks handwritten cells, versus True for cells taken
                                ' from 库.
                                M.卡片.偏旁.自带 = False
                                M.卡片.部首 = ST
                            End With 
                            System.Threading.Thread.Sleep(100)
                            ' Failures in this loop are dropped silently, unlike the traced ones
                            ' above.
                            RaiseEvent 返回部首(M)
                        Catch ex As Exception

                        End Try
                    End If
                Next

            End If
            If 类 = 模板.内容类型.部首集 Or 类 = 内容类型.偏旁集 Or 类 = 内容类型.部首 Or 类 = 内容类型.单笔拆解 Then '添加手写部首
                ' Id 10000 marks the trailing icon cell, which is always raised after every
                ' radical (or stroke) cell.
                Dim M As New 单元 With {.Id = 10000, .尺寸 = New Size(45, 45)}
                With M
                    .底格 = New DLineS With {.Name = "方格"}
                    .字号 = 40
                    .字体 = 字体库.M图标
                    .卡片.汉字 = 替换.图标输入("F055")
                    .边框 = New Thickness(1)
                End With
                RaiseEvent 返回部首(M) 
            End If
        End If
    End Sub
End Class
