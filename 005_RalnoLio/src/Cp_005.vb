Imports System.Windows
Imports System.Windows.Controls
Imports CyvoTo
Imports Newtonsoft.Json

''' <summary>
''' A row of character cards (识字卡), one for each card of 行 (its 内容 turned into cards when it has
''' none), 行.尺寸 each and 行.间距 apart. Every card copies the template 卡: the parts in 组合, the
''' note font and place, the lock; its 字号 is 卡's when set apart from the default, else 行's.
''' </summary>
Public Class Cp_005
    Inherits UserControl

    Public Property 行 As New 模板.行
    Public Property 卡 As New 模板.字卡
    Public Event 返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)

    Private ReadOnly 盒 As New StackPanel With {.Orientation = Orientation.Horizontal}
    Private ReadOnly 卡组 As New List(Of 识字卡)

    Public Sub New()
        Content = 盒
    End Sub

    Public Sub SetLen()
        If 行.音画.Count = 0 Then 行.内容转音画("Cp_005")
        盒.Children.Clear()
        卡组.Clear()
        Dim 字号 As Double = If(卡.字号 <> New 模板.字卡().字号, 卡.字号, 行.字号)
        For i As Integer = 0 To 行.音画.Count - 1
            Dim K As New 识字卡
            K.卡 = JsonConvert.DeserializeObject(Of 模板.字卡)(JsonConvert.SerializeObject(卡))
            K.卡.Id = i
            K.卡.编号 = New 数据.编号(行.页码, 行.组号, 行.行号, i).合成
            K.卡.卡片 = 行.音画(i)
            K.卡.尺寸 = 行.尺寸
            K.卡.字号 = 字号
            K.卡.底格 = 行.底格
            K.Margin = New Thickness(行.间距 / 2, 0, 行.间距 / 2, 0)
            AddHandler K.返回指令, AddressOf 接收指令
            卡组.Add(K)
            盒.Children.Add(K)
            K.SetS()
            K.SetAll()
        Next
        Height = 行.尺寸.Height
    End Sub

    Public Sub 取消多选()
        卡组.ForEach(Sub(x) x.取消多选())
    End Sub

    Private Sub 接收指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        RaiseEvent 返回指令(指令, 内容)
    End Sub
End Class
