' Builds a character practice sheet: a stroke-order strip driven by B, a practice grid built from
' L, and labels for the reading and the stroke count. SetLen sizes the sheet and fills it from the
' first 音画 entry of L. SetC later refreshes the grid content and rebuilds the stroke data from
' that entry's vector data.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Public Class Cp_010
    Dim _B As New 模板.笔顺 With {.单字 = "好", .行数 = 0, .形态 = 模板.笔画形态.叠加, .例字 = False, .间距 = -1, .尺寸 = New Size(22, 22), .字号 = 18, .长度 = 22}
    Public Property B() As 模板.笔顺
        Get
            Return _B
        End Get
        Set(ByVal value As 模板.笔顺)
            _B = value
        End Set
    End Property

    Dim _L As New 模板.行 With {.尺寸 = New Size(50, 50), .行数 = 3, .列数 = 11, .底格 = New DLineS With {.Name = "方格"}, .内容 = "易"}
    Public Property L() As 模板.行
        Get
            Return _L
        End Get
        Set(ByVal value As 模板.行)
            _L = value
        End Set
    End Property
    Public Sub SetLen()
        笔画.B = B
        TOP.Height = New GridLength(L.尺寸.Height / 2)
        笔画.SetLen()
        拼音.Text = L.音画(0).读音
        笔数.Text = "）笔画：" & "(" & L.音画(0).笔顺.笔画 & ")"
        拼音.FontFamily = 模板.字库.拼音
        练习.L = L
        练习.AddLen(False, "")

        Me.Width = L.列数 * L.尺寸.Width + 10
        ' With the defaults, the width is 11 × 50 + 10 = 560 and the height is 3 × 50 + 10 + 25 =
        ' 185; the extra half cell matches the TOP row height set above.
        Me.Height = L.行数 * L.尺寸.Height + 10 + L.尺寸.Height / 2
    End Sub
    Public Sub SetDi()
        练习.SetDI()
    End Sub
    Public Sub SetBd()
        边框.BorderBrush = CyvoTo.颜色.笔刷(L.线框透明度, L.线框颜色.Color)
        练习.SetBD("")
    End Sub
    Public Sub setT()
        练习.SetT("")
    End Sub
    Public Sub SetC()
        练习.L.内容 = L.音画(0).汉字
        练习.SetC("")
        笔画.B.笔划 = New CyvoTo.笔顺库 With {.全笔 = L.音画(0).矢量}
        笔画.B.笔划.拆分("Cp_010>>>SetC")
        ' The labels are cleared for blank content. The 笔数 text starts with a closing bracket that
        ' pairs with the "拼音(" shown in 提示.
        If L.内容.Trim <> "" Then
            提示.Text = "拼音("
            拼音.Text = L.音画(0).读音

            笔数.Text = "）笔画：" & "(" & L.音画(0).笔顺.笔画 & ")"
        Else
            提示.Text = ""
            拼音.Text = ""

            笔数.Text = ""
        End If
        笔画.SetLen()
    End Sub
    Public Sub 取消多选()
        笔画.取消多选()
        练习.取消多选()
    End Sub
    Public Sub 选择整列(ByVal 列 As Integer)
        练习.选择整列(列, False)
    End Sub

End Class
