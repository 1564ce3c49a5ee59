Imports System.Windows
Imports System.Windows.Controls
Imports CyvoTo

''' <summary>
''' The head of a RowCp2 row, by Type: "PinYin" a band of L.列数 cells of B.尺寸 with the reading of the
''' row's character in the first; "PinHua" the reading cell followed by its stroke order (BS_Pbox over B);
''' "生字条" the label strip (生字条) of 字条, 总宽 wide.
''' </summary>
Public Class q
    Inherits UserControl

    Public Property Type As String = "PinHua"
    Public Property L As New 模板.行
    Public Property B As New 模板.笔顺
    Public Property 字条 As New 模板.生字条
    Public Property 总宽 As Double = 0
    Public Event 返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)

    Private ReadOnly 盒 As New StackPanel With {.Orientation = Orientation.Horizontal}
    Private ReadOnly 音格 As New List(Of DWB)
    Private ReadOnly 笔顺 As New BS_Pbox
    Private 条 As 生字条

    Public Sub New()
        Content = 盒
        AddHandler 笔顺.返回指令, AddressOf 接收指令
    End Sub

    Private Sub 接收指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        RaiseEvent 返回指令(指令, 内容)
    End Sub

    Public Sub setLen()
        盒.Children.Clear()
        音格.Clear()
        If Type = "生字条" Then
            条 = New 生字条 With {.字条 = 字条, .B = B}
            AddHandler 条.返回指令, AddressOf 接收指令
            If 总宽 > 0 Then 条.Width = 总宽
            盒.Children.Add(条)
            Return
        End If
        Dim n As Integer = If(Type = "PinYin", Math.Max(L.列数, 1), 1)
        For i As Integer = 0 To n - 1
            Dim W As New DWB With {.Width = B.尺寸.Width, .Height = B.尺寸.Height}
            W.M = New 模板.单元 With {.Id = i, .编号 = L.编号, .状态 = 模板.内容类型.拼音, .尺寸 = B.尺寸, .字号 = B.尺寸.Height * 0.6,
                .字样 = If(i = 0, 模板.实心字样.实心字, 模板.实心字样.空白字), .文字颜色 = L.文字颜色, .文字透明 = L.文字透明度,
                .线框颜色 = L.线框颜色, .线框透明 = L.线框透明度, .底格透明 = L.底格透明度,
                .边框 = New Thickness(If(i = 0, L.内框.Left, 0), L.内框.Top, L.内框.Right, L.内框.Bottom)}
            AddHandler W.返回指令, AddressOf 接收指令
            音格.Add(W)
            盒.Children.Add(W)
            W.设置全部()
        Next
        If Type <> "PinYin" Then
            笔顺.B = B
            盒.Children.Add(笔顺)
            笔顺.SetLen()
        End If
    End Sub

    ''' <summary>Shows the reading (and strokes) of c.</summary>
    Public Sub Card(c As Card, 提示 As String)
        If 条 IsNot Nothing AndAlso Type = "生字条" Then
            条.setCard(c)
            Return
        End If
        For Each W In 音格
            W.M.卡片 = c
            W.SetCon(提示)
        Next
        If Type <> "PinYin" Then 笔顺.SetPath(c)
    End Sub
End Class
