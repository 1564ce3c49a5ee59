' Builds and refreshes a grid of PY_Pbox cells inside 盒子 from the row template L, with 边框 as the
' outer border. AddLen creates the cells it is missing up to 行数 × 列数 or hides the extra ones, then
' calls SetS for sizing and SetBD for borders and grid backgrounds. The other Set methods copy one
' group of values from L or 模板.特殊 onto each cell's 卡, then call the matching method on that cell
' to apply them. Cells are keyed by 卡.Id, their creation index, which drives per-cell style,
' locking and content.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports CyvoTo

Public Class 组行
    Public Event ReBtn(act As String)
    ''' <summary>
    ''' Default template: an empty lock list, 60×90 cells, and 可调 "-1", which AddLen treats as
    ''' making every unlocked cell manually adjustable.
    ''' </summary>
    Public Property L As New 模板.行 With {.锁定 = "", .尺寸 = New Size(60, 90), .可调 = "-1", .字卡 = 模板.字卡类型.音字同步}
    ''' <summary>
    ''' Holds the cells AddLen creates, in creation order; 取消多选 works through this list.
    ''' </summary>
    Private PYLI As New List(Of PY_Pbox)
    Public Event ReHy(h As Card)
    Public Sub AddLen()
        '改列
        Dim i1 As Integer = L.行数 * L.列数
        If i1 > 盒子.Children.Count Then
            ' Only indices not yet present are created, so each new cell's Id equals its child
            ' position.
            For i2 = 盒子.Children.Count To i1 - 1 Step 1
                Dim y2 = 模板.特殊(i2, L, "")
                ' A negative spacing is clamped to 0, and only the left and top margins are set.
                Dim BB3 As New PY_Pbox With {.Margin = New Thickness(IIf(L.间距 < 0, 0, L.间距), IIf(L.间距 < 0, 0, L.间距), 0, 0)}
                BB3.卡.类型 = L.字卡
                BB3.卡.状态 = L.元素

                BB3.卡.Id = i2
                BB3.卡.尺寸 = L.尺寸
                BB3.卡.字样 = L.字样
                BB3.卡.底格 = L.底格

                ' Precedence: a cell in 锁定 is locked; otherwise 可调 "-1" makes it adjustable;
                ' otherwise it is adjustable only if listed in 可调.
                BB3.卡.锁定 = IIf(替换.数字在序列(i2, L.锁定), 模板.锁定状态.已锁定, IIf(L.可调 = "-1", 模板.锁定状态.可手动调, IIf(替换.数字在序列(i2, L.可调), 模板.锁定状态.可手动调, 模板.锁定状态.不可调)))
                BB3.卡.文字颜色 = IIf(BB3.卡.锁定 <> 模板.锁定状态.已锁定, y2.文字颜色, 黑色笔刷)
                BB3.卡.文字透明 = y2.文字透明
                BB3.卡.线框颜色 = y2.线框颜色
                BB3.卡.线框透明 = y2.线框透明
                BB3.卡.底格颜色 = y2.底格颜色
                BB3.卡.底格透明 = y2.底格透明
                BB3.卡.背景颜色 = y2.背景颜色
                BB3.卡.字号 = L.字号
                BB3.SetCon()
                PYLI.Add(BB3)
                盒子.Children.Add(BB3)
            Next
            ' Every cell, including earlier hidden ones, is made visible and gets its border
            ' recomputed.
            For Each bb4 As PY_Pbox In 盒子.Children
                bb4.Visibility = Visibility.Visible
                ' With zero spacing, row 0 gets only a right edge and later rows top plus right;
                ' for example, with 10 columns Id 12 gives Int(1.2) = 1, so Thickness(0,1,1,0).
                bb4.卡.边框 = IIf(L.间距 = 0, IIf(Int(bb4.卡.Id / L.列数) = 0, New Thickness(0, 0, 1, 0), New Thickness(0, 1, 1, 0)), IIf(L.间距 > 0, New Thickness(1), New Thickness(0)))
                bb4.卡.尺寸 = L.尺寸
                bb4.SetBI()
            Next
        ElseIf i1 <= 盒子.Children.Count Then
            ' Surplus cells are hidden, not removed, so they keep their layout space and can be
            ' shown again.
            For Each A As PY_Pbox In 盒子.Children
                If A.卡.Id >= i1 Then
                    A.Visibility = Visibility.Hidden
                Else
                    A.Visibility = Visibility.Visible
                End If
            Next
        Else
            Exit Sub
        End If
        SetS()
        SetBD()
    End Sub
    Public Sub SetC() '刷新基本内容
        Try

            For Each PY As PY_Pbox In 盒子.Children
                Dim Te = 模板.特殊(PY.卡.Id, L, "")
                ' For 笔画 every cell shows 音画(0) numbered Id + 1; for 词组 the first 循环次数 × 循环跨度
                ' cells cycle through 音画, e.g. span 3 and 2 times give 0,1,2,0,1,2 and blanks from
                ' Id 6 on.
                Select Case L.元素
                    Case 模板.内容类型.笔画
                        PY.卡.编号 = PY.卡.Id + 1
                        PY.卡.形态 = 模板.笔画形态.递加
                        PY.卡.状态 = L.元素
                        PY.卡.卡片 = L.音画(0)
                    Case 模板.内容类型.词组
                        If PY.卡.Id < L.循环次数 * L.循环跨度 Then
                            PY.卡.卡片 = L.音画(PY.卡.Id Mod L.循环跨度)
                            PY.卡.状态 = L.元素
                        Else
                            PY.卡.卡片 = New Card
                        End If
                    Case Else
                        PY.卡.卡片 = New Card
                End Select
                PY.卡.字样 = Te.字样
                PY.卡.字号 = Te.字号
                PY.卡.字体 = Te.字体
                PY.卡.文字透明 = Te.文字透明
                PY.卡.文字颜色 = IIf(PY.卡.锁定 <> 模板.锁定状态.已锁定, Te.文字颜色, 黑色笔刷)

                PY.SetCon()
                PY.SetT()
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.ToString())
        End Try
    End Sub
    '刷新文字
    Public Sub SetT()
        ' Refreshes text styling only and leaves each card's content as SetC set it.
        Try
            For Each PY As PY_Pbox In 盒子.Children
                Dim Te = 模板.特殊(PY.卡.Id, L, "")
                PY.卡.字样 = Te.字样
                PY.卡.字号 = Te.字号
                PY.卡.字体 = Te.字体
                PY.卡.文字透明 = Te.文字透明
                PY.卡.文字颜色 = IIf(PY.卡.锁定 <> 模板.锁定状态.已锁定, Te.文字颜色, 黑色笔刷)

                PY.SetT()
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Codes 0, 11, 13, 15, 16 and any code not listed map to 文本.
    ''' </summary>
    Private Function 内容类型(ByVal 输入类型 As Integer)
        Select Case 输入类型
            Case 0, 11, 13, 15, 16
                Return 模板.内容类型.文本
            Case 2
                Return 模板.内容类型.笔画
            Case 1
                Return 模板.内容类型.图片
            Case 5
                Return 模板.内容类型.控笔
            Case Else
                Return 模板.内容类型.文本
        End Select
    End Function
    Public Sub SetS()
        Dim PP As New Size(0, 0)
        For Each bb2 As PY_Pbox In 盒子.Children
            bb2.卡.尺寸 = L.尺寸
            bb2.SetS()
            ' PP ends as the last cell's size, so the grid size assumes uniform cells; with no
            ' cells it stays 0.
            PP = New Size(bb2.Width, bb2.Height)
        Next
        盒子.Width = L.列数 * PP.Width
        盒子.Height = L.行数 * PP.Height
        Width = 盒子.Width
        Height = 盒子.Height
    End Sub
    Public Sub SetD()
        SetDi()
        SetDC()
    End Sub
    Public Sub SetDi()
        For Each bb2 As PY_Pbox In 盒子.Children
            bb2.卡.底格 = L.底格
            bb2.SetDI()
        Next
    End Sub
    Public Sub SetDC()
        For Each bb2 As PY_Pbox In 盒子.Children
            Dim y2 = 模板.特殊(bb2.卡.Id, L, "")
            bb2.卡.底格颜色 = y2.底格颜色
            bb2.卡.底格透明 = y2.底格透明
            bb2.SetDC()
        Next
    End Sub
    Public Sub SetB()
        SetBI()
        SetBC()
    End Sub
    ''' <summary>
    ''' Outer border: with zero spacing it has left and bottom edges, plus top when 首行; with
    ''' positive spacing it has none; with negative spacing it uses L.边框.
    ''' </summary>
    Public Sub SetBI()

        边框.BorderThickness = IIf(L.间距 = 0, IIf(L.首行, New Thickness(1, 1, 0, 1), New Thickness(1, 0, 0, 1)), IIf(L.间距 > 0, New Thickness(0), L.边框))
        For Each BB2 As PY_Pbox In 盒子.Children
            BB2.卡.边框 = IIf(L.间距 = 0, IIf(Int(BB2.卡.Id / L.列数) = 0, New Thickness(0, 0, 1, 0), New Thickness(0, 1, 1, 0)), IIf(L.间距 > 0, New Thickness(1), New Thickness(0)))
            BB2.SetBI()
        Next
    End Sub
    Public Sub SetBC()
        With 边框
            .BorderBrush = L.线框颜色
            ' 线框透明度 is a percentage, so 50 gives an opacity of 0.5.
            .Opacity = L.线框透明度 / 100
        End With
        For Each bb2 As PY_Pbox In 盒子.Children
            Dim Tee = 模板.特殊(bb2.卡.Id, L, "")
            bb2.卡.线框颜色 = Tee.线框颜色
            bb2.卡.线框透明 = Tee.线框透明
            bb2.SetBC()
        Next
    End Sub
    Public Sub SetWY()
        For Each BB2 As PY_Pbox In 盒子.Children
            BB2.卡.位移 = L.位移
            BB2.SetWY()
        Next
    End Sub
    Public Sub SetBD()
        SetB()
        SetD()
    End Sub
    Private Function 统计附加内容() As List(Of String)
        Dim ne As Integer = 盒子.Children.Count - 1
        Dim 卡 As New List(Of String)
        For i = 0 To ne
            卡.Add(单元格内容(i))
        Next
        ' Each 附加 overwrites cells from its 标号 onward with successive characters; for example, 标号
        ' 2 and "ab" over 5 cells give 'a', 'b', "".
        For i = 0 To L.附加.Count - 1
            Dim ye = L.附加(i)
            For ii = ye.标号 To ne
                卡(ii) = Mid(ye.内容, ii - ye.标号 + 1, 1)
            Next
        Next
        Return 卡
    End Function
    Private Function 单元格内容(ByVal i As Integer) As String
        ' An empty 内容 is replaced by a space in L itself, so the Mid and Split calls always have
        ' input.
        L.内容 = IIf(L.内容 = "", " ", L.内容)
        Try
            Select Case L.重复
                Case 模板.重复类型.循环
                    Select Case L.元素
                        Case 模板.内容类型.字母, 模板.内容类型.文本
                            Return Mid(L.内容, 1, 1)
                        Case 模板.内容类型.词组
                            ' 词组 cycles characters; for example, "abc" with i = 4 gives 4 Mod 3 =
                            ' 1, so "b".
                            Dim hm = i Mod Len(L.内容)
                            Return Mid(L.内容, hm + 1, 1)
                        Case 模板.内容类型.拼音, 模板.内容类型.单词
                            Dim hj = Split(L.内容, " ")
                            Return hj(i Mod hj.Count)
                        Case Else
                            Return Mid(L.内容, 1, 1)
                    End Select
                Case 模板.重复类型.顺排
                    ' 顺排 places character i + 1 and pads with a space once 内容 runs out.
                    If Len(L.内容) > i Then
                        Return Mid(L.内容, i + 1, 1)
                    Else
                        Return " "
                    End If
                Case Else
                    Return " "
            End Select
        Catch ex As Exception
            Return " "
        End Try
    End Function
    Public Sub 取消多选()
        ' Reaches only the cells that AddLen created through PYLI.
        PYLI.ForEach(Sub(x) x.取消多选())
    End Sub
End Class
