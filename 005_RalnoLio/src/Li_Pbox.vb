Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports CyvoTo
Imports Newtonsoft.Json

''' <summary>
''' A row box over L: 列数 × 行数 DWB cells in Mbox, laid out row by row; the cell at place p shows
''' character 格序(p) of the row, read in L.排列's order (row by row, or column by column for vertical
''' writing). Each cell's look and content come from 模板.特殊 for its 编号 (页/组/行/列 with 列 = 格序(p)).
''' Where 间距 is 0 neighbouring cells share a line: only the first column keeps its left line, and the
''' top line is kept only in the first inner row of a box flagged 首行, so a Li_Pbox directly below
''' another one closes the edge the upper one leaves open.
''' </summary>
Public Class Li_Pbox
    Inherits UserControl

    Public Property L As New 模板.行
    Public Property 版本 As 软件版本 = 0
    Public Property 右键 As New 右键
    Public Property 序号 As Integer = 0
    Public Property 从页 As Integer = 0
    Public Property 已加载 As Boolean = False
    ''' <summary>A placeholder row that holds no cells.</summary>
    Public Property 空值 As Boolean = False
    Public Event 返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
    ''' <summary>A host's own handler of a cell's double-click (AutoBox's); where none is set, 单元指令 raises the cell's command.</summary>
    Public Property 双击 As MouseButtonEventHandler

    ''' <summary>The box's number among its siblings: its row's Id.</summary>
    Public ReadOnly Property 编号 As Long
        Get
            Return L.Id
        End Get
    End Property

    Protected Friend Mbox As New UniformGrid
    Private ReadOnly 框 As New Border With {.Child = Mbox}

    Public Sub New()
        Content = 框
    End Sub

    ''' <summary>The outer frame around all cells, drawn in L.外框颜色.</summary>
    Public Property 界框 As Thickness
        Get
            Return 框.BorderThickness
        End Get
        Set(value As Thickness)
            框.BorderThickness = value
        End Set
    End Property

    Private ReadOnly Property 单元 As IEnumerable(Of DWB)
        Get
            Return Mbox.Children.OfType(Of DWB)()
        End Get
    End Property

    Private Function 单元编号(i As Integer) As Long
        Return New 数据.编号(L.页码, L.组号, L.行号, 格序(i)).合成
    End Function

    ''' <summary>The character index the cell at place p shows: p row by row, else column by column (from the right for 上下右左).</summary>
    Private Function 格序(p As Integer) As Integer
        Dim c = Math.Max(L.列数, 1), r = Math.Max(L.行数, 1)
        Select Case L.排列
            Case 模板.流式排列.上下左右 : Return (p Mod c) * r + p \ c
            Case 模板.流式排列.上下右左 : Return (c - 1 - p Mod c) * r + p \ c
            Case Else : Return p
        End Select
    End Function

    ''' <summary>
    ''' Makes exactly 列数 × 行数 cells (all anew when 重建), then styles, fills and sizes them.
    ''' </summary>
    Public Sub AddLen(Optional 重建 As Boolean = False, Optional 提示 As String = "")
        If 重建 Then Mbox.Children.Clear()
        Dim n As Integer = If(空值, 0, L.列数 * L.行数)
        Do While Mbox.Children.Count > n
            Mbox.Children.RemoveAt(Mbox.Children.Count - 1)
        Loop
        For i As Integer = Mbox.Children.Count To n - 1
            Dim W As New DWB
            AddHandler W.返回指令, AddressOf 接收指令
            AddHandler W.PreviewMouseDoubleClick, AddressOf 单元双击
            AddHandler W.PreviewMouseRightButtonUp, AddressOf 单元右键
            Mbox.Children.Add(W)
        Next
        Mbox.Columns = Math.Max(L.列数, 1)
        Mbox.Rows = Math.Max(L.行数, 1)
        Dim i2 As Integer = 0
        For Each W In 单元
            W.序号 = i2
            W.M = 模板.特殊(单元编号(i2), L, 提示)
            W.M.Id = i2
            W.M.边框 = 边框计算(i2)
            W.设置全部()
            i2 += 1
        Next
        SetS(False)
        框.BorderBrush = L.外框颜色
        已加载 = True
    End Sub

    ''' <summary>
    ''' A cell's double-click turned into the cell's command (DWB.获取事件), for every row box and for
    ''' AutoBox.DWB_PreviewMouseDoubleClick: 单元输入 edits the cell in place, 解析设置 raises the upgrade question where 版本 is
    ''' not 非机构版, 手写选择 carries the handwriting address, the others the cell's 文号; 信息 is the cell.
    ''' </summary>
    Friend Shared Sub 单元指令(sender As Object, 版本 As 软件版本, 返回 As Action(Of 模板.单元事件, 模板.事件内容))
        Dim sb As DWB = sender
        ' A row's own command stays; the generic one (整体输入) is named from the cell's content.
        If sb.M.事件 = 模板.单元事件.无 OrElse sb.M.事件 = 模板.单元事件.整体输入 Then sb.M.事件 = sb.获取事件()
        Dim con As New 模板.事件内容
        Select Case sb.M.事件
            Case 模板.单元事件.手写选择
                con.编号 = 替换.手写入址(sb.M.编号, sb.M.卡片.汉字, 0)
            Case 模板.单元事件.单元输入
                sb.单元输入()
                Return
            Case 模板.单元事件.解析设置
                con.编号 = sb.M.编号
                If 版本 <> 软件版本.非机构版 Then
                    返回(模板.单元事件.非机构版, New 模板.事件内容 With {.编号 = sb.M.编号, .信息 = "非专业版用户暂时无法进行字帖多样化个性设置" & vbCrLf & "是否需要现在升级到专业版权限？"})
                    Return
                End If
            Case Else
                con.编号 = sb.M.文号
        End Select
        con.信息 = JsonConvert.SerializeObject(sb.M)
        返回(sb.M.事件, con)
    End Sub

    Private Sub 单元双击(sender As Object, e As MouseButtonEventArgs)
        If 双击 IsNot Nothing Then 双击.Invoke(sender, e) Else 单元指令(sender, 版本, Sub(z, n) RaiseEvent 返回指令(z, n))
    End Sub

    ''' <summary>
    ''' A cell's right-click opens the row's menu (右键): the entries of 层级 0, each holding those whose 父名 names it.
    ''' An entry named as a 单元事件 (更多底格, 自制底格, 载入底格) raises that command for the cell, with the row
    ''' in 信息 as the grid picker reads it; an entry that names no command and holds none is left out.
    ''' </summary>
    Private Sub 单元右键(sender As Object, e As MouseButtonEventArgs)
        Dim sb As DWB = sender
        Dim 菜 As New ContextMenu
        For Each b In 右键.列表.Where(Function(x) x.层级 = 0)
            Dim m = 菜单项(b, sb)
            If m IsNot Nothing Then 菜.Items.Add(m)
        Next
        If 菜.Items.Count = 0 Then Return
        sb.ContextMenu = 菜
        菜.IsOpen = True
        e.Handled = True
    End Sub

    Private Function 菜单项(b As 右键.按钮, sb As DWB) As MenuItem
        Dim m As New MenuItem With {.Header = b.名称}
        For Each c In 右键.列表.Where(Function(x) x.层级 = b.层级 + 1 AndAlso x.父名 = b.名称)
            Dim s = 菜单项(c, sb)
            If s IsNot Nothing Then m.Items.Add(s)
        Next
        Dim 指令 As 模板.单元事件
        If b.点击 AndAlso [Enum].TryParse(b.名称, 指令) Then
            AddHandler m.Click, Sub() RaiseEvent 返回指令(指令, New 模板.事件内容 With {.编号 = sb.M.编号, .信息 = JsonConvert.SerializeObject(L)})
        ElseIf m.Items.Count = 0 Then
            Return Nothing
        End If
        Return m
    End Function

    Private Function 边框计算(i As Integer) As Thickness
        Dim k = L.内框
        If L.间距 <> 0 Then Return k
        Dim 首列 As Boolean = i Mod Math.Max(L.列数, 1) = 0 AndAlso L.首列
        Dim 首行 As Boolean = i < L.列数 AndAlso L.首行
        Return New Thickness(If(首列, k.Left, 0), If(首行, k.Top, 0), k.Right, k.Bottom)
    End Function

    ''' <summary>Refills every cell's content, font and size (and its special-cell settings) from L.</summary>
    Public Sub SetC(Optional 提示 As String = "")
        For Each W In 单元
            Dim S = 模板.特殊(单元编号(W.序号), L, 提示)
            W.M.卡片 = S.卡片
            W.M.字样 = S.字样
            W.M.字体 = S.字体
            W.M.字号 = S.字号
            W.M.状态 = S.状态
            W.M.事件 = S.事件
            W.M.锁定 = S.锁定
            W.SetCon(提示)
        Next
    End Sub

    ''' <summary>Text style: font, size, 字样, colour and opacity.</summary>
    Public Sub SetT(Optional 提示 As String = "")
        For Each W In 单元
            Dim S = 模板.特殊(单元编号(W.序号), L, 提示)
            W.M.字体 = S.字体
            W.M.字号 = S.字号
            W.M.字样 = S.字样
            W.M.文字颜色 = S.文字颜色
            W.M.文字透明 = S.文字透明
            W.SetT()
        Next
    End Sub

    ''' <summary>Frame and grid colours and opacities, then the frame and grid are redrawn.</summary>
    Public Sub SetBD(Optional 提示 As String = "")
        For Each W In 单元
            W.M.线框颜色 = L.线框颜色
            W.M.线框透明 = L.线框透明度
            W.M.底格颜色 = L.底格颜色
            W.M.底格透明 = L.底格透明度
            W.M.边框 = 边框计算(W.序号)
            W.SetBD()
        Next
        框.BorderBrush = L.外框颜色
    End Sub

    ''' <summary>The grid pattern of L (or of a special cell) is drawn anew.</summary>
    Public Sub SetDI()
        For Each W In 单元
            W.M.底格 = 模板.特殊(单元编号(W.序号), L).底格
            W.SetDi(True)
        Next
    End Sub

    Public Sub SetDige()
        SetDI()
    End Sub

    ''' <summary>Grid colour and opacity only.</summary>
    Public Sub SetD()
        For Each W In 单元
            W.M.底格颜色 = L.底格颜色
            W.M.底格透明 = L.底格透明度
            W.SetDcolor()
        Next
    End Sub

    ''' <summary>Frame colour and opacity only.</summary>
    Public Sub SetB()
        For Each W In 单元
            W.M.线框颜色 = L.线框颜色
            W.M.线框透明 = L.线框透明度
            W.SetBcolor()
        Next
    End Sub

    ''' <summary>Cell size from L.尺寸 with 间距/2 around each cell; the box takes the whole grid's size.</summary>
    Public Sub SetS(Optional 提示 As Boolean = False)
        For Each W In 单元
            W.M.尺寸 = L.尺寸
            W.Width = L.尺寸.Width
            W.Height = L.尺寸.Height
            W.Margin = New Thickness(L.间距 / 2)
        Next
        Width = (L.尺寸.Width + L.间距) * L.列数 + 框.BorderThickness.Left + 框.BorderThickness.Right
        Height = (L.尺寸.Height + L.间距) * L.行数 + 框.BorderThickness.Top + 框.BorderThickness.Bottom
    End Sub

    Public Sub SetWY()
        For Each W In 单元
            W.M.位移 = L.位移
            W.SetWY()
        Next
    End Sub

    ''' <summary>After the text changed at 位置 the cards are rebuilt and the cells from there on refilled.</summary>
    Public Sub 单元赋值(位置 As Object)
        L.内容转音画("单元赋值")
        For Each W In 单元.Where(Function(x) 格序(x.序号) >= CInt(位置))
            W.M.卡片 = L.卡片(格序(W.序号))
            W.SetCon()
        Next
    End Sub

    ''' <summary>A card read back (by its 编号) replaces that card of the row and every cell showing it.</summary>
    Public Sub 单元格赋值(h As Card)
        Dim 号 As Integer = h.编号
        If 号 >= 0 AndAlso 号 < L.音画.Count Then L.音画(号) = h
        For Each W In 单元.Where(Function(x) TypeOf x.M.卡片 Is HanYin AndAlso x.M.卡片.编号 = 号)
            W.M.卡片 = h
            W.SetCon()
        Next
    End Sub

    Public Sub 取消多选()
        For Each W In 单元
            W.取消多选()
        Next
    End Sub

    ''' <summary>Selects one column; 按编号 means 列 is a cell 编号 whose column is taken.</summary>
    Public Sub 选择整列(列 As Long, Optional 按编号 As Boolean = False)
        Dim c As Long = If(按编号, New 数据.编号(列).列, 列) Mod Math.Max(L.列数, 1)
        For Each W In 单元.Where(Function(x) x.序号 Mod L.列数 = c)
            W.状态选中()
        Next
    End Sub

    ''' <summary>Selects the inner row of the cell 编号, when it belongs to this row.</summary>
    Public Sub 选择整行(编号 As Long)
        Dim d As New 数据.编号(编号)
        If d.行 <> L.行号 Then Return
        For Each W In 单元.Where(Function(x) x.序号 \ L.列数 = d.列 \ L.列数)
            W.状态选中()
        Next
    End Sub

    Private Sub 接收指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        If 指令 = 模板.单元事件.取消多选 Then 内容.信息 = JsonConvert.SerializeObject(L)
        RaiseEvent 返回指令(指令, 内容)
    End Sub
End Class
