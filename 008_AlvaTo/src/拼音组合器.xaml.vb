' Lets the user compose a reading for the card in 单元 by clicking buttons in three radio groups,
' preview it in 预览 and write it back to 单元.卡片.读音. Loaded builds the buttons once. Activated and
' 获取当前 re-sync the checked buttons from the card's current 读音, and each click rebuilds the string
' from the parts held in 全拼. Typing in 输入 loads a card through Dbconn and lists its 音库 entries in
' Main; picking one of them sets 读音 and re-syncs. Closing only hides the window, and 确定 serializes
' 单元 to JSON and raises 返回指令 with a command chosen by 作用.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports CyvoTo
Imports CyvoTo.数据
Imports MoluControls
Imports RalnoLio
Imports RalnoLio.模板
Imports Newtonsoft.Json

Public Class 拼音组合器
    Inherits WindowBase
    Public Property 序号 As Integer = 0
    ''' <summary>
    ''' Sent as the payload's 编号 only when 作用 is 更新卡片; otherwise the payload carries 单元.编号.
    ''' </summary>
    Public Property 编号 As Long = -1
    Public Property 单元 As New 单元
    Public Property 全拼 As New 拼音.组合
    Public Property 类型 As 内容类型 = 内容类型.拼音
    Public Enum 事件类型
        更新单元
        更新卡片
    End Enum
    ''' <summary>
    ''' Selects which 单元事件 value 确定_Click raises and which 编号 goes into the payload.
    ''' </summary>
    Public Property 作用 As 事件类型 = 事件类型.更新单元
    Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)
    ''' <summary>
    ''' These lists keep the buttons so 获取当前 can match them against 全拼; in DLi the list index equals
    ''' the 声调 value.
    ''' </summary>
    Private SLi As New List(Of RadioButton)
    Private YLi As New List(Of RadioButton)
    Private DLi As New List(Of RadioButton)
    Private Sub 拼音组合器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        For Each i In 拼音.声部(" ")
            Dim r As New RadioButton
            AddHandler r.Click, AddressOf RadioButton_Click
            r.GroupName = "声母"
            r.Style = TryCast(r.FindResource("PinyinRadioButton"), Style)
            ' Content is trimmed so it can later equal 全拼.声母 exactly in 获取当前.
            r.Content = i.Trim
            r.Margin = New Thickness(2)
            r.Padding = New Thickness(0)
            r.Width = 60
            r.Height = 30
            r.FontSize = 20
            SLi.Add(r)
            shengbu.Children.Add(r)
        Next
        For Each i In 拼音.韵部(" ")
            Dim r As New RadioButton
            AddHandler r.Click, AddressOf RadioButton_Click
            r.GroupName = "韵母"
            r.Style = TryCast(r.FindResource("PinyinRadioButton"), Style)
            r.Content = i.Trim
            r.FontFamily = 字库.拼音
            r.Margin = New Thickness(2)
            r.Padding = New Thickness(0)
            r.Width = 52.5
            r.Height = 30
            r.FontSize = 20
            YLi.Add(r)
            yunbu.Children.Add(r)
        Next
        ' D0 to D4 are added in this order because 获取当前 indexes DLi directly by 声调, so D3 means 声调
        ' = 3.
        DLi.Add(D0)
        DLi.Add(D1)
        DLi.Add(D2)
        DLi.Add(D3)
        DLi.Add(D4)
        ' The preview is configured before 获取当前 runs, because that method writes into 预览.M.卡片.
        Me.预览.M.底格 = New DLineS With {.Name = "两线三格"}
        Me.预览.M.尺寸 = New Size(240, 100)
        Me.预览.M.状态 = 内容类型.拼音
        Me.预览.M.字体 = 字库.拼音
        Me.预览.M.字号 = 68
        Me.预览.Margin = New Thickness(5)
        Me.预览.SetCon("")
        Me.预览.SetSize(False)
        Me.预览.SetBD()
        Me.获取当前()
    End Sub
    Public Sub 获取当前()
        Dim 读音 As String = 单元.卡片.读音
        Me.预览.M.卡片.读音 = 读音
        Me.预览.SetCon("")
        Me.全拼 = 拼音.新提取(读音)
        Me.全拼.编号 = Me.单元.编号
        For Each i In Me.SLi
            ' Only the matching button is checked; every other button is cleared. Any
            ' error from comparing content is swallowed.
            Try
                If i.Content = Me.全拼.声母 Then
                    i.IsChecked = True
                Else
                    i.IsChecked = False
                End If
            Catch ex As Exception
            End Try
        Next
        For Each i In Me.YLi
            Try
                If i.Content = Me.全拼.韵母 Then
                    i.IsChecked = True
                Else
                    i.IsChecked = False
                End If
            Catch ex As Exception
            End Try
        Next
        ' All tone buttons are cleared first, so a 声调 outside 0 to 4 throws below and leaves none
        ' checked.
        For Each d In Me.DLi
            d.IsChecked = False
        Next
        Try
            Me.DLi(Me.全拼.声调).IsChecked = True
        Catch ex As Exception
        End Try
    End Sub
    Private Sub 拼音组合器_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Cancelling the close and hiding instead keeps this instance and the buttons built in
        ' Loaded for the next show.
        Me.Hide()
        e.Cancel = True
    End Sub
    Private Sub RadioButton_Click(sender As Object, e As RoutedEventArgs)
        Dim r = TryCast(sender, RadioButton)
        Dim v As String = r.Content.trim
        Select Case r.GroupName
            Case "声母"
                全拼.声母 = v
            Case "韵母"
                全拼.韵母 = v
            Case "声调"
                全拼.声调 = IIf(v = "轻声", 0, IIf(v = "一声", 1, IIf(v = "二声", 2, IIf(v = "三声", 3, IIf(v = "四声", 4, 0)))))
        End Select
        ' Only the 韵母 is combined with the tone through 韵调; the 声母 is prefixed unchanged. The
        ' result goes to 全拼, the card and the preview alike.
        Dim p As String = 全拼.声母 & 拼音.韵调(全拼.韵母, 全拼.声调)
        全拼.全拼 = p
        单元.卡片.读音 = p
        Me.预览.M.卡片.读音 = p
        Me.预览.SetCon("")
    End Sub
    Private Sub 拼音组合器_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Setting the text raises 输入_TextChanged when it changes, which rebuilds the candidate
        ' list before the buttons are re-synced.
        Me.输入.Text = 单元.卡片.汉字
        Me.获取当前()
    End Sub
    Private Sub 确定_Click(sender As Object, e As RoutedEventArgs)
        Dim 事件内容 As New 事件内容
        事件内容.编号 = 单元.编号
        事件内容.序号 = 序号
        ' The page, group, row and column decoded from 单元.编号 are stored on 单元 before
        ' serialization, so the JSON carries them.
        Dim ff As New 编号()
        ff.分解(单元.编号)
        单元.页码 = ff.页
        单元.组号 = ff.组
        单元.行号 = ff.行
        单元.列号 = ff.列
        事件内容.信息 = JsonConvert.SerializeObject(单元)
        ' The window is hidden before the event is raised, so handlers run with it already hidden.
        Me.Hide()
        Select Case Me.作用
            Case 事件类型.更新单元
                RaiseEvent 返回指令(单元事件.解析, 事件内容)
            Case 事件类型.更新卡片
                事件内容.编号 = Me.编号
                RaiseEvent 返回指令(单元事件.拼音, 事件内容)
        End Select
    End Sub
    Private Sub 取消_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
    End Sub
    Public Event ReCard(c As Card)
    Public Sub SetCard()
        ' The list is rebuilt from 音库 on each call; only the entry equal to the current 读音 starts
        ' checked.
        Main.Children.Clear()
        For i As Integer = 0 To 单元.卡片.音库.Count - 1
            Dim t As New RadioButton
            AddHandler t.Click, AddressOf 汉字选音_Click
            t.FontFamily = 字库.拼音
            t.Width = 100
            t.Height = 50
            t.FontSize = 32
            t.Margin = New Thickness(5)
            t.Content = 单元.卡片.音库.Item(i)
            If t.Content = 单元.卡片.读音 Then
                t.IsChecked = True
            End If
            t.Style = TryCast(t.FindResource("PinyinRadioButton"), Style)
            Main.Children.Add(t)
        Next
    End Sub
    Private Sub 汉字选音_Click(sender As Object, e As RoutedEventArgs)
        Dim r As String = TryCast(sender, RadioButton).Content.ToString
        单元.卡片.读音 = r
        获取当前()
    End Sub
    Private Sub 输入_TextChanged(sender As Object, e As TextChangedEventArgs)
        Main.Children.Clear()
        ' A blank extraction leaves Main empty and skips the lookup.
        Dim v As String = 替换.提取(Me.输入.Text.Trim, 1, 1).Trim
        If v = "" Then
        Else
            Dim c = New Dbconn().GetLite("拼音组合器::::::::输入_TextChanged", v, 单元.卡片.编号, 0, 2)
            ' The looked-up card replaces the current one only when the text is a different 汉字 and
            ' the lookup returned a card. Either way, 汉字 is set to the typed value.
            If v <> 单元.卡片.汉字 AndAlso c IsNot Nothing Then
                单元.卡片 = c
            End If
            单元.卡片.汉字 = v
            SetCard()
        End If
    End Sub
    Private Sub 录入_Click(sender As Object, e As RoutedEventArgs)
        单元.卡片.增拼音(单元.卡片.读音)
        Dim db As New Dbconn
        db.更新拼音(单元.卡片)
    End Sub
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Me.Visibility = Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub
End Class
