' Lays out one page of rows in the UL panel from the settings in U. It builds either Li_Pbox card
' rows ("Auto") or PY_LI rows ("PinYin") and sizes both the panel and this control to fit. AddLen
' creates the rows and copies U into each one; SetAll, SetDige and 行卡赋值 refresh the rows already
' built after U, 特殊格 or the cards change. Every row's 返回指令 goes through 接收指令, which may attach U
' before raising this control's own 返回指令. U must be filled before AddLen, because the row count,
' numbering and sizes are all read from it.
Imports System.Windows
Imports System.Windows.Controls
Imports Newtonsoft.Json.Linq
Imports CyvoTo

Public Class UL_LI
    Public Property 特殊格 As List(Of 模板.特格) = New List(Of 模板.特格)
    Public Property U As 模板.多行 = New 模板.多行
    Public Property 整移 As Point = New Point(0, 0)
    Public Property 菜单 As 右键 = New 右键
    Public Property 版本 As 软件版本 = 0
    Public Event 返回指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)

    Private Li As New List(Of Li_Pbox)
    Private Py As New List(Of PY_LI)

    Public Property 排列 As 模板.布局
        Set(value As 模板.布局)
            _排列 = value
            ' Only the two horizontal layouts give a horizontal panel; every other 布局 value,
            ' including the default, stacks vertically.
            UL.Orientation = IIf(value = 模板.布局.横向堆栈 Or value = 模板.布局.横向流式, Controls.Orientation.Horizontal, Controls.Orientation.Vertical)
        End Set
        Get
            Return _排列
        End Get
    End Property
    Private _排列 As 模板.布局
    Private DoE As New DoEvents
    Private Sub Doevent(Optional S As String = "页面生成中，请等待……")
        DoE.DoEvents(True)
    End Sub

    Public Sub AddLen(Optional Type As String = "Auto")
        Select Case Type
            Case "Auto"
                ' Starts at the rows already built, so a second call only adds rows up to U.外行 and
                ' never removes any; lowering 外行 leaves the extra rows in place.
                For i = Li.Count To U.外行 - 1
                    Dim g As New Li_Pbox
                    AddHandler g.返回指令, AddressOf 接收指令
                    ' The row shows one card; its other cells hold blank cards numbered by column, so a
                    ' cell's command is numbered as the row's card U.起点 + i first, and a pick from any
                    ' cell of the row goes back to that card.
                    g.双击 = Sub(s, e)
                                 CType(s, DWB).M.卡片.编号 = U.起点 + g.L.Id
                                 Li_Pbox.单元指令(s, g.版本, AddressOf 接收指令)
                             End Sub
                    g.版本 = 版本
                    g.右键 = 菜单

                    ' 编号 numbers rows across pages: with U.编号 = 2 and 外行 = 5, row 3 gets 13.
                    g.L.Id = i : g.L.页码 = U.页码 : g.L.组号 = U.组号 : g.L.行号 = i + 1 : g.L.外行 = U.外行 : g.L.编号 = U.编号 * U.外行 + i : g.L.事件 = U.事件 : g.L.元素 = U.元素 : g.L.列数 = U.内列 : g.L.行数 = U.内行 : g.L.尺寸 = New Size(U.单元格尺寸.Width * U.格倍, U.单元格尺寸.Height * U.格倍)
                    g.L.可调 = U.可调 : g.L.锁定 = U.锁定 : g.L.字样 = U.字样 : g.L.底格 = U.底格 : g.L.字号 = U.字号 * U.字倍
                    g.L.底格颜色 = U.底格颜色 : g.L.底格透明度 = U.底格透明度 : g.L.文字颜色 = U.文字颜色 : g.L.文字透明度 = U.文字透明度 : g.L.线框颜色 = U.线框颜色 : g.L.线框透明度 = U.线框透明度 : g.L.间距 = U.内间距
                    ' A row counts as first row or first column when it sits on the grid's first
                    ' row or column, or whenever outer gaps separate rows; with 外列 = 3 and 外间距 =
                    ' 0, row 4 gives Int(4/3) = 1 and 4 Mod 3 = 1, so both flags are False.
                    g.L.首行 = IIf(Int(i / U.外列) = 0, True, IIf(U.外间距 > 0, True, False))
                    g.L.首列 = IIf(i Mod U.外列 = 0, True, IIf(U.外间距 > 0, True, False))
                    ' Row i shows and carries the page's card U.起点 + i, so a pick from it goes back to that card.
                    行卡(g, 替换.提取(U.音画, U.起点 + i).汉字, U.起点 + i)
                    UL.Children.Add(g)
                    Li.Add(g)

                    g.AddLen(False, "")
                    g.SetC("")
                    g.SetBD("")
                Next
                ' Width covers the inner columns of every outer column plus a gap on each side of
                ' each outer column: 内列 4, 外列 2, width 50, 格倍 1 and 外间距 5 give 400 + 20 = 420.
                UL.Width = U.内列 * U.外列 * U.单元格尺寸.Width * U.格倍 + U.外列 * U.外间距 * 2
                ' Height covers 外行 / 外列 grid rows of 内行 cells, plus one gap for each 外列-sized
                ' share of 单页 and one gap more.
                UL.Height = U.内行 * (U.外行 / U.外列) * U.单元格尺寸.Height * U.格倍 + (Int(U.单页 / U.外列) + 1) * U.外间距
            Case "PinYin"
                For i = Py.Count To U.外行 - 1
                    Dim g As New PY_LI
                    AddHandler g.返回指令, AddressOf 接收指令
                    g.版本 = 版本
                    g.右键 = 菜单

                    g.行.Id = i : g.行.起点 = i * U.内行 : g.行.文号 = U.起点 + i * U.长度 : g.行.页码 = U.页码 : g.行.组号 = U.组号 : g.行.行号 = i + 1 : g.行.编号 = U.编号 * U.外行 + i : g.行.事件 = U.事件 : g.行.元素 = U.元素 : g.行.列数 = U.列数 : g.行.内列 = U.内列 : g.行.行数 = U.外行 : g.行.尺寸 = New Size(U.单元格尺寸.Width * U.格倍, U.单元格尺寸.Height * U.格倍)
                    g.行.可调 = U.可调 : g.行.锁定 = U.锁定 : g.行.字样 = U.字样 : g.行.字体 = U.字体 : g.行.底格 = U.底格 : g.行.字号 = U.字号 * U.字倍
                    g.行.底格颜色 = U.底格颜色 : g.行.底格透明度 = U.底格透明度 : g.行.文字颜色 = U.文字颜色 : g.行.文字透明度 = U.文字透明度 : g.行.线框颜色 = U.线框颜色 : g.行.线框透明度 = U.线框透明度 : g.行.间距 = U.内间距
                    g.行.首行 = IIf(Int(i / U.外列) = 0, True, IIf(U.外间距 > 0, True, False))
                    g.行.首列 = True
                    ' Row i reads 内列 items starting at i * 内列 + 起点 + 1, so with 内列 = 8 and 起点 = 0
                    ' rows 0 and 1 start at 1 and 9.
                    g.行.音画 = 替换.提取(U.音画, i * U.内列 + U.起点 + 1, U.内列)

                    g.Margin = New Thickness(0)
                    UL.Children.Add(g)
                    Py.Add(g)

                    g.SetLen()
                    g.SetBD()
                Next
                UL.Width = U.列数 * U.单元格尺寸.Width * U.格倍 + U.组距
                ' Each PinYin row is one and a half cells tall, and 5 is added once for the whole
                ' panel.
                UL.Height = U.外行 * U.单元格尺寸.Height / 2 * 3 * U.格倍 + 5
            ' No rows are built here, but the control is still resized to the panel's current size
            ' below.
            Case "Json"
        End Select
        Me.Width = UL.Width
        Me.Height = UL.Height
    End Sub
    Public Sub SetAll()
        Li.ForEach(Sub(L)
                       ' Rows whose Id is at or beyond the current 外行, left over from an earlier
                       ' larger AddLen, are not refreshed.
                       If L.L.Id < U.外行 Then
                           L.L.特殊格 = 特殊格
                           L.L.可调 = U.可调 : L.L.锁定 = U.锁定 : L.L.页码 = U.页码
                           L.L.重复 = 模板.重复类型.循环
                           ' 文号 continues across pages: Id 2 on 页码 1 with 单页 10 and 起点 0 gives 12.
                           L.L.文号 = L.L.Id + U.页码 * U.单页 + U.起点
                           L.L.内容 = "我"
                           L.AddLen(False, "")
                           L.SetC("")
                       End If
                   End Sub)
        Py.ForEach(Sub(L)
                       If L.行.Id < U.外行 Then
                           L.行.特殊格 = 特殊格
                           L.行.元素 = U.元素 : L.行.列数 = U.列数 : L.行.行数 = U.外行 : L.行.尺寸 = New Size(U.单元格尺寸.Width * U.格倍, U.单元格尺寸.Height * U.格倍)
                           L.行.可调 = U.可调 : L.行.锁定 = U.锁定 : L.行.字体 = U.字体 : L.行.字样 = U.字样 : L.行.底格 = U.底格 : L.行.字号 = U.字号 * U.字倍
                           L.行.底格颜色 = U.底格颜色 : L.行.底格透明度 = U.底格透明度 : L.行.默认字色 = U.默认字色 : L.行.文字颜色 = U.文字颜色 : L.行.文字透明度 = U.文字透明度 : L.行.线框颜色 = U.线框颜色 : L.行.线框透明度 = U.线框透明度 : L.行.间距 = U.内间距
                           ' Uses the same slice as AddLen, so a refresh keeps the same items on
                           ' each row.
                           L.行.音画 = 替换.提取(U.音画, L.行.Id * U.内列 + U.起点 + 1, U.内列)
                           L.SetLen()
                       End If
                   End Sub)
    End Sub
    ''' <summary>
    ''' A page card read back (by its 编号) becomes the card of the row that shows it (U.起点 + the row's
    ''' Id), and the row is drawn again, as AddLen fills it.
    ''' </summary>
    Public Sub 行卡赋值(h As Card)
        Li.ForEach(Sub(L)
                       If U.起点 + L.L.Id = h.编号 Then
                           行卡(L, h.汉字, h.编号)
                           L.SetC("")
                       End If
                   End Sub)
    End Sub
    ''' <summary>Row g shows 汉字 as the page's card 编号: its cards are made from it and carry that 编号.</summary>
    Private Sub 行卡(g As Li_Pbox, 汉字 As String, 编号 As Long)
        g.L.内容 = 汉字
        g.L.内容转音画("UL_LI:::::::::行卡", 0, 2)
        For Each c In g.L.音画 : c.编号 = 编号 : Next
    End Sub
    Public Sub SetDige()
        Li.ForEach(Sub(L)
                       L.L.特殊格 = 特殊格
                       L.L.底格 = DLineS.FromData(U.底格.Name)
                       ' Only 元素 modulo 4 is compared with 内容类型; card rows redraw their 底格 for 字
                       ' content and redraw their content for any other kind.
                       If CType(U.元素, Integer) Mod 4 = 模板.内容类型.字 Then
                           L.SetDige()
                       Else
                           L.SetC("")
                       End If
                   End Sub)
        Py.ForEach(Sub(L)
                       L.行.特殊格 = 特殊格
                       L.行.底格 = DLineS.FromData(U.底格.Name)
                       ' PinYin rows redraw their 底格 for every kind except 格 and 控笔.
                       If CType(U.元素, Integer) Mod 4 <> 模板.内容类型.格 And CType(U.元素, Integer) Mod 4 <> 模板.内容类型.控笔 Then
                           L.SetDi()
                       End If
                   End Sub)
    End Sub
    ''' <summary>
    ''' Rows of both kinds report here; for 部分输入 the whole U is serialized into 内容.信息 before
    ''' forwarding, so the receiver gets this page's settings along with the command.
    ''' </summary>
    Private Sub 接收指令(事件 As 模板.单元事件, 内容 As 模板.事件内容)
        Select Case 事件
            Case 模板.单元事件.部分输入
                内容.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(U)
        End Select
        RaiseEvent 返回指令(事件, 内容)
    End Sub

    Public Sub 选择整列(列 As Integer)
        ' Only card rows take a column selection; PinYin rows are not selected here, although 取消多选
        ' clears both kinds.
        Li.ForEach(Sub(x) x.选择整列(列, False))
    End Sub
    Public Sub 取消多选()
        Li.ForEach(Sub(x) x.取消多选())
        Py.ForEach(Sub(x) x.取消多选())
    End Sub

End Class
