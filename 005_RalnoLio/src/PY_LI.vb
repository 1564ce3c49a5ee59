Imports System.Windows
Imports System.Windows.Controls
Imports CyvoTo

''' <summary>
''' A row of pinyin cards (PY_Pbox), 行.列数 of them: card i shows 行.音画(i), or 卡.卡片 where the row
''' has no card of its own. Cards are styled from 行 (SetLen, SetBD); SetB, SetD and setCA take the
''' frame, grid and card of 卡, and SetDi the grid of 卡 when the row holds no cards (a one-character card).
''' </summary>
Public Class PY_LI
    Inherits UserControl

    Public Property 行 As New 模板.行
    Public Property 卡 As New 模板.字卡
    Public Property 版本 As 软件版本 = 0
    Public Property 右键 As New 右键
    Public Event 返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)

    Private ReadOnly 盒 As New WrapPanel
    Private ReadOnly 格 As New List(Of PY_Pbox)

    Public Sub New()
        Content = 盒
    End Sub

    Public Sub SetLen()
        Dim n As Integer = Math.Max(行.列数, 0)
        For i As Integer = 格.Count To n - 1
            Dim P As New PY_Pbox With {.版本 = 版本}
            AddHandler P.返回指令, AddressOf 接收指令
            格.Add(P)
            盒.Children.Add(P)
        Next
        For i As Integer = 0 To 格.Count - 1
            Dim P = 格(i)
            P.Visibility = If(i < n, Visibility.Visible, Visibility.Collapsed)
            If i >= n Then Continue For
            With P.卡
                .Id = i
                .编号 = New 数据.编号(行.页码, 行.组号, 行.行号, i).合成
                .卡片 = If(i < 行.音画.Count, 行.音画(i), 卡.卡片)
                .尺寸 = 行.尺寸
                .字号 = 行.字号 : .字体 = 行.字体 : .字样 = 行.字样
                .文字颜色 = 行.文字颜色 : .文字透明 = 行.文字透明度
                .底格 = 行.底格
                .边框 = If(行.间距 = 0 AndAlso i > 0, New Thickness(0, 1, 1, 1), New Thickness(1))
                .状态 = 行.元素
            End With
            P.Margin = New Thickness(行.间距 / 2, 0, 行.间距 / 2, 0)
            P.SetS()
            P.SetCon()
            P.SetT()
        Next
        Width = (行.尺寸.Width + 行.间距) * n
        Height = 行.尺寸.Height
    End Sub

    Private ReadOnly Property 显示格 As IEnumerable(Of PY_Pbox)
        Get
            Return 格.Take(Math.Max(行.列数, 0))
        End Get
    End Property

    Public Sub SetBD()
        For Each P In 显示格
            P.卡.线框颜色 = 行.线框颜色 : P.卡.线框透明 = 行.线框透明度
            P.卡.底格颜色 = 行.底格颜色 : P.卡.底格透明 = 行.底格透明度
            P.SetBD()
        Next
    End Sub

    Public Sub SetB()
        For Each P In 显示格
            P.卡.线框颜色 = 卡.线框颜色 : P.卡.线框透明 = 卡.线框透明
            P.SetB()
        Next
    End Sub

    Public Sub SetD()
        For Each P In 显示格
            P.卡.底格颜色 = 卡.底格颜色 : P.卡.底格透明 = 卡.底格透明
            P.SetD()
        Next
    End Sub

    Public Sub SetDi()
        For Each P In 显示格
            P.卡.底格 = If(行.音画.Count = 0, 卡.底格, 行.底格)
            P.SetBI()
        Next
    End Sub

    ''' <summary>The card of 卡 goes to every card that has none in the row.</summary>
    Public Sub setCA()
        For Each P In 显示格.Where(Function(x) x.卡.Id >= 行.音画.Count)
            P.卡.卡片 = 卡.卡片
            P.SetCon()
        Next
    End Sub

    Public Sub 取消多选()
        格.ForEach(Sub(x) x.取消多选())
    End Sub

    Private Sub 接收指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        RaiseEvent 返回指令(指令, 内容)
    End Sub
End Class

''' <summary>A pinyin card of a PY_ID_UL line, whose callers name its card K.</summary>
Public Class PY_ID_LI
    Inherits PY_Pbox

    Public Property K As 模板.字卡
        Get
            Return 卡
        End Get
        Set(value As 模板.字卡)
            卡 = value
        End Set
    End Property
End Class
