Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports CyvoTo

''' <summary>
''' A stroke-order box over B: DWB cells, row-major, where cell k draws B.单字 up to stroke 首笔 + k + 1
''' in the form B.形态 (DWB picks the strokes from 落笔). With 例字 the first cell holds the whole
''' character. 行数 above 0 fixes 行数 × 列数 cells and cells past the last stroke stay as blank places
''' (留白 占位) or are hidden; 行数 0 gives one row of as many cells as there are strokes, at most 长度.
''' </summary>
Public Class BS_Pbox
    Inherits UserControl

    Public Property B As New 模板.笔顺
    Public Property 版本 As 软件版本 = 0
    Public Property 可选 As Boolean = False
    Public Property 焦点 As Boolean = True
    Public Event 返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)

    Private ReadOnly Mbox As New UniformGrid

    Public Sub New()
        Content = Mbox
    End Sub

    Private ReadOnly Property 单元 As IEnumerable(Of DWB)
        Get
            Return Mbox.Children.OfType(Of DWB)()
        End Get
    End Property

    Private ReadOnly Property 笔数 As Integer
        Get
            Return If(B.笔划 Is Nothing, 0, B.笔划.笔画)
        End Get
    End Property

    ''' <summary>Makes the cells for the current strokes and draws them.</summary>
    Public Sub SetLen()
        Dim 例 As Integer = If(B.例字, 1, 0)
        Dim n As Integer
        If B.行数 > 0 Then
            n = B.行数 * Math.Max(B.列数, 1)
        Else
            n = Math.Max(笔数 - B.首笔, 0) + 例
            If B.长度 > 0 Then n = Math.Min(n, B.长度)
        End If
        Do While Mbox.Children.Count > n
            Mbox.Children.RemoveAt(Mbox.Children.Count - 1)
        Loop
        For i As Integer = Mbox.Children.Count To n - 1
            Dim W As New DWB
            AddHandler W.返回指令, AddressOf 接收指令
            Mbox.Children.Add(W)
        Next
        Mbox.Columns = If(B.行数 > 0, Math.Max(B.列数, 1), Math.Max(n, 1))
        Mbox.Rows = If(B.行数 > 0, B.行数, 1)
        Dim k As Integer = 0
        For Each W In 单元
            W.序号 = k
            W.可选 = 可选
            W.焦点 = 焦点
            W.M = New 模板.单元 With {.Id = k, .编号 = New 数据.编号(B.页码, B.组号, B.行号, k).合成,
                .尺寸 = B.尺寸, .字号 = B.字号, .字样 = B.字样, .底格 = B.底格, .形态 = B.形态, .叠加 = B.叠加, .留白 = B.留白,
                .状态 = 模板.内容类型.笔顺}
            W.Width = B.尺寸.Width : W.Height = B.尺寸.Height
            W.Margin = New Thickness(B.间距 / 2)
            k += 1
        Next
        Width = (B.尺寸.Width + B.间距) * Mbox.Columns
        Height = (B.尺寸.Height + B.间距) * Mbox.Rows
        SetCon()
        SetBD()
    End Sub

    ''' <summary>Gives each cell its stroke: 落笔 counts from 1 after the 例字 cell.</summary>
    Public Sub SetCon()
        Dim 例 As Integer = If(B.例字, 1, 0)
        For Each W In 单元
            Dim 笔 As New 笔顺库
            If B.笔划 IsNot Nothing Then 笔 = New 笔顺库 With {.全笔 = B.笔划.全笔, .笔画 = B.笔划.笔画, .列笔 = B.笔划.列笔}
            Dim 落 As Integer = B.首笔 + W.序号 + 1 - 例
            笔.起笔 = 1
            笔.落笔 = Math.Max(落, 1)
            W.M.卡片 = New Card With {.汉字 = B.单字, .笔顺 = 笔}
            If W.序号 < 例 Then
                W.M.形态 = 模板.笔画形态.例字
                If B.例字颜色 IsNot Nothing Then W.M.文字颜色 = B.例字颜色
            ElseIf 落 > 笔数 Then
                W.M.字样 = 模板.实心字样.空白字
                W.Visibility = If(B.留白 = 模板.留白状态.占位, Visibility.Visible, Visibility.Collapsed)
            Else
                If B.文字颜色 IsNot Nothing Then W.M.文字颜色 = B.文字颜色
                W.M.文字透明 = B.文字透明度
            End If
            W.M.位移 = B.位移
            W.SetCon()
            W.SetWY()
        Next
    End Sub

    ''' <summary>Frame and grid: only the first column keeps its left line when 间距 is 0, and the top line
    ''' is kept in the first row of a box flagged 首行.</summary>
    Public Sub SetBD()
        For Each W In 单元
            Dim 列 = Math.Max(Mbox.Columns, 1)
            Dim k = B.边框
            W.M.边框 = If(B.间距 > 0, k, New Thickness(If(W.序号 Mod 列 = 0 AndAlso B.首列, k.Left, 0), If(W.序号 < 列 AndAlso B.首行, k.Top, 0), k.Right, k.Bottom))
            If B.线框颜色 IsNot Nothing Then W.M.线框颜色 = B.线框颜色
            W.M.线框透明 = B.线框透明度
            If B.底格颜色 IsNot Nothing Then W.M.底格颜色 = B.底格颜色
            W.M.底格透明 = B.底格透明度
            W.SetBD()
        Next
    End Sub

    ''' <summary>Text style of the strokes from B.</summary>
    Public Sub SetT()
        For Each W In 单元
            W.M.字样 = B.字样
            W.M.字号 = B.字号
            If B.文字颜色 IsNot Nothing Then W.M.文字颜色 = B.文字颜色
            W.M.文字透明 = B.文字透明度
            W.SetT()
        Next
    End Sub

    ''' <summary>Grid colour and opacity only.</summary>
    Public Sub SetD()
        For Each W In 单元
            If B.底格颜色 IsNot Nothing Then W.M.底格颜色 = B.底格颜色
            W.M.底格透明 = B.底格透明度
            W.SetDcolor()
        Next
    End Sub

    ''' <summary>Frame colour and opacity only.</summary>
    Public Sub SetB()
        For Each W In 单元
            If B.线框颜色 IsNot Nothing Then W.M.线框颜色 = B.线框颜色
            W.M.线框透明 = B.线框透明度
            W.SetBcolor()
        Next
    End Sub

    Public Sub SetDI()
        SetDige()
    End Sub

    Public Sub SetDige()
        For Each W In 单元
            W.M.底格 = B.底格
            W.SetDi(True)
        Next
    End Sub

    ''' <summary>Applies B.特殊格 to the cells they name.</summary>
    Public Sub SetEli(Optional 打印 As Boolean = False)
        If B.特殊格 Is Nothing Then Return
        For Each W In 单元
            Dim 号 = W.M.编号
            Dim T = B.特殊格.Find(Function(x) x.编号 = 号)
            If T IsNot Nothing Then
                模板.特格取值(模板.特格转单元(T), W)
                W.设置全部()
            End If
        Next
    End Sub

    ''' <summary>Takes the character and strokes of a card read back, and redraws.</summary>
    Public Sub Db_ReHy(h As Card)
        SetPath(h)
    End Sub

    Public Sub SetPath(c As Card)
        B.单字 = c.汉字
        B.笔划 = c.笔顺
        SetLen()
    End Sub

    Public Sub 取消多选()
        For Each W In 单元
            W.取消多选()
        Next
    End Sub

    Private Sub 接收指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        RaiseEvent 返回指令(指令, 内容)
    End Sub
End Class
