' Edits a list of points saved for each character card. SetNew fills the 384-pixel preview from 单元
' and loads the stored JSON list. Canvas clicks add points in a 1024-unit space, and 列表行 rows mark
' or delete them. 画点 turns 点库 into path data for 路径 and moves 当前起点 to the start of the open
' outline. 保存_Click writes the list back, hides the window and raises 返回指令; closing only hides the
' window, so SetNew must run before each edit.
Imports System.ComponentModel
Imports MoluControls
Imports RalnoLio
Imports RalnoLio.模板
Imports Newtonsoft.Json
Imports CyvoTo
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Public Class 区块设置器
    Inherits MoluControls.WindowBase


    Public Property 编号 As Long = 0
    Public Property 单元 As New RalnoLio.模板.单元
    ''' <summary>
    ''' Passed both to the preview and to the storage key, so changing it makes load and save use
    ''' different entries.
    ''' </summary>
    Private 字号 As Integer = 310

    Public Property 点库 As New List(Of Point)
    '矢量库
    Public Property 路径 As String = ""
    Public Event 返回指令(ByVal 指令 As 单元事件, ByVal 编号 As 事件内容)
    ''' <summary>
    ''' Start of the outline being drawn; a negative X means no outline is open, so the next click
    ''' begins a new one.
    ''' </summary>
    Private 当前起点 As New Point(-100, -100)

    Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    Private Sub 区块设置器_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Hide()
        ' Cancelling the close keeps the window and its state alive for the next SetNew.
        e.Cancel = True
    End Sub
    Public Sub SetNew()
        点库.Clear()
        With 文字区.M
            .底格 = New DLineS With {.Name = "回字4"}
            .字样 = 实心字样._03铁线
            .字号 = 字号
            .锁定 = 锁定状态.字号不可改变

            .字体 = 单元.字体
            .状态 = IIf(单元.状态 = 内容类型.手写, 单元.状态, 内容类型.嵌字)
            .尺寸 = New Size(384, 384)
            .卡片.图片 = 单元.卡片.图片
            .卡片.矢量 = 单元.卡片.矢量
            .卡片.汉字 = 单元.卡片.汉字
            .文字颜色 = 颜色.描红笔刷
            .文字透明 = 30
        End With
        文字区.SetCon("")
        文字区.SetSize(False)
        文字区.SetT()
        Try
            Dim dp As String
            ' Hand-copy units are keyed by card image through 手标 and all others by font through
            ' 字标; 保存_Click builds the same key.
            dp = 文件.区块.读取(IIf(单元.状态 = 内容类型.手本, 手标(单元.卡片.图片, 单元.卡片.汉字, 字号, 单元.状态), 字标(单元.字体, 单元.卡片.汉字, 字号, 单元.状态)))
            If dp <> "" Then
                点库 = JsonConvert.DeserializeObject(Of List(Of Point))(dp)
            Else
                点库.Clear()
            End If
        Catch ex As Exception
            点库.Clear()
        End Try

        重新加载()
    End Sub

    Private Sub Canvas_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' 获取鼠标点击的位置
        Dim clickPosition As Point = e.GetPosition(CType(sender, Canvas))
        Dim 起点 As Point
        起点 = New Point(CInt(clickPosition.X / 384 * 1024), CInt(clickPosition.Y / 384 * 1024))
        当前起点 = IIf(点库.Count <= 0, 起点, IIf(当前起点.X < 0, 起点, 当前起点))
        起点 = 数据.坐标.捕捉(当前起点, 起点, 20)
        ' A point equal to the last one is not added again, so repeated clicks on one spot add
        ' nothing.
        If 点库.Count <= 0 OrElse Not (起点 = 点库.Last) Then
            Dim 标记值 As String
            标记值 = "M " & 当前起点.X - 20 & " " & 当前起点.Y & " a20,20 45 1 1 0,0.1Z"
            标记.Data = Geometry.Parse(标记值)
            点库.Add(起点)
            Dim li = New 列表行
            AddHandler li.ReAct, AddressOf Li_ReAct
            li.Height = 32
            li.编号 = 点库.Count
            li.前值.前缀 = "X:"
            li.前值.数值 = 起点.X
            li.后值.前缀 = "Y:"
            li.后值.数值 = 起点.Y

            li.外框.BorderThickness = IIf(li.编号 = 1, New Thickness(1), New Thickness(1, 0, 1, 1))
            Sbox.Children.Add(li)
            画点()
        End If

    End Sub
    Private Sub 画点()
        Try
            ' F1 survives only for an empty list; the first point overwrites it.
            Dim pth As String = "F1"
            Dim tp As New Point
            If 点库.Count > 0 Then
                tp = 点库(0)
            Else
                tp = New Point(-100, -100)
            End If

            For i As Integer = 0 To 点库.Count - 1
                Dim pt As Point = 点库(i)
                If i = 0 Then
                    pth = "M" & tp.X & " " & tp.Y
                Else
                    ' Returning to the outline start closes that outline; the next point opens a
                    ' new one with M and the loop skips it. Example: A,B,C,A,D,E gives M A L B L C
                    ' Z M D L E Z.
                    If pt = tp Then
                        pth = pth & "Z"
                        ' If the closing point is the last one, tp keeps X = -1000, so 当前起点 marks
                        ' no open outline.
                        tp.X = -1000
                        If i < 点库.Count - 1 Then
                            tp = 点库(i + 1)
                            pth = pth & "M" & tp.X & " " & tp.Y
                        End If

                        i = i + 1
                    Else
                        pth = pth & "L" & pt.X & " " & pt.Y
                    End If

                End If
            Next
            当前起点 = tp
            If pth.Length <= 2 Then
                pth = ""
            Else
                pth = pth & "Z"
            End If
            If pth.Length <= 5 Then
                路径 = ""
            Else
                路径 = pth
            End If
            散点.Data = Geometry.Parse(pth)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    Private Sub Li_ReAct(命令 As String, id As Integer)
        Select Case 命令
            Case "标记"
                Dim tp As Point = 点库(id - 1)
                Dim 标记值 As String
                标记值 = "M " & tp.X - 20 & " " & tp.Y & " a20,20 45 1 1 0,0.1Z"
                标记.Data = Geometry.Parse(标记值)
            Case "未标"
                标记.Data = Geometry.Parse("")
            ' Rebuilding renumbers every row, so each id still matches its position in 点库 after a
            ' removal.
            Case "删除"
                点库.RemoveAt(id - 1)
                重新加载()
        End Select
    End Sub

    Private Sub 重新加载()
        Sbox.Children.Clear()
        Try
            For i As Integer = 0 To 点库.Count - 1
                Dim pt As New Point(点库(i).X, 点库(i).Y)
                Dim li = New 列表行
                AddHandler li.ReAct, AddressOf Li_ReAct
                li.Height = 32
                li.编号 = i + 1
                li.前值.前缀 = "X:"
                li.前值.数值 = pt.X
                li.后值.前缀 = "Y:"
                li.后值.数值 = pt.Y
                li.外框.BorderThickness = IIf(li.编号 = 1, New Thickness(1, 1, 1, 1), New Thickness(1, 0, 1, 1))
                Sbox.Children.Add(li)
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
        画点()
    End Sub

    Private Sub FBtn_Click(sender As Object, e As RoutedEventArgs)
        点库.Clear()
        重新加载()
    End Sub
    Private Sub 保存_Click(sender As Object, e As RoutedEventArgs)
        Dim dzs As String = IIf(单元.状态 = 内容类型.手本, 手标(单元.卡片.图片, 单元.卡片.汉字, 字号, 单元.状态), 字标(单元.字体, 单元.卡片.汉字, 字号, 单元.状态))
        Dim 串 = JsonConvert.SerializeObject(点库)
        文件.区块.写入(dzs, 串)

        Hide()
        Dim e1 As New 事件内容
        e1.编号 = 编号
        e1.信息 = JsonConvert.SerializeObject(单元)
        ' The listener gets this window's 编号 and the unit as JSON, with the command 清理控笔.
        RaiseEvent 返回指令(单元事件.清理控笔, e1)

    End Sub

    Private Sub Canvas_MouseMove(sender As Object, e As Input.MouseEventArgs)
        Dim 起点 As New Point(
            CInt(e.GetPosition(CType(sender, Canvas)).X / 384 * 1024),
            CInt(e.GetPosition(CType(sender, Canvas)).Y / 384 * 1024)
            )
        ' Distance in 1024-unit space, e.g. start (512, 256) and pointer (520, 262) give 10, so
        ' the marker is shown.
        Dim ds = Math.Sqrt((当前起点.X - 起点.X) * (当前起点.X - 起点.X) + (当前起点.Y - 起点.Y) * (当前起点.Y - 起点.Y))
        If ds < 20 Then
            Dim 标记值 As String
            标记值 = "M " & 当前起点.X - 20 & " " & 当前起点.Y & " a20,20 45 1 1 0,0.1Z"
            标记.Data = Geometry.Parse(标记值)
        Else
            标记.Data = Geometry.Parse("")
        End If


    End Sub

    Private Sub MeIsVisibleChanged(ByVal sender As System.Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Visibility = Windows.Visibility.Visible Then
            Topmost = True
        Else
            Topmost = False
        End If
    End Sub
End Class
