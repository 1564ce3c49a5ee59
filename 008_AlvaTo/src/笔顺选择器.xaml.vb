' Drives a stroke-order picker window that fills the Wbox panel with tiles for the current
' character and lets the user preview one and return it. Each activation calls GetZi, which clears
' the panel and adds three kinds of tile: a default tile from the database stroke lookup, one tile
' per numerically named PNG under Fonts\笔顺区\<character>, and an icon tile. Clicking the default
' tile loads the 例字 preview, which the range, radio buttons and Wop slider then edit.
' Double-clicking the preview raises 返回指令 with the preview's unit as JSON.
Imports CyvoTo 
Imports RalnoLio
Imports System.ComponentModel
Imports RalnoLio.模板
Imports Newtonsoft.Json
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class 笔顺选择器
    ''' <summary>
    ''' Caller's unit: its 卡片.汉字 selects the tiles, its 形态 seeds the default tile, and its 编号 is
    ''' stamped onto the returned preview.
    ''' </summary>
    Public Property M As New 单元
    Dim DB As New Dbconn
    Public Event 返回指令(ByVal 指令 As 单元事件, ByVal 编号 As 事件内容)
    ''' <summary>
    ''' Builds tile 0, the only tile given a click handler. If the lookup throws or yields Nothing,
    ''' the exception is traced and the tile is left out, but GetZi still goes on to add the file
    ''' tiles.
    ''' </summary>
    Private Sub 默认()
        Try
            Dim Str As String = M.卡片.汉字
            Dim C As Card = DB.GetLite("笔顺选择器>>>>>默认", Str, -1, 0, 2)
            Dim PB As New ED_DWB
            AddHandler PB.PreviewMouseLeftButtonUp, AddressOf PB_PreviewMouseLeftButtonUp
            With PB
                .操作 = DragZoom.移动
                .编号 = 0
                .M.编号 = 0
                .M.尺寸 = New Size(100, 100)
                .Margin = New Thickness(5)
                .Background = New SolidColorBrush(Color.FromRgb(255, 255, 255))
                .M.底格 = New DLineS With {.Name = "方格"}
                .M.边框 = New Thickness(1)
                .M.状态 = 模板.内容类型.半透
                .M.卡片.笔顺 = C.笔顺
                .M.卡片.笔顺.落笔 = 100
                .M.形态 = M.形态
                .SetCon()
                .SetSize()
                .SetBD()
                .Width = 100
                .Height = 100
            End With
            Wbox.Children.Add(PB)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub GetZi()
        Try
            Dim JF As New CyvoTo.Ford
            ' GetZi runs on every activation, so without this clear each activation would append
            ' another full set of tiles.
            Wbox.Children.Clear()
            默认()
            Dim 提取位置 As String
            Dim FInfo As List(Of IO.FileInfo)
            Dim Str As String
            ' With an empty character no folder is scanned, and only the default and icon tiles
            ' appear.
            If Me.M.卡片.汉字 <> "" Then
                提取位置 = AppDomain.CurrentDomain.BaseDirectory & "Fonts\笔顺区\" & Me.M.卡片.汉字
                JF.BulidMoreFord(提取位置)
                FInfo = JF.GetAllFF(提取位置, True)
                ' i numbers file tiles from 1 in GetAllFF order, while M.编号 keeps the file's
                ' number: 3.png and 7.png become tiles 1 and 2 with M.编号 3 and 7.
                Dim i As Integer = 1


                For Each f As IO.FileInfo In FInfo
                    Str = f.Extension.ToLower
                    If Str = ".png" AndAlso IsNumeric(f.Name.Replace(f.Extension, "")) Then
                        ' A PNG whose name is not a number is skipped, so later files and the
                        ' icon tile are still added.
                        Dim mm As Long = CLng(f.Name.Replace(f.Extension, ""))
                        Dim PB As New ED_DWB
                        With PB
                            .操作 = DragZoom.缩放
                            .编号 = i
                            .M.编号 = mm
                            .M.尺寸 = New Size(100, 100)
                            .Margin = New Thickness(5)
                            .Background = New SolidColorBrush(Color.FromRgb(255, 255, 255))
                            .M.底格 = New DLineS With {.Name = "方格"}
                            .M.边框 = New Thickness(1)
                            .M.状态 = 模板.内容类型.手写
                            .M.卡片.图片 = f.FullName
                            .M.卡片.解析.图像 = f.FullName
                            .SetCon()
                            .SetSize()
                            .SetBD()
                            .Width = 100
                            .Height = 100
                        End With
                        Wbox.Children.Add(PB)
                        i += 1
                    End If
                Next
            End If

            ' Icon tile, Id 10000, appended last; any mouse button release on it shows the fixed
            ' warning.
            Dim tB As New DWB
            AddHandler tB.PreviewMouseUp, AddressOf DWB_PreviewMouseLeftButtonUp
            With tB.M
                .Id = 10000
                .尺寸 = New Size(100, 100)
                .底格 = New DLineS With {.Name = "方格"}
                .字号 = 45
                .字体 = RalnoLio.模板.字体库.M图标
                .卡片.汉字 = CyvoTo.替换.图标输入("F055")
                .边框 = New Thickness(1)
            End With
            tB.Margin = New Thickness(5)
            tB.SetCon("")
            tB.SetSize(False)
            tB.SetBD()
            Wbox.Children.Add(tB)

        Catch ex As Exception
            ' A failure is only traced, so the panel keeps the tiles added before it.
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    Private Sub DWB_PreviewMouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        MoluControls.Msg.Warning("易字帖拥有笔顺拆解的专利技术,具有拆解任何文字及字体笔顺的能力,但因某些特殊原因该功能暂不对外开放,谢谢合作", 200, Nothing, 16)
    End Sub
    ''' <summary>
    ''' For a 12-stroke unit the range opens as 1–12. The preview is then locked, enlarged to
    ''' 384×384 with size 340, and Wop mirrors its opacity. The local M hides the window's M.
    ''' </summary>
    Private Sub PB_PreviewMouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        Dim M As 单元 = CType(sender, ED_DWB).M

        起落.Maximum = M.卡片.笔顺.笔画
        起落.EndValue = M.卡片.笔顺.笔画
        起落.StartValue = 1
        例字.焦点 = False
        例字.M = M
        例字.M.锁定 = 模板.锁定状态.已锁定
        例字.M.尺寸 = New Size(384, 384)
        例字.M.字号 = 340
        例字.SetCon("")
        例字.SetSize(False)
        Wop.Value = M.文字透明
    End Sub
    Private Sub 笔顺选择器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        AddHandler 例字.PreviewMouseDoubleClick, AddressOf DWB_PreviewMouseDoubleClick
    End Sub

    ''' <summary>
    ''' Keeps the window above others only while it is shown.
    ''' </summary>
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Visibility = Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub
    ''' <summary>
    ''' The window's 编号 replaces the tile's number (0 for the default tile) before serializing, so
    ''' the caller gets its own number back.
    ''' </summary>
    Private Sub DWB_PreviewMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        Dim CB As New 事件内容
        CB.编号 = M.编号
        例字.M.编号 = M.编号
        CB.信息 = JsonConvert.SerializeObject(例字.M)
        RaiseEvent 返回指令(模板.单元事件.控件_应用, CB)
    End Sub

    ''' <summary>
    ''' Cancelling and hiding keeps one instance alive; the next activation rebuilds the tiles.
    ''' </summary>
    Private Sub Me_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' Stores the range ends as 起笔 and 落笔 and redraws with SetCon only.
    ''' </summary>
    Private Sub 起落_ReValue(小 As Integer, 大 As Integer)
        例字.M.卡片.笔顺.起笔 = 小
        例字.M.卡片.笔顺.落笔 = 大
        例字.SetCon("")

    End Sub

    Private Sub 笔顺选择器_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        GetZi()
    End Sub
    ''' <summary>
    ''' Any unmatched label falls back to 默认; every click also resets the colour to 朱砂.
    ''' </summary>
    Private Sub RadioButton_Click(sender As Object, e As RoutedEventArgs)

        Dim rb As RadioButton = sender
        Dim Str As String = rb.Content
        Select Case Str
            Case "叠加"
                例字.M.形态 = 模板.笔画形态.叠加
            Case "空加"
                例字.M.形态 = 模板.笔画形态.空加
            Case "前加"
                例字.M.形态 = 模板.笔画形态.前加
            Case "追加"
                例字.M.形态 = 模板.笔画形态.追加
            Case "底加"
                例字.M.形态 = 模板.笔画形态.底加
            Case Else
                例字.M.形态 = 模板.笔画形态.默认
        End Select
        例字.M.文字颜色 = 颜色.笔刷(颜色.中国.朱砂)
        例字.SetCon("")
        例字.SetT()
    End Sub

    Private Sub Wop_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        例字.M.文字透明 = Wop.Value
        例字.SetCon("")
        例字.SetT()
    End Sub
End Class
