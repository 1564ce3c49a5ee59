' Shows a grid of stroke-practice tiles and reports what the user picks through 返回指令. On load it
' builds one tile per character in Li, one per file found under Fonts\控笔区\, and a final add
' button. The owner should set 信息 (a serialized 单元), 编号, 标记号 and 版本 before showing the window.
' Double-clicking a character tile returns 信息 with its character replaced. The add button either
' asks to upgrade or requests adding text. Closing only hides the window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Media
Imports System.Windows.Media.Effects
Imports CyvoTo
Imports FenmetraControls
Imports RalnoLio
Imports RalnoLio.模板
Imports Newtonsoft.Json
Imports CyvoTo.颜色
Public Class 控笔选择器
    Inherits WindowBase
    Public Event ReAct(s As String)
    Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)
    Private Sub 控笔选择器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Loads the first 82 entries (indices 0 to 81). Tile numbers below Li.Count are later used
        ' to index back into Li.
        For i = 0 To 81
            Li.Add(RalnoLio.模板.文字库.汉字(i))
        Next
        Dim fl As New Ford
        Dim path As String = AppDomain.CurrentDomain.BaseDirectory + "Fonts\控笔区\"
        fl.BulidMoreFord(path)
        Dim fils As List(Of FileInfo) = fl.GetAllFF(path, True)

        ' With 82 characters and 3 files, i runs from 0 to 84. Tiles 82 to 84 show fils(0) to
        ' fils(2).
        For i = 0 To Li.Count + fils.Count - 1
            Dim p As New DWB
            p.M.状态 = RalnoLio.模板.内容类型.控笔
            AddHandler p.PreviewMouseDoubleClick, AddressOf DWB_PreviewMouseDoubleClick
            AddHandler p.MouseEnter, AddressOf DWB_MouseEnter
            AddHandler p.MouseLeave, AddressOf DWB_MouseLeave
            ' The double-click handler uses this number as the index into Li.
            p.M.编号 = i
            p.可选 = False
            p.M.尺寸 = New Size(60, 60)
            p.Margin = New Thickness(5)
            p.Background = New SolidColorBrush(Color.FromRgb(255, 255, 255))
            ' i Mod Li.Count keeps the index inside Li, so file tiles also get a character name.
            ' For example, tile 83 takes Li(1).
            Pd.Name = Li(i Mod (Li.Count))
            p.Name = Pd.Name
            If i < Li.Count Then
                p.M.底格 = New RalnoLio.DLineS With {.Name = Li(i)}

            Else
                ' Switching the state makes the double-click handler treat this tile as an image,
                ' not a character.
                p.M.状态 = RalnoLio.模板.内容类型.文件
                p.M.卡片.图片 = fils(i - Li.Count).FullName
            End If
            p.M.边框 = New Thickness(1)
            p.SetSize(False)

            p.SetBD()
            WpBox.Children.Add(p)
        Next
        Dim Bt As New DWB
        ' The handler runs on mouse-up, so a single click on the add button is enough.
        AddHandler Bt.PreviewMouseUp, AddressOf 添_PreviewMouseDoubleClick
        With Bt.M
            .Id = 10000
            .尺寸 = New Size(60, 60)
            .底格 = New RalnoLio.DLineS With {.Name = "方格"}
            .字号 = 45
            .字体 = 模板.字体库.M图标
            .卡片.汉字 = CyvoTo.替换.图标输入("F055")
            .边框 = New Thickness(1)
        End With

        Bt.Margin = New Thickness(5)
        Bt.SetCon("")
        Bt.SetSize(False)
        Bt.SetBD()
        WpBox.Children.Add(Bt)
    End Sub
    Private Sub 控笔选择器_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        Hide()
        e.Cancel = True
    End Sub
    Dim Pd As New PathDige(New Size(80, 80))
    Public Property 版本 As 软件版本 = 0
    Public Property 对象 As 目标对象 = 0
    Public Property 事件 As 单元事件 = 单元事件.控笔选择
    Dim 字体 As FontFamily = 字库.单笔
    Property 内容 As String = ""
    Property 标记号 As Long = -1
    Property 编号 As Long = 1
    Property 信息 As String = ""
    Property 名称 As String = "一"
    Dim Li As New List(Of String)

    ''' <summary>
    ''' 控笔里的汉字直接选入即可
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub DWB_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)

        Dim m = DirectCast(sender, DWB).M
        ' File tiles only show a message. Character tiles return the edited unit. The window hides
        ' in both cases.
        Select Case m.状态
            Case RalnoLio.模板.内容类型.文件
                MsgBox("返回图片")
            Case RalnoLio.模板.内容类型.控笔
                名称 = Li(m.编号)
                ' The event carries 编号 together with the owner's 信息 JSON, in which 卡片.汉字 now holds
                ' the chosen character.
                RaiseEvent 返回指令(单元事件.图片内容, New RalnoLio.模板.事件内容(编号, 单元换字(名称)))
        End Select
        Hide()
    End Sub
    Private Function 单元换字(新 As String) As String
        ' Requires 信息 to contain a serialized 单元. The function deserializes it, swaps only the
        ' character, and re-serializes it.
        Dim u As RalnoLio.模板.单元 = JsonConvert.DeserializeObject(Of RalnoLio.模板.单元)(信息)
        u.卡片.汉字 = 新
        Return JsonConvert.SerializeObject(u)
    End Function

    ''' <summary>
    ''' On hover, a grey shadow with a blur radius of 5 and no offset outlines the tile. MouseLeave
    ''' replaces it with a zero-radius white shadow.
    ''' </summary>
    Private Sub DWB_MouseEnter(sender As Object, e As MouseEventArgs)
        Dim p As DWB = TryCast(sender, DWB)
        Dim dp As New DropShadowEffect()
        dp.Direction = 0
        dp.BlurRadius = 5
        dp.ShadowDepth = 0
        dp.Color = 颜色.中国.灰色
        p.Effect = dp

    End Sub
    Private Sub DWB_MouseLeave(sender As Object, e As MouseEventArgs)
        Dim p As DWB = TryCast(sender, DWB)
        Dim dp As New DropShadowEffect()
        dp.Direction = 0
        dp.BlurRadius = 0
        dp.ShadowDepth = 0
        dp.Color = 颜色.中国.白
        p.Effect = dp
    End Sub
    Private Sub 添_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        ' Only 专业版 gets past this check. Other versions raise 再次提示 with 标记号 and the upgrade
        ' prompt, then stop.
        If 版本 <> 软件版本.专业版 Then
            Dim 提示 As New 模板.事件内容
            提示.编号 = 标记号
            提示.信息 = "非专业版用户暂时无法使用控笔添加功能，谢谢配合" + Chr(13) + Chr(10) + "是否需要现在升级到专业版权限？"
            RaiseEvent 返回指令(单元事件.再次提示, 提示)
            Exit Sub
        End If
        ' The sender is the add button, so 内容 receives the icon text that was set on it during
        ' load.
        Dim p As DWB = TryCast(sender, DWB)

        内容 = p.M.卡片.汉字
        Hide()
        ' The window hides before the event is raised, so the owner handles the add request with
        ' the picker out of sight.
        RaiseEvent 返回指令(单元事件.添加文字, New 事件内容(标记号))
    End Sub

    ''' <summary>
    ''' Keeps the window above others only while it is shown.
    ''' </summary>
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Visibility = Visibility.Visible Then
            Topmost = True
        Else
            Topmost = False
        End If
    End Sub


End Class
