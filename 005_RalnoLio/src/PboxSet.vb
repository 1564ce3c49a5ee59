' Shared helpers that push text, styling, borders, dash patterns and opacity onto lists of Pbox or
' DG_Pbox cells. The Shiti overloads turn a solid/hollow flag and a colour into a StrKongxin. The
' text fillers ConWop, ConOne, ZiCI, Four and OneChar take that StrKongxin back and copy it onto
' cells. Each cell's Lock flag is shared state: Wop sets it from an index list, and several style
' loops then skip or override locked cells, so Wop must run first for its locks to count. Index
' lists are comma-separated zero-based positions, and most exceptions are swallowed or traced,
' leaving a list partly updated on failure.
Imports System.Windows

Public Class PboxSet
    ''' <summary>
    ''' Solid (value True) uses 颜色 for both stroke and fill with a zero outline; hollow uses a 0.5
    ''' outline in 颜色 with a white fill. The same descriptor is applied to every cell and also
    ''' returned.
    ''' </summary>
    Shared Function Shiti(集合 As List(Of Pbox), value As Boolean, 颜色 As Media.SolidColorBrush) As StrKongxin
        Dim byDing As New StrKongxin

        Try
            If value Then
                byDing.KxLine = 0
                byDing.Stoke = 颜色
                byDing.Foreground = 颜色
            Else
                byDing.KxLine = 0.5
                byDing.Stoke = 颜色
                byDing.Foreground = New Media.SolidColorBrush(Media.Color.FromRgb(255, 255, 255))
            End If
            For Each p As Pbox In 集合
                ' Path cells keep a fixed line width of 8 whatever the solid/hollow choice.
                If p.IsPath Then
                    p.KLine = 8
                Else
                    p.KLine = byDing.KxLine
                End If
                p.ShiTi = value
                ' Locked cells always get the white stroke and black fill from CyvoTo.颜色, ignoring
                ' value and 颜色.
                p.Stroke = IIf(p.Lock, CyvoTo.颜色.白色笔刷, byDing.Stoke)
                p.Foreground = IIf(p.Lock, CyvoTo.颜色.黑色笔刷, byDing.Foreground)
            Next
        Catch ex As Exception
        End Try
        Return byDing
    End Function

    ''' <summary>
    ''' DG_Pbox variant: locked cells are left completely unchanged, and nothing is returned.
    ''' </summary>
    Shared Sub Shiti(集合 As List(Of DG_Pbox), value As Boolean, 颜色 As Media.SolidColorBrush)

        Try
            For Each p As DG_Pbox In 集合
                If p.Lock Then Continue For
                p.实心字 = value
                p.Tcolor = 颜色
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Computes the same solid/hollow descriptor as the list overload without touching any cells.
    ''' </summary>
    Shared Function Shiti(value As Boolean, 颜色 As Media.SolidColorBrush) As StrKongxin
        Dim byDing As New StrKongxin
        Try
            If value Then
                byDing.KxLine = 0
                byDing.Stoke = 颜色
                byDing.Foreground = 颜色
            Else
                byDing.KxLine = 0.5
                byDing.Stoke = 颜色
                byDing.Foreground = New Media.SolidColorBrush(Media.Color.FromRgb(255, 255, 255))
            End If
        Catch ex As Exception
        End Try
        Return byDing
    End Function


    ''' <summary>
    ''' The Foreground overloads forward unchanged to the matching Shiti overload.
    ''' </summary>
    Shared Function Foreground(集合 As List(Of Pbox), 实体 As Boolean, 颜色 As Media.SolidColorBrush) As StrKongxin

        Return Shiti(集合, 实体, 颜色)

    End Function
    Shared Sub Foreground(集合 As List(Of DG_Pbox), 实体 As Boolean, 颜色 As Media.SolidColorBrush)
        Shiti(集合, 实体, 颜色)
    End Sub
    Shared Function Foreground(实体 As Boolean, 颜色 As Media.SolidColorBrush) As StrKongxin
        Return Shiti(实体, 颜色)
    End Function

    Shared Sub BorderBrush(li As List(Of Pbox), value As Media.SolidColorBrush)
        Try
            For Each p As Pbox In li
                p.BorderBrush = value
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws grid lines for Col columns without doubling them: every cell gets right and bottom
    ''' edges, only first-row cells add a top, and only first-column cells add a left. With Col=12,
    ''' cell 0 gets (1,1,1,1), cell 5 gets (0,1,1,1) and cell 12 gets (1,0,1,1). Col must be
    ''' positive; with 0 the Mod throws and the Catch stops the loop.
    ''' </summary>
    Shared Sub Border(li As List(Of Pbox), Optional Col As Integer = 12)

        Dim i As Integer
        Try
            For i = 0 To li.Count - 1
                Dim p As Pbox = li(i)
                If Int(i / Col) <= 0 Then
                    p.BorderThickness = New System.Windows.Thickness(0, 1, 1, 1)
                Else
                    p.BorderThickness = New System.Windows.Thickness(0, 0, 1, 1)
                End If
                If i Mod Col = 0 Then
                    p.BorderThickness = New System.Windows.Thickness(1, p.BorderThickness.Top, p.BorderThickness.Right, p.BorderThickness.Bottom)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' value is a percentage, so 40 becomes a DigOpc of 0.4.
    ''' </summary>
    Shared Sub Dop(li As List(Of Pbox), value As Integer)
        Try
            For Each p As Pbox In li
                p.DigOpc = value / 100
            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Sets WinOpc to value/100 on every cell except those whose index CyvoTo.InArray.数字 matches
    ''' among the Eli tokens. There is no Try here, so an exception reaches the caller.
    ''' </summary>
    Shared Sub WopEli(li As List(Of Pbox), value As Integer, Optional Eli As String = "")
        '排除初始集合，循环赋值集合

        Dim a As Array = Split(Eli, ",")
        Dim i As Integer
        For i = 0 To li.Count - 1
            If Not CyvoTo.InArray.数字(a, i) Then
                li.Item(i).WinOpc = value / 100
            End If
        Next

    End Sub
    ''' <summary>
    ''' Same rule for DG_Pbox, writing topc.
    ''' </summary>
    Shared Sub WopEli(li As List(Of DG_Pbox), value As Integer, Optional Eli As String = "")
        '排除初始集合，循环赋值集合

        Dim a As Array = Split(Eli, ",")
        Dim i As Integer
        For i = 0 To li.Count - 1
            If Not CyvoTo.InArray.数字(a, i) Then
                li.Item(i).topc = value / 100
            End If
        Next

    End Sub

    ''' <summary>
    ''' Oli indices are locked, and nothing here clears Lock again; locked cells are forced fully
    ''' opaque while the rest get value/100. Wrapping the list in commas makes tokens match whole:
    ''' Oli "1,12" becomes ",1,12,", where index 2's ",2," is absent. Spaces break matching, because
    ''' "1, 2" never contains ",2,".
    ''' </summary>
    Shared Sub Wop(li As List(Of Pbox), value As Integer, Optional Oli As String = "")
        '排除初始集合，循环赋值集合
        Try
            Dim s = "," + Oli + ","
            Dim i As Integer
            For i = 0 To li.Count - 1
                Dim p As Pbox = li.Item(i)
                If InStr(s, "," + CStr(i) + ",") > 0 Then p.Lock = True
                '锁定的都是空白卡片
                If p.Lock = False Then
                    p.WinOpc = value / 100
                Else
                    p.WinOpc = 1
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' DG_Pbox twin of Wop, writing topc under the same locking rule.
    ''' </summary>
    Shared Sub Wop(li As List(Of DG_Pbox), value As Integer, Optional Oli As String = "")
        '排除初始集合，循环赋值集合
        Try
            Dim s = "," + Oli + ","
            Dim i As Integer
            For i = 0 To li.Count - 1
                Dim p As DG_Pbox = li.Item(i)
                If InStr(s, "," + CStr(i) + ",") > 0 Then p.Lock = True
                '锁定的都是空白卡片
                If p.Lock = False Then
                    p.topc = value / 100
                Else
                    p.topc = 1
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies the dash data from value.Li to every cell; unlike the single-cell overload, it sets
    ''' neither Dash1 nor DashArray.
    ''' </summary>
    Shared Sub Dige(li As List(Of Pbox), value As PathDige)
        Try
            '虚线
            For Each p As Pbox In li
                Dim O As New XArr
                O = value.Li

                p.Dige = O.Shi
                p.Xuge = O.Xu
                p.Xuge1 = O.Xu1
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sizes b from s by name. "横线" swaps the axes, so s of 20x100 gives a cell 100 wide and 20
    ''' high. "纵线" keeps the axes, and any other name yields a square of side s.Width. A PathDige
    ''' built from s and n then supplies the dash pattern.
    ''' </summary>
    Shared Sub Dige(b As Pbox, n As String, s As Size)
        Try
            '虚线
            If n = "横线" Then
                b.Width = s.Height
            Else
                b.Width = s.Width
            End If
            If n = "纵线" Then
                b.Height = s.Height
            Else
                b.Height = s.Width
            End If
            Dim p As New PathDige
            p.Bsize = s
            p.Name = n
            Dim O As New XArr
            O = p.Li
            b.Dige = O.Shi
            b.Xuge = O.Xu
            b.Dash1 = O.Dash1
            b.Xuge1 = O.Xu1
            b.DashArray = O.Dash0
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With no Eli, every cell gets the first character of value plus the size and font, and only
    ''' unlocked cells take the 字形 style. With Eli, cells not matched in it get opacity 透明度/100, and
    ''' every cell, locked or not, gets the whole value and the style.
    ''' </summary>
    Shared Sub ConWop(Li As List(Of Pbox), value As String, 字号 As Double, 字体 As Media.FontFamily, 字形 As StrKongxin, 透明度 As Integer, Optional Eli As String = "")
        Try
            If Eli = "" Then

                For Each b As Pbox In Li
                    b.Str = Microsoft.VisualBasic.Left(value, 1)
                    b.Fsize = 字号
                    b.FontFamily = 字体
                    If b.Lock Then Continue For

                    b.ShiTi = 字形.KxLine <> 0
                    b.Stroke = 字形.Stoke
                    b.Foreground = 字形.Foreground
                Next
            Else
                Dim a As Array = Split(Eli, ",")
                Dim i As Integer
                For i = 0 To Li.Count - 1
                    Dim b As Pbox = Li.Item(i)
                    If Not CyvoTo.InArray.数字(a, i) Then
                        b.WinOpc = 透明度 / 100
                    End If
                    b.Str = value
                    b.Fsize = 字号
                    b.FontFamily = 字体

                    b.ShiTi = 字形.KxLine <> 0
                    b.Stroke = 字形.Stoke
                    b.Foreground = 字形.Foreground
                Next
            End If

        Catch ex As Exception
            Trace.WriteLine("PboxSet.ConWop.Ex=" + ex.Message.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' DG_Pbox version: both branches write only the first character, and the Eli branch likewise
    ''' does not check Lock.
    ''' </summary>
    Shared Sub ConWop(Li As List(Of DG_Pbox), value As String, 字号 As Double, 字体 As Media.FontFamily, 实心 As Boolean, 颜色 As Media.SolidColorBrush, 透明度 As Integer, Optional Eli As String = "")
        Try
            If Eli = "" Then

                For Each b As DG_Pbox In Li
                    b.字 = Microsoft.VisualBasic.Left(value, 1)
                    b.字号 = 字号
                    b.FontFamily = 字体
                    If b.Lock Then Continue For
                    b.实心字 = 实心
                    b.Tcolor = 颜色
                Next
            Else
                Dim a As Array = Split(Eli, ",")
                Dim i As Integer
                For i = 0 To Li.Count - 1
                    Dim b As DG_Pbox = Li.Item(i)
                    If Not CyvoTo.InArray.数字(a, i) Then
                        b.topc = 透明度 / 100
                    End If
                    b.字 = Microsoft.VisualBasic.Left(value, 1)
                    b.字号 = 字号
                    b.FontFamily = 字体

                    b.实心字 = 实心
                    b.Tcolor = 颜色
                Next
            End If

        Catch ex As Exception
            Trace.WriteLine("PboxSet.ConWop.Ex=" + ex.Message.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' With Eli, every unlocked cell is first blanked to a space, and only the listed indices then
    ''' receive the first character of value. For example, with 12 cells and Eli "0,5", cells 0 and
    ''' 5 show the character and the other unlocked cells show a space.
    ''' </summary>
    Shared Sub ConOne(Li As List(Of Pbox), value As String, 字号 As Double, 字体 As Media.FontFamily, 字形 As StrKongxin, Optional Eli As String = "")
        Try
            If Eli = "" Then

                For Each b As Pbox In Li
                    b.Str = Microsoft.VisualBasic.Left(value, 1)
                    b.Fsize = 字号
                    b.FontFamily = 字体
                    If b.Lock Then Continue For

                    b.ShiTi = 字形.KxLine <> 0
                    b.Stroke = 字形.Stoke
                    b.Foreground = 字形.Foreground
                Next
            Else
                Dim ax As Array
                For Each b As Pbox In Li
                    If Not b.Lock Then
                        b.Str = " "
                    End If
                Next

                ax = Split(Eli, ",")
                '逐个清空，附值

                For i As Integer = 0 To UBound(ax)
                    ' Each token is converted with Int; a non-numeric or out-of-range token
                    ' throws, and the Catch ends the loop, so later indices stay blank.
                    Li.Item(Int(ax(i))).Str = Microsoft.VisualBasic.Left(value, 1)
                    Li.Item(Int(ax(i))).Fsize = 字号
                    Li.Item(Int(ax(i))).FontFamily = 字体
                    ' A locked listed cell still receives the character, size and font set above,
                    ' but keeps its own style.
                    If Li.Item(Int(ax(i))).Lock Then Continue For
                    Li.Item(Int(ax(i))).ShiTi = 字形.KxLine <> 0
                    Li.Item(Int(ax(i))).Stroke = 字形.Stoke
                    Li.Item(Int(ax(i))).Foreground = 字形.Foreground
                Next
            End If

        Catch ex As Exception
            Trace.WriteLine("PboxSet.CanOne.Ex=" + ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Styles every cell, puts H.汉字 in cell 0 and in each Eli index, then spells out H.造句 from cell
    ''' 5 on; an empty list makes Li(0) throw into the outer Catch.
    ''' </summary>
    Shared Sub ZiCI(Li As List(Of Pbox), H As CyvoTo.Card, 字号 As Double, 字体 As Media.FontFamily, 字形 As StrKongxin, Optional Eli As String = "1,2")
        Try

            For Each b As Pbox In Li
                b.Fsize = 字号
                b.FontFamily = 字体
                If b.Lock Then Continue For
                b.ShiTi = 字形.KxLine <> 0
                b.Stroke = 字形.Stoke
                b.Foreground = 字形.Foreground
            Next

            Li(0).Str = H.汉字
            Dim a As Array = Split(Eli, ",")
            '逐个清空，附值
            For i As Integer = 0 To UBound(a)
                ' Each index has its own Try, so a bad token skips only that cell.
                Try
                    Li.Item(Int(a(i))).Str = H.汉字
                Catch ex As Exception
                End Try
            Next
            '其他的词
            Dim c1 As String
            ' Cell i takes character i-4 of the sentence padded with ten spaces. With 造句 "天天",
            ' cells 5 and 6 get 天 and later cells get a space; past the padding, Mid returns an
            ' empty string. Cells 3 and 4 stay untouched unless Eli lists them.
            For i As Integer = 5 To Li.Count - 1
                c1 = H.造句 + "          "
                Li.Item(i).Str = Strings.Mid(c1, i - 4, 1)
            Next
        Catch ex As Exception
            Trace.WriteLine("PboxSet.ZiCi.Ex=" + ex.Message.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' With Eli, cell i shows character (i Mod 4)+1 of value, so a four-character value repeats
    ''' along the list and cells 0 to 7 read it twice; a shorter value leaves the missing positions
    ''' empty. Listed cells (0 to 3 by default) get ShiTi True without the 字形 brushes, and Lock is
    ''' not checked in this branch.
    ''' </summary>
    Shared Sub Four(Li As List(Of Pbox), value As String, 字号 As Double, 字体 As Media.FontFamily, 字形 As StrKongxin, Optional Eli As String = "0,1,2,3")
        Try
            If Eli = "" Then

                For Each b As Pbox In Li
                    b.Str = Microsoft.VisualBasic.Left(value, 1)
                    b.Fsize = 字号
                    b.FontFamily = 字体
                    If b.Lock Then Continue For

                    b.ShiTi = 字形.KxLine <> 0
                    b.Stroke = 字形.Stoke
                    b.Foreground = 字形.Foreground
                Next
            Else
                Dim C1 As String = value + "    "
                Dim a As Array = Split(Eli, ",")
                For i As Integer = 0 To Li.Count - 1
                    Dim b As Pbox = Li.Item(i)
                    b.Str = Strings.Mid(value, i Mod 4 + 1, 1)
                    If Not CyvoTo.InArray.数字(a, i) Then
                        b.ShiTi = 字形.KxLine <> 0
                        b.Stroke = 字形.Stoke
                        b.Foreground = 字形.Foreground
                    Else
                        b.ShiTi = True
                    End If

                    b.FontFamily = 字体
                    b.Fsize = 字号
                Next
            End If

        Catch ex As Exception
            Trace.WriteLine("PboxSet.Four.Ex=" + ex.Message.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Every cell shows the first character of value. With Eli, cells matched in it (cell 0 by
    ''' default) keep whatever style they had, while the others take 字形.
    ''' </summary>
    Shared Sub OneChar(Li As List(Of Pbox), value As String, 字号 As Double, 字体 As Media.FontFamily, 字形 As StrKongxin, Optional Eli As String = "0")
        Try
            If Eli = "" Then

                For Each b As Pbox In Li
                    b.Str = Microsoft.VisualBasic.Left(value, 1)
                    b.Fsize = 字号
                    b.FontFamily = 字体
                    If b.Lock Then Continue For

                    b.ShiTi = 字形.KxLine <> 0
                    b.Stroke = 字形.Stoke
                    b.Foreground = 字形.Foreground
                Next
            Else
                Dim C1 As String = value + "    "
                Dim a As Array = Split(Eli, ",")
                For i As Integer = 0 To Li.Count - 1
                    Dim b As Pbox = Li.Item(i)
                    b.Str = Microsoft.VisualBasic.Left(value, 1)
                    If Not CyvoTo.InArray.数字(a, i) Then
                        b.ShiTi = 字形.KxLine <> 0
                        b.Stroke = 字形.Stoke
                        b.Foreground = 字形.Foreground
                    End If

                    b.FontFamily = 字体
                    b.Fsize = 字号
                Next
            End If

        Catch ex As Exception
            Trace.WriteLine("PboxSet.Four.Ex=" + ex.Message.ToString)
        End Try
    End Sub
End Class
