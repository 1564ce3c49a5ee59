' Builds a stack of stroke-order boxes (BS_Pbox) for the row model 行 and copies the row's styling
' into them. Setlen must run first: it creates and configures the boxes, sizes the control and
' sets 已加载. SetT, SetD and SetB later refresh only text, grid or frame styling on the existing
' boxes. SetBD runs SetD, then SetB.
Imports System.Windows.Controls
Imports System.Windows
Imports CyvoTo
Imports CyvoTo.Card
Imports CyvoTo.HanYin

Public Class 笔顺组
    Inherits UserControl
    Property 已加载 As Boolean = False


    Property 行 As New 模板.行
    Event 返回指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)
    Private BSLI As New List(Of BS_Pbox)
    Sub Setlen()
        ' Only adds boxes beyond those already created; existing ones are reused.
        For i = BSLI.Count To 行.行数 - 1
            Dim b As New BS_Pbox
            BSLI.Add(b)
            Main.Children.Add(b)
        Next
        For i = 0 To BSLI.Count - 1
            With BSLI(i)
                ' A 横格 grid gets a 2-pixel top border and no bottom border.
                .B.边框 = IIf(行.底格.Name = "横格", New Thickness(1, 2, 1, 0), New Thickness(1))
                .B.列数 = 行.列数
                .B.行数 = 行.内行
                .B.间距 = 行.间距
                .B.形态 = 模板.笔画形态.递加
                .B.尺寸 = 行.尺寸
                .B.底格 = 行.底格
                .B.字样 = 行.字样
                .B.底格颜色 = 行.底格颜色
                .B.底格透明度 = 行.底格透明度
                .B.线框颜色 = 行.线框颜色
                .B.线框透明度 = 行.线框透明度
                .B.例字颜色 = 行.默认字色
                .B.文字颜色 = 行.文字颜色
                .B.文字透明度 = 行.文字透明度
                .B.首行 = IIf(i > 0, False, True)
                .B.例字 = IIf(行.锁定 = "", False, True)
                .Margin = New Thickness(0, 行.行距 / 2, 0, 行.行距 / 2)
                ' 行.卡片 needs an entry for every box in BSLI, hidden ones included.
                .B.笔划 = 行.卡片(i).笔顺
                .Visibility = IIf(i < 行.音画.Count, Visibility.Visible, Visibility.Collapsed)
                .SetLen()
                .SetBD()
            End With
        Next
        ' For example, 2 rows of 3 inner rows, with cell height 40 and row gap 10, give a height
        ' of 300.
        Me.Height = 行.行数 * 行.内行 * (行.尺寸.Height + 行.行距)
        Me.Width = 行.列数 * 行.尺寸.Width
        已加载 = True
    End Sub
    Sub SetT()
        For Each b In BSLI
            b.B.字样 = 行.字样
            b.B.字号 = 行.字号
            b.B.文字颜色 = 行.文字颜色
            b.B.文字透明度 = 行.文字透明度
            b.SetT()
        Next
    End Sub
    Sub SetBD()
        Call SetD()
        Call SetB()
    End Sub
    Sub SetD()
        For Each b In BSLI
            b.B.底格 = 行.底格
            b.B.底格颜色 = 行.底格颜色
            b.B.底格透明度 = 行.底格透明度
            b.SetDI()
            b.SetD()
        Next
    End Sub
    Sub SetB()
        For Each b In BSLI
            b.B.线框颜色 = 行.线框颜色
            b.B.线框透明度 = 行.线框透明度
            b.SetB()
        Next
    End Sub

    Sub 取消多选()
        BSLI.ForEach(Sub(x) x.取消多选())
    End Sub
End Class
