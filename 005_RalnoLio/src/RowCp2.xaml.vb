' Lays out and fills one composite row control made of a Head strip and three sub-rows, Body, Yin
' and Boot, all derived from the shared settings in L. SetLen sizes Head according to Sty,
' rebuilds each sub-row from L, computes the total height and then calls SetVal. SetVal loads the
' row data on a worker thread and hands the result to SetValSub on the UI thread. Commands raised
' by any child pass through 接收指令 to this control's own 返回指令 event, and NowH carries the current
' card's reading and sentence between the right-click, dialog and Head handlers.
Imports System.Windows.Input
Imports CyvoTo
Imports Newtonsoft.Json

Public Class RowCp2
    Property 版本 As 软件版本 = 0
    Property 公差 As Integer = 0
    Property Sty As String = ""
    Property 锁定 As String = "0"
    Property 可调 As String = "6,7"
    Property 字条 As New 模板.生字条
    Event ReHy(h As Card)
    Event 返回指令(指令 As 单元事件, 编号 As 事件内容)
    Delegate Sub RunHandler(数据 As String)
    ''' <summary>
    ''' L is initialised after 锁定 and 可调, so its 锁定 starts as "0" and 可调 as "6,7"; every sub-row's
    ''' settings are built from this object.
    ''' </summary>
    Property L As New 行() With {.锁定 = 锁定, .尺寸 = New Size(60, 60), .行数 = 1, .可调 = 可调, .重复 = 重复类型.循环, .文字透明度 = 50}
    Public Sub SetVal(Optional 提示 As String = "")
        Dim xM As New 操作记录 With {.操作 = "加载控件", .编号 = L.编号, .数据 = 提示}
        Dim qq As New 请求 With {.CZ = xM}
        AddHandler qq.数据执行, AddressOf QQ_数据执行
        ' The 加载控件 request runs on its own thread, so SetVal returns at once and the children are
        ' filled later in SetValSub.
        Dim t As New System.Threading.Thread(AddressOf qq.执行)
        t.Start()
    End Sub

    Private Sub QQ_数据执行(可以 As Boolean, 数据 As String, 目标 As 操作对象)
        If 可以 Then
            Dim Rn As New RunHandler(AddressOf SetValSub)
            ' Invoke is synchronous and runs SetValSub on the control's dispatcher thread, so the
            ' worker waits until the children are updated; when 可以 is False nothing changes.
            Me.Dispatcher.Invoke(Rn, 数据)
        End If
    End Sub
    ''' <summary>
    ''' 提示 here is the data returned by the request, not the hint given to SetVal, and it only
    ''' prefixes the SetC tags.
    ''' </summary>
    Private Sub SetValSub(提示 As String)
        Dim a As Card = L.首项()
        a.编号 = L.文号
        ' When the composite page/group/row number is listed in 特殊格, Head gets an empty Card
        ' instead of the row's first item.
        If 编号在特格(New 数据.编号(L.页码, L.组号, L.行号).合成, L.特殊格) Then
            Head.Card(New Card, "")
        Else
            Head.Card(a, "Head.Card")
        End If
        Body.L = 新行(L, 0)
        ' 首行 is True whenever 行距 is non-zero, e.g. 行距 5 gives True and 0 gives False.
        Body.L.首行 = Not L.行距 = 0
        Body.SetC(提示 & "Body.SetC>")
        Boot.L = 新行(L, 2)
        Boot.L.首行 = Not L.行距 = 0
        Boot.SetC(提示 & "Boot.SetC")
        ' Yin is refilled only for the TiaoZiCiZiZi style, although SetLen rebuilds its settings
        ' for every style.
        If Sty = NameOf(TiaoZiCiZiZi) Then
            Yin.L = 新行(L, 1)
            Yin.L.首行 = Not L.行距 = 0
            Yin.SetC(提示 & "Yin.SetC")
        End If

    End Sub
    Public Sub SetLen()
        Head.字条 = 字条
        Head.L.编号 = L.编号
        Head.B.编号 = L.编号
        Head.L.文字颜色 = L.文字颜色
        Head.L.内框 = L.内框
        Head.L.线框颜色 = L.线框颜色
        Head.L.线框透明度 = L.线框透明度
        Head.L.文字透明度 = L.文字透明度
        Head.L.底格透明度 = L.底格透明度
        Body.版本 = 版本
        Boot.版本 = 版本
        Yin.版本 = 版本
        ' The Yin_Shun styles give Head one row of half-height cells over L.列数 columns, while
        ' every other style doubles the column count.
        Select Case Sty
            Case NameOf(Yin_Shun), NameOf(Yin_Shun_2), NameOf(Yin_Shun_3)
                Head.Type = "PinYin"
                Head.L.行数 = 1
                Head.L.列数 = L.列数
                Head.B.尺寸 = New Size(L.尺寸.Width, L.尺寸.Height / 2)
                Head.setLen()
            Case NameOf(YinShun_Zi)
                Head.Type = "PinHua"
                Head.L.行数 = 2
                Head.L.列数 = L.列数 * 2
                Head.B.行数 = 1
                Head.B.列数 = L.列数 * 2
                Head.B.尺寸 = New Size(L.尺寸.Width / 2, L.尺寸.Height / 2)
                Head.setLen()
            Case NameOf(TiaoZiCiZiZi)
                Head.Type = "生字条"
                ' Example: 4 columns of width 60, 公差 0 and 间距 2 give 4*61 + 0 + 3*2 = 250.
                Head.总宽 = L.列数 * (L.尺寸.Width + 1) + 公差 + (L.列数 - 1) * L.间距
                Head.L.行数 = 1
                Head.L.列数 = L.列数 * 2
                Head.B = New 笔顺() With {.编号 = L.编号, .单字 = "好", .文字颜色 = 黑色笔刷, .行数 = 0, .形态 = L.形态, .例字 = False, .间距 = -1, .尺寸 = New Size(26, 26), .字号 = 24, .长度 = 22, .底格透明度 = 0, .线框透明度 = 0, .单元背景 = 微透笔刷}
                Head.B.形态 = 字条.笔样
                ' 首行 keeps its value when 行距 is 0 and becomes True otherwise; Head.B copies it on
                ' the next line.
                L.首行 = If(L.行距 = 0 And L.行距 = 0, L.首行, True)
                Head.B.首行 = L.首行
                Head.setLen()
                Head.Height = L.尺寸.Height / 2
                L.锁定 = IIf(锁定 = "", "0", 锁定)
                L.可调 = IIf(可调 = "", "6,7", 可调)
                Yin.Height = L.尺寸.Height * L.行数
            Case NameOf(TiaoZiCiYinZi)
                Head.Type = "生字条"
                ' Same example without the extra pixel per cell or 公差: 4*60 + 3*2 = 246.
                Head.总宽 = L.列数 * L.尺寸.Width + (L.列数 - 1) * L.间距
                Head.L.行数 = 2
                Head.L.列数 = L.列数 * 2
                Head.L.字号 = 18
                Head.B.尺寸 = New Size(L.尺寸.Width / 2, L.尺寸.Height / 2)
                ' Head.B becomes a new 笔顺 of 22 by 22 here, replacing the object whose size was
                ' set on the previous line.
                Head.B = New 笔顺() With {.编号 = L.编号, .单字 = "好", .行数 = 0, .形态 = L.形态, .例字 = False, .间距 = -1, .尺寸 = New Size(22, 22), .字号 = 12, .长度 = 22, .底格透明度 = 0, .线框透明度 = 0, .单元背景 = 微透笔刷}
                Head.setLen()
            Case Else
                Head.Type = "PinHua"
                Head.L.行数 = 2
                Head.L.列数 = L.列数 * 2
                Head.B.尺寸 = New Size(L.尺寸.Width / 2, L.尺寸.Height / 2)
        End Select
        Body.L = 新行(L, 0)
        Yin.L = 新行(L, 1)
        Yin.L.底格 = New DLineS() With {.Name = NameOf(DL_两线三_Ge)}
        If Sty = NameOf(TiaoZiCiYinZi) Then
            Yin.L.尺寸 = New Size(L.尺寸.Width, L.尺寸.Height / 2)
            Yin.Height = L.尺寸.Height / 2
        End If
        Boot.L = 新行(L, 2)
        Body.L.首行 = Not L.行距 = 0
        Yin.L.首行 = Not L.行距 = 0
        Boot.L.首行 = Not L.行距 = 0
        Body.Height = L.尺寸.Height * L.行数
        Boot.Height = L.尺寸.Height * L.行数
        ' 内行 decides which sub-rows count: Yin from 2, Boot from 3, plus one 行距 per inner row and
        ' 2 pixels. Example: Head 30, Body, Yin and Boot 60 each, 内行 3, 行距 5 give 30+60+60+60+15+2
        ' = 227.
        Me.Height = Head.Height + Body.Height + IIf(L.内行 >= 2, Yin.Height, 0) + IIf(L.内行 >= 3, Boot.Height, 0) + L.内行 * L.行距 + 2
        Body.Margin = New Thickness(0, L.行距, 0, 0)
        Boot.Margin = New Thickness(0, L.行距, 0, 0)
        Yin.Margin = New Thickness(0, L.行距, 0, 0)
        Body.AddLen(False, "BodySetLen")
        Boot.AddLen(False, "BootSetLen")
        Yin.AddLen(False, "YinSetLen")
        ' Visibility uses the same 内行 thresholds as the height sum, so a collapsed sub-row adds no
        ' height.
        Yin.Visibility = IIf(L.内行 >= 2, Visibility.Visible, Visibility.Collapsed)
        Boot.Visibility = IIf(L.内行 >= 3, Visibility.Visible, Visibility.Collapsed)
        ' Ending with SetVal means each layout change also reloads the row content.
        SetVal()
    End Sub
    Public Sub SetEli()

        ' Yin receives these settings only for TiaoZiCiZiZi, matching SetValSub.
        Body.L.可调 = L.可调
        Body.L.锁定 = L.锁定
        Body.L.特殊格 = L.特殊格
        Body.SetC()
        Boot.L.可调 = L.可调
        Boot.L.锁定 = L.锁定
        Boot.L.特殊格 = L.特殊格
        Boot.SetC()
        If Sty = NameOf(TiaoZiCiZiZi) Then
            Yin.L.可调 = L.可调
            Yin.L.锁定 = L.锁定
            Yin.L.特殊格 = L.特殊格
            Yin.SetC()
        End If
    End Sub
    ''' <summary>
    ''' NowH is the card shared by the handlers below: Head_ReHy sets its reading and Win_ReInput
    ''' its sentence.
    ''' </summary>
    Private NowH As New Card
    Private Sub Win_ReInput(s As String)
        NowH.造句 = s
        RaiseEvent ReHy(NowH)
        ' Each confirmed input appends another 标号 5 entry to L.附加; Body and Boot are then rebuilt
        ' from L so they show it.
        L.附加.Add(New 附加内容 With {.标号 = 5, .内容 = s})
        Body.L = 新行(L, 0)
        Body.L.首行 = IIf(L.行距 = 0, False, True)
        Body.SetC()
        Boot.L = 新行(L, 2)
        Boot.L.首行 = Not L.行距 = 0
        Boot.SetC()
    End Sub

    Private Sub Body_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)
        RaiseEvent 返回指令(单元事件.整体输入, New 事件内容(NowH.编号))
    End Sub

    Private Sub Body_ReBtn(a As 单元事件)
        Select Case a
            Case 单元事件.整体输入
                ' The dialog opens prefilled with the current sentence and reports the edited text
                ' back through Win_ReInput.
                Dim Win As New FenmetraControls.MessageBoxI
                AddHandler Win.ReInput, AddressOf Win_ReInput
                Win.Title = "输入组词"
                Win.Input = NowH.造句
                Win.ShowDialog()
        End Select
    End Sub

    Private Sub Head_ReHy(h As Card)
        NowH.读音 = h.读音
    End Sub

    Public Sub ModiXY(p As Point)
        ' The point becomes a left/top offset pushed to the three sub-rows; the parameterless
        ' overload only re-pushes the stored offset, and Head is not moved.
        L.位移 = New Thickness(p.X, p.Y, 0, 0)
        Body.L.位移 = L.位移
        Body.SetWY()
        Boot.L.位移 = L.位移
        Boot.SetWY()
        Yin.L.位移 = L.位移
        Yin.SetWY()
    End Sub
    Public Sub ModiXY()
        Body.L.位移 = L.位移
        Body.SetWY()
        Boot.L.位移 = L.位移
        Boot.SetWY()
        Yin.L.位移 = L.位移
        Yin.SetWY()
    End Sub

    Private Sub 接收指令(事件 As 单元事件, 内容 As 事件内容)
        '加载默认字体，取消模板的行数设置
        Dim 行设置 As 行
        ' Only for these four font events is the JSON row count replaced by L.内行 before
        ' forwarding; other events pass through unchanged.
        If 事件 = 单元事件.默认字体 Or 事件 = 单元事件.手写字体 Or 事件 = 单元事件.加载字体 Or 事件 = 单元事件.系统字体 Then
            行设置 = JsonConvert.DeserializeObject(Of 行)(内容.信息)
            行设置.行数 = L.内行
            内容.信息 = JsonConvert.SerializeObject(行设置)
        End If
        RaiseEvent 返回指令(事件, 内容)
    End Sub

    Private Sub RowCp2_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Routing every child's commands through 接收指令 lets font settings be adjusted before they
        ' reach this control's listeners.
        AddHandler Head.返回指令, AddressOf 接收指令
        AddHandler Body.返回指令, AddressOf 接收指令
        AddHandler Boot.返回指令, AddressOf 接收指令
        AddHandler Yin.返回指令, AddressOf 接收指令
    End Sub

    ''' <summary>
    ''' This helper and 选择整列 forward to Body, Boot and Yin only, never to Head.
    ''' </summary>
    Public Sub 取消多选()
        Body.取消多选()
        Boot.取消多选()
        Yin.取消多选()
    End Sub

    Public Sub 选择整列(列 As Integer)
        Body.选择整列(列, False)
        Boot.选择整列(列, False)
        Yin.选择整列(列, False)
    End Sub
End Class
