' Lays out a grid of Li_Pbox cells from the settings in DH and keeps them in step with it. 重载
' rebuilds every cell and must run first. The Set… methods only copy some DH settings into the
' cells already held in PLI and ask each cell to refresh. SetC and SetCard recompute each cell's
' text and Card slice for the current page from the cell's position in PLI.
Imports System.Windows
Imports CyvoTo

Public Class BS_Pbox_S
    Public Property DH As New 模板.多行
    Public Sub 重载()
        PLI.Clear()
        MainGrid.Children.Clear()
        ' cs is the content followed by 替换.追加 output sized for one slice per cell (外行 × 外列 × 字数);
        ' only the non-循环 branch below slices cs.
        Dim cs As String = DH.内容 & 替换.追加(DH.外行 * DH.外列 * DH.字数, " ", False)
        Dim H As Double = 0
        For Y As Long = 0 To DH.外行 - 1 Step 1
            For X As Integer = 0 To DH.外列 - 1 Step 1
                Dim M As New 模板.行
                M.Id = Y * DH.外列 + X
                ' In 循环 mode every cell shows the whole current page; otherwise each cell takes
                ' its own 字数-long slice, e.g. 单页=10, 页码=1, 字数=2, 外列=3 at Y=1, X=2 gives Id=5 and
                ' start 10+10+1=21.
                M.内容 = IIf(DH.重复 = 模板.重复类型.循环, Mid(DH.内容, DH.页码 * DH.单页 + 1, DH.单页), Mid(cs, DH.页码 * DH.单页 + M.Id * DH.字数 + 1, DH.字数))
                M.文字颜色 = DH.文字颜色
                M.文字透明度 = DH.文字透明度
                M.列数 = DH.内列
                M.行数 = DH.内行
                M.字体 = DH.字体
                M.字号 = DH.字号
                M.尺寸 = DH.单元格尺寸
                M.锁定 = DH.锁定
                M.可调 = DH.可调
                M.字样 = DH.字样
                M.底格 = DH.底格
                M.底格透明度 = DH.底格透明度
                M.底格颜色 = DH.底格颜色
                M.边框 = DH.线框
                M.线框颜色 = DH.线框颜色
                M.线框透明度 = DH.线框透明度
                M.间距 = DH.内间距
                M.首行 = DH.首行
                M.重复 = DH.重复
                M.元素 = DH.元素
                Dim LI As New Li_Pbox
                MainGrid.Children.Add(LI)
                PLI.Add(LI)
                LI.Height = (DH.内间距 / 2 + DH.单元格尺寸.Height) * DH.内行
                LI.Margin = New Thickness(DH.外间距 / 2)
                LI.L = M
                LI.AddLen(False, "")
            Next
            ' Each row adds the cell height (内间距/2 + cell height) × 内行 plus 外间距, e.g. 内间距=10,
            ' height 50, 内行=2, 外间距=6 gives 110 + 6 = 116.
            H = H + (DH.内间距 / 2 + DH.单元格尺寸.Height) * DH.内行 + DH.外间距
        Next
        ' The top margin is a quarter of the height left after the rows, and is negative when the
        ' rows overflow.
        MainGrid.Margin = New Thickness(0, (Me.Height - H) / 4, 0, 0)
    End Sub
    Public Sub SetT()
        For Each LI As Li_Pbox In PLI
            LI.L.字号 = DH.字号
            LI.L.字样 = DH.字样
            LI.L.字体 = DH.字体
            LI.L.文字透明度 = DH.文字透明度
            LI.L.文字颜色 = DH.文字颜色
            LI.SetT("")
        Next
    End Sub
    Public Sub SetBD()
        For Each LI As Li_Pbox In PLI
            LI.L.线框颜色 = DH.线框颜色
            LI.L.线框透明度 = DH.线框透明度
            LI.L.底格颜色 = DH.底格颜色
            LI.L.底格透明度 = DH.底格透明度
            LI.SetBD("")
        Next
    End Sub
    Public Sub SetDI()
        For Each LI As Li_Pbox In PLI
            LI.L.底格 = DH.底格
            LI.SetDI()
        Next
    End Sub
    Public Sub SetC()
        Dim I As Integer = 0
        For Each LI As Li_Pbox In PLI
            I = I + 1
            Select Case DH.重复
                Case 模板.重复类型.循环
                    LI.L.内容 = 替换.提取(DH.内容, DH.单页 * DH.页码 + 1, DH.单页)
                    LI.L.音画 = 替换.提取(DH.音画, DH.单页 * DH.页码 + 1, DH.单页)
                Case 模板.重复类型.顺序
                    ' Mod binds after the multiplication, so offsets wrap within one page: with
                    ' 单页=6 and 字数=2 the fourth cell gets (3×2) Mod 6 = 0 and restarts at the
                    ' page's first character.
                    LI.L.内容 = 替换.提取(DH.内容, DH.单页 * DH.页码 + (I - 1) * DH.字数 Mod DH.单页 + 1, DH.字数)
                    LI.L.音画 = 替换.提取(DH.音画, DH.单页 * DH.页码 + (I - 1) * DH.字数 Mod DH.单页 + 1, DH.字数)
                Case 模板.重复类型.一次
                    ' Only cells numbered up to 单页 get text; later cells get a blank and NewHy's
                    ' list of 字数 new Cards.
                    LI.L.内容 = IIf(I <= DH.单页, 替换.提取(DH.内容, DH.单页 * DH.页码 + (I - 1) * DH.字数 Mod DH.单页 + 1, DH.字数), " ")
                    LI.L.音画 = IIf(I <= DH.单页, 替换.提取(DH.音画, DH.单页 * DH.页码 + (I - 1) * DH.字数 Mod DH.单页 + 1, DH.字数), NewHy(DH.字数))
            End Select
            LI.SetC("")
        Next
    End Sub
    Public Sub SetCard(ByVal h As Card)
        For i = 0 To DH.音画.Count - 1
            ' Cards match by 编号 against list position.
            ' With no match nothing is replaced, but SetC still reapplies content.
            If i = h.编号 Then
                DH.音画(i) = h
            End If
        Next
        SetC()
    End Sub
    Private Function NewHy(ByVal n As Integer) As List(Of Card)
        Dim List As New List(Of Card)
        For i = 0 To n - 1
            List.Add(New Card)
        Next
        Return List
    End Function
    ''' <summary>
    ''' Cells in creation order, row by row; SetC numbers cells by this order.
    ''' </summary>
    Private PLI As New List(Of Li_Pbox)
    Public Sub 取消多选()
        PLI.ForEach(Sub(x) x.取消多选())
    End Sub
End Class
