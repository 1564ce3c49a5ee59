Imports System.Windows
Imports System.Windows.Controls
Imports CyvoTo

''' <summary>
''' A page of practice rows: 行.外行 Li_Pbox rows of 行.内行 × 行.列数 cells, one character each. Row i
''' takes card 页码 × 外行 + i of CardLi (or of 行.音画 when CardLi is empty); 行距 separates the rows of a
''' group and 组距 the groups.
''' </summary>
Public Class CP4SP
    Inherits UserControl

    Public Property 行 As New 模板.行
    Public Property 版本 As 软件版本 = 0
    Public Property 已加载 As Boolean = False
    Public Property CardLi As New CardLI
    Public Event 返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)

    Protected ReadOnly 盒 As New StackPanel
    Protected ReadOnly 行组 As New List(Of Li_Pbox)

    Public Sub New()
        Content = 盒
    End Sub

    ''' <summary>A part put above row i (none here).</summary>
    Protected Overridable Sub 加头(i As Integer)
    End Sub

    ''' <summary>Shows card c in the head of row i (none here).</summary>
    Protected Overridable Sub 填头(i As Integer, c As Card)
    End Sub

    Public Sub SetLen()
        盒.Children.Clear()
        行组.Clear()
        For i As Integer = 0 To 行.外行 - 1
            加头(i)
            Dim R As New Li_Pbox With {.版本 = 版本, .L = 模板.新行(行, 0)}
            R.L.Id = i : R.L.行号 = i + 1 : R.L.行数 = Math.Max(行.内行, 1) : R.L.列数 = 行.列数
            R.L.首行 = True : R.L.重复 = 模板.重复类型.循环
            R.Margin = New Thickness(0, 行.行距, 0, 行.组距)
            AddHandler R.返回指令, AddressOf 接收指令
            行组.Add(R)
            盒.Children.Add(R)
            R.AddLen(False, "CP4SP")
        Next
        SetAll()
        已加载 = True
    End Sub

    Protected Function 卡(i As Integer) As Card
        Dim 位 As Integer = CInt(行.页码 * 行.外行 + i)
        Return If(CardLi.LI.Count > 0, 替换.提取(CardLi.LI, 位), 替换.提取(行.音画, 位))
    End Function

    ''' <summary>Refills every row for the current page.</summary>
    Public Sub SetAll()
        For i As Integer = 0 To 行组.Count - 1
            填(i)
        Next
    End Sub

    Private Sub 填(i As Integer)
        Dim c = 卡(i)
        填头(i, c)
        行组(i).L.音画 = New List(Of Card) From {c}
        行组(i).L.内容 = c.汉字
        行组(i).SetC("CP4SP")
    End Sub

    ''' <summary>After an edit at text position 位置 only the row showing it is refilled.</summary>
    Public Sub 新赋值(位置 As Integer)
        Dim i As Integer = CInt(位置 - 行.页码 * 行.外行)
        If i >= 0 AndAlso i < 行组.Count Then 填(i)
    End Sub

    Public Sub 特殊格设置()
        For Each R In 行组
            R.L.可调 = 行.可调 : R.L.锁定 = 行.锁定 : R.L.特殊格 = 行.特殊格
            R.SetC("特殊格设置")
        Next
    End Sub

    Public Sub 取消多选()
        行组.ForEach(Sub(x) x.取消多选())
    End Sub

    Protected Sub 接收指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        RaiseEvent 返回指令(指令, 内容)
    End Sub
End Class

''' <summary>
''' The card sheet: each practice row of CP4SP under a label strip (生字条 of 字条) showing the reading,
''' radical and strokes of its character.
''' </summary>
Public Class CP2SP
    Inherits CP4SP

    Public Property 字条 As New 模板.生字条
    Private ReadOnly 头组 As New List(Of 生字条)

    Protected Overrides Sub 加头(i As Integer)
        If i = 0 Then 头组.Clear()
        Dim H As New 生字条 With {.字条 = 字条}
        AddHandler H.返回指令, AddressOf 接收指令
        头组.Add(H)
        盒.Children.Add(H)
    End Sub

    Protected Overrides Sub 填头(i As Integer, c As Card)
        If i < 头组.Count Then 头组(i).setCard(c)
    End Sub
End Class
