' Builds a practice page of 行数 stacked Li_Pbox lines, each a copy of the template row L holding
' one piece of 内容, plus a day label worked out from 编号. 加载 must run once before the other methods:
' it adds the special cells to L, then creates the lines and keeps them in LI. SetC, SetDi, SetBD
' and SetT then copy content or style from L into every line and redraw it.
Imports System.Windows.Media
Imports System.Windows.Controls

Public Class Cp_011
    Dim _编号 As Integer = 0
    Public Property 编号() As Integer
        Get
            Return _编号
        End Get
        Set(ByVal value As Integer)
            _编号 = value
        End Set
    End Property
    Dim _行数 As Integer = 6
    Public Property 行数() As Integer
        Get
            Return _行数
        End Get
        Set(ByVal value As Integer)
            _行数 = value
        End Set
    End Property
    Dim _L As New 模板.行 With {.行数 = 1, .列数 = 12, .内容 = "我"}
    Public Property L() As 模板.行
        Get
            Return _L
        End Get
        Set(ByVal value As 模板.行)
            _L = value
        End Set
    End Property
    Dim _内容 As String = ""
    Public Property 内容() As String
        Get
            Return _内容
        End Get
        Set(ByVal value As String)
            _内容 = value
        End Set
    End Property
    ''' <summary>
    ''' Lines created by 加载, in Id order; every other method acts only on these.
    ''' </summary>
    Dim LI As New List(Of Li_Pbox)
    Public Sub 加载()
        ' Cells 3 to 7 get a dashed grid and cells 8 to 10 a plain 方格, all locked on the
        ' background. They are added to L before the lines are derived from it, and calling 加载
        ' again would add them and the lines a second time.
        L.特殊格.Add(New 模板.特格 With {.格子 = "DL_虚线田格_Ge", .锁定 = 模板.锁定状态.底格, .编号 = 3})
        L.特殊格.Add(New 模板.特格 With {.格子 = "DL_虚线田格_Ge", .锁定 = 模板.锁定状态.底格, .编号 = 4})
        L.特殊格.Add(New 模板.特格 With {.格子 = "DL_虚线田格_Ge", .锁定 = 模板.锁定状态.底格, .编号 = 5})
        L.特殊格.Add(New 模板.特格 With {.格子 = "DL_虚线田格_Ge", .锁定 = 模板.锁定状态.底格, .编号 = 6})
        L.特殊格.Add(New 模板.特格 With {.格子 = "DL_虚线田格_Ge", .锁定 = 模板.锁定状态.底格, .编号 = 7})
        L.特殊格.Add(New 模板.特格 With {.格子 = "方格", .锁定 = 模板.锁定状态.底格, .编号 = 8})
        L.特殊格.Add(New 模板.特格 With {.格子 = "方格", .锁定 = 模板.锁定状态.底格, .编号 = 9})
        L.特殊格.Add(New 模板.特格 With {.格子 = "方格", .锁定 = 模板.锁定状态.底格, .编号 = 10})

        For i = 0 To 行数 - 1
            Dim v As New Li_Pbox
            v.L = 模板.新行(L, 0)
            v.L.Id = i
            ' Line i takes what 提取 returns for i + 1 and 1 from 内容. SetC repeats the same call
            ' with Id + 1, which equals i + 1.
            v.L.内容 = CyvoTo.替换.提取(内容, i + 1, 1)
            v.L.首行 = IIf(i = 0, True, False)
            v.L.内容转音画("", 0, 2)
            LI.Add(v)
            Mbox.Children.Add(v)
            v.AddLen(False, "")
        Next
        ' Mod 6 + 1 cycles the day through 1 to 6 for non-negative 编号; for example, 编号 7 gives day
        ' 2.
        X天.Content = " 练 习   第 " & (编号 Mod 6 + 1) & " 天"

    End Sub

    Public Sub SetC()
        LI.ForEach(Sub(x As Li_Pbox)
                       x.L.内容 = CyvoTo.替换.提取(内容, CInt(x.L.Id + 1), 1)

                       x.SetC("")
                   End Sub)
        X天.Content = "练 习   第 " & (编号 Mod 6 + 1) & " 天"
    End Sub

    Public Sub SetDi()
        LI.ForEach(Sub(X As Li_Pbox)
                       X.L.底格 = L.底格
                       X.SetDI()
                   End Sub)
    End Sub
    Public Sub SetBD()
        LI.ForEach(Sub(X As Li_Pbox)
                       X.L.底格透明度 = L.底格透明度
                       X.L.底格颜色 = L.底格颜色

                       X.L.线框透明度 = L.线框透明度
                       X.L.线框颜色 = L.线框颜色
                       X.SetBD("")
                   End Sub)
        ' X图's Stroke is also set from the frame opacity and colour of L.
        X图.Stroke = CyvoTo.颜色.笔刷(L.线框透明度, L.线框颜色.Color)
    End Sub

    Public Sub SetT()
        LI.ForEach(Sub(X As Li_Pbox)
                       X.L.文字透明度 = L.文字透明度
                       X.L.文字颜色 = L.文字颜色
                       X.L.字样 = L.字样
                       X.L.字体 = L.字体
                       X.L.字号 = L.字号
                       X.SetT("")
                   End Sub)
    End Sub

    Public Sub 取消多选()
        LI.ForEach(Sub(x)
                       x.取消多选()
                   End Sub)
    End Sub
    Public Sub 选择整列(ByVal 列 As Long)
        LI.ForEach(Sub(x)
                       x.选择整列(列, False)
                   End Sub)
    End Sub


End Class
