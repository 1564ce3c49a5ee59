' Renders a horizontal strip of caption labels and value labels (pinyin, radical, stroke count,
' stroke order, structure, traditional form) for one character card. The order of the strip comes
' from 字条.内容: assigning 字条 runs 更新字条, which rebuilds TopBg from reused label fields. setCard fills
' the value labels from a Card, and SetHua passes the stroke data to the hosted BS_Pbox. SetBcolor
' paints the labels from 字条 colours and B's opacities. Double-clicks on the pinyin or radical
' labels raise 返回指令 with D serialized as JSON.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports Newtonsoft.Json
Imports CyvoTo
Imports RalnoLio.事件
Imports System.Windows.Markup

Public Class 生字条
    Private Li As New List(Of Pbox)
    Public Event ReHy(h As HanYin)
    Public Event ReAct(a As 模板.单元事件)
    Public Event 返回指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)
    ''' <summary>
    ''' 更新字条 derives label font sizes from 字号. With the default 18, pinyin gets 20 and radical,
    ''' stroke count and structure get 13. Set B before assigning 字条 so these sizes match.
    ''' </summary>
    Public Property B As 模板.笔顺 = New 模板.笔顺 With
            {.单字 = "好", .行数 = 0, .形态 = 模板.笔画形态.叠加, .例字 = False,
            .尺寸 = New Size(30, 30), .字号 = 18, .长度 = 22, .底格透明度 = 0, .线框透明度 = 0, .单元背景 = CyvoTo.颜色.微透笔刷}
    Public Property D As New 模板.单元
    Public Property 间距 As New Thickness(1)
    Private _字条 As New 模板.生字条
    ''' <summary>
    ''' Field initializers run before InitializeComponent, so FindResource must already resolve "圆角"
    ''' and "标题" from outside this control's XAML, or it throws. Ctr_PreviewMouseDoubleClick
    ''' dispatches on the names PINYIN0, BUSHOU0, PINYIN1 and BUSHOU1.
    ''' </summary>
    Private _拼音 As New Controls.Label With {.Style = FindResource("圆角"), .Name = "PINYIN0", .Content = "拼音", .Margin = New Thickness(5, 0, 10, 0)}
    Private _部首 As New Controls.Label With {.Style = FindResource("圆角"), .Name = "BUSHOU0", .Content = "部首", .Margin = New Thickness(10, 0, 10, 0)}
    Private _笔画 As New Controls.Label With {.Style = FindResource("圆角"), .Content = "笔画", .Margin = New Thickness(10, 0, 10, 0)}
    Private _笔顺 As New Controls.Label With {.Style = FindResource("圆角"), .Content = "笔顺", .Margin = New Thickness(10, 0, 10, 0)}
    Private _结构 As New Controls.Label With {.Style = FindResource("圆角"), .Content = "结构", .Margin = New Thickness(10, 0, 10, 0)}
    Private _繁体 As New Controls.Label With {.Style = FindResource("圆角"), .Content = "繁体", .Margin = New Thickness(10, 0, 10, 0)}
    ''' <summary>
    ''' The labels without an underscore hold values. Their fonts, sizes and margins are overwritten
    ''' by 更新字条 when their entry appears in 字条.内容.
    ''' </summary>
    Private 拼音 As New Controls.Label With {.Style = FindResource("标题"), .Name = "PINYIN1",
            .VerticalAlignment = VerticalAlignment.Center,
            .MinWidth = 50, .Foreground = CyvoTo.颜色.黑色笔刷, .FontFamily = 模板.字体库.雅黑, .FontSize = 24}
    Private 部首 As New Controls.Label With {.Style = FindResource("标题"), .Name = "BUSHOU1",
            .VerticalAlignment = VerticalAlignment.Center,
            .MinWidth = 20, .Foreground = CyvoTo.颜色.黑色笔刷, .FontFamily = 模板.字体库.雅黑, .FontSize = 16, .Margin = New Thickness(0, -2, 0, 0)}
    Private 笔画 As New Controls.Label With {.Style = FindResource("标题"),
            .VerticalAlignment = VerticalAlignment.Center,
            .MinWidth = 25, .Foreground = CyvoTo.颜色.黑色笔刷, .FontFamily = 模板.字体库.雅黑, .FontSize = 16, .Margin = New Thickness(0, -2, 0, 0)}
    Private 结构 As New Controls.Label With {.Style = FindResource("标题"),
            .VerticalAlignment = VerticalAlignment.Center,
            .MinWidth = 25, .Foreground = CyvoTo.颜色.黑色笔刷, .FontFamily = 模板.字体库.雅黑, .FontSize = 16, .Margin = New Thickness(0, -2, 0, 0)}
    Private 繁体 As New Controls.Label With {.Style = FindResource("标题"),
            .VerticalAlignment = VerticalAlignment.Center,
            .MinWidth = 25, .Foreground = CyvoTo.颜色.黑色笔刷, .FontFamily = 模板.字体库.楷体, .FontSize = 18, .Margin = New Thickness(0, -2, 0, 0)}
    Private 笔顺 As New StackPanel With {.Orientation = Orientation.Horizontal}
    Private Bsp As New BS_Pbox

    Public Sub New()
        ' 事件 hooks the mouse presses in its module constructor: run it now, so SetYu sees the first double-click.
        Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(GetType(事件).TypeHandle)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Keeps the card in D, so a later double-click can send its 编号 and JSON. An empty radical
    ''' shows two spaces so the label keeps some width. Otherwise 部 is appended: "女" becomes "女部".
    ''' </summary>
    Public Sub setCard(c As Card)
        D.卡片 = c
        B.编号 = c.编号
        Dim des As New MyDes
        拼音.Content = c.读音
        部首.Content = IIf(c.部首 = "", "  ", c.部首 & "部")
        结构.Content = c.结构
        繁体.Content = 数据.字典.繁体(c.汉字)
        ' Fills the stroke-count label and the stroke-order box from the card's 笔顺 data.
        SetHua(c)
        Dim dbc As New Dbconn
        dbc.更新部首(c)
    End Sub

    Private Sub SetHua(h As Card)
        Bsp.B = B
        Bsp.B.线框透明度 = 0
        Bsp.B.笔划 = h.笔顺
        笔画.Content = IIf(Bsp.B.笔划.笔画 = 0, "  ", Bsp.B.笔划.笔画 & " 画")
        ' SetLen and SetBD run after B and 笔划 are assigned, because they read them.
        Bsp.SetLen()
        Bsp.SetBD()
    End Sub

#Region "控件"

    ''' <summary>
    ''' Loaded can fire again each time the control re-enters the visual tree. Each
    ''' RemoveHandler/AddHandler pair below therefore keeps exactly one double-click subscription
    ''' per label. These pairs sit outside the Try, so they run even if a styling step throws; the
    ''' empty Catch swallows such a failure.
    ''' </summary>
    Private Sub 生字条_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Try
            拼音.FontFamily = 模板.字库.拼音
            Bsp.焦点 = False
            笔顺.Children.Add(Bsp)
            FenmetraControls.ControlAttachProperty.SetCornerRadius(_拼音, New CornerRadius(字条.倒角))
            FenmetraControls.ControlAttachProperty.SetCornerRadius(_部首, New CornerRadius(字条.倒角))
            FenmetraControls.ControlAttachProperty.SetCornerRadius(_笔画, New CornerRadius(字条.倒角))
            FenmetraControls.ControlAttachProperty.SetCornerRadius(_笔顺, New CornerRadius(字条.倒角))
            _拼音.FontFamily = 字条.字体
            _笔画.FontFamily = 字条.字体
            _笔顺.FontFamily = 字条.字体
            _部首.FontFamily = 字条.字体
            部首.FontFamily = 字条.字体
            笔画.FontFamily = 字条.字体
            TopBg.Margin = 间距
        Catch ex As Exception

        End Try
        RemoveHandler _拼音.PreviewMouseDoubleClick, AddressOf Ctr_PreviewMouseDoubleClick
        AddHandler _拼音.PreviewMouseDoubleClick, AddressOf Ctr_PreviewMouseDoubleClick
        RemoveHandler 拼音.PreviewMouseDoubleClick, AddressOf Ctr_PreviewMouseDoubleClick
        AddHandler 拼音.PreviewMouseDoubleClick, AddressOf Ctr_PreviewMouseDoubleClick
        RemoveHandler _部首.PreviewMouseDoubleClick, AddressOf Ctr_PreviewMouseDoubleClick
        AddHandler _部首.PreviewMouseDoubleClick, AddressOf Ctr_PreviewMouseDoubleClick
        RemoveHandler 部首.PreviewMouseDoubleClick, AddressOf Ctr_PreviewMouseDoubleClick
        AddHandler 部首.PreviewMouseDoubleClick, AddressOf Ctr_PreviewMouseDoubleClick
    End Sub

    Public Sub SetYu()
        ' Raises 拼音切换 only when 事件.鼠标() reports a double-click. The payload carries just B.Id,
        ' unlike the label handler, which sends serialized D.
        If 事件.鼠标() = 模板.鼠标动作.双击 Then RaiseEvent 返回指令(模板.单元事件.拼音切换, New 模板.事件内容(B.Id))
    End Sub

    ''' <summary>
    ''' By default the strip and caption brushes take v's colour at opacity 线框透明度/150; 75 gives 0.5.
    ''' A 背色 different from 可调笔刷 replaces both. The strip then gets 背透 × 底格透明度/100 and the captions
    ''' get 底格透明度/100: 背透 0.5 with 底格 80 gives 0.4 and 0.8. With B's defaults of 0, every background
    ''' is transparent.
    ''' </summary>
    Public Sub SetBcolor(v As SolidColorBrush, Optional 提示 As String = "")
        Dim B1 As SolidColorBrush = New SolidColorBrush With {.Color = v.Color, .Opacity = B.线框透明度 / 150}
        Dim B2 As SolidColorBrush = New SolidColorBrush With {.Color = v.Color, .Opacity = B.线框透明度 / 150}
        Dim WB As SolidColorBrush = New SolidColorBrush With {.Color = 颜色.中国.白, .Opacity = 1}
        If 字条.背色.Color <> 颜色.可调笔刷.Color Then
            B1 = New SolidColorBrush With {.Color = 字条.背色.Color, .Opacity = 字条.背透 * B.底格透明度 / 100}
            B2 = New SolidColorBrush With {.Color = 字条.背色.Color, .Opacity = B.底格透明度 / 100}
        End If
        ' Caption text is white unless 签色 differs from 可调笔刷.
        If 字条.签色.Color <> 颜色.可调笔刷.Color Then WB = New SolidColorBrush With {.Color = 字条.签色.Color, .Opacity = 1}

        TopBg.Background = B1
        _拼音.Background = B2
        _部首.Background = B2
        _笔顺.Background = B2
        _笔画.Background = B2
        _繁体.Background = B2
        _结构.Background = B2
        _拼音.Foreground = WB
        _部首.Foreground = WB
        _笔顺.Foreground = WB
        _笔画.Foreground = WB
        _繁体.Foreground = WB
        _结构.Foreground = WB

    End Sub

#End Region

    ''' <summary>
    ''' Only assignment rebuilds the strip. Changing 字条.内容 in place has no visible effect until 字条
    ''' is assigned again.
    ''' </summary>
    Public Property 字条 As 模板.生字条
        Get
            Return _字条
        End Get
        Set(value As 模板.生字条)
            _字条 = value
            更新字条()
        End Set
    End Property

    ''' <summary>
    ''' Clear first detaches the reused label fields, so they can be added again. An option listed
    ''' twice would add the same label twice, which WPF rejects with an exception, because an
    ''' element can have only one parent.
    ''' </summary>
    Private Sub 更新字条()
        TopBg.Children.Clear()
        ' An empty list is filled in place with four caption/value pairs, which also changes the
        ' caller's 生字条 object.
        If 字条.内容.Count <= 0 Then
            字条.内容.Add(模板.单元选项._拼音)
            字条.内容.Add(模板.单元选项.拼音)
            字条.内容.Add(模板.单元选项._部首)
            字条.内容.Add(模板.单元选项.部首)
            字条.内容.Add(模板.单元选项._笔数)
            字条.内容.Add(模板.单元选项.笔数)
            字条.内容.Add(模板.单元选项._笔划)
            字条.内容.Add(模板.单元选项.笔划)
        End If
        For i = 0 To 字条.内容.Count - 1
            Select Case 字条.内容(i)
                Case 模板.单元选项._拼音
                    FenmetraControls.ControlAttachProperty.SetCornerRadius(_拼音, New CornerRadius(字条.倒角))
                    _拼音.FontFamily = 字条.字体
                    TopBg.Children.Add(_拼音)
                Case 模板.单元选项._部首
                    FenmetraControls.ControlAttachProperty.SetCornerRadius(_部首, New CornerRadius(字条.倒角))
                    _部首.FontFamily = 字条.字体
                    TopBg.Children.Add(_部首)
                Case 模板.单元选项._笔数
                    FenmetraControls.ControlAttachProperty.SetCornerRadius(_笔画, New CornerRadius(字条.倒角))
                    _笔画.FontFamily = 字条.字体
                    笔画.Content = " "
                    TopBg.Children.Add(_笔画)
                Case 模板.单元选项._笔划
                    FenmetraControls.ControlAttachProperty.SetCornerRadius(_笔顺, New CornerRadius(字条.倒角))
                    _笔顺.FontFamily = 字条.字体
                    TopBg.Children.Add(_笔顺)
                Case 模板.单元选项._结构
                    FenmetraControls.ControlAttachProperty.SetCornerRadius(_结构, New CornerRadius(字条.倒角))
                    _结构.FontFamily = 字条.字体
                    TopBg.Children.Add(_结构)
                Case 模板.单元选项._繁体
                    FenmetraControls.ControlAttachProperty.SetCornerRadius(_繁体, New CornerRadius(字条.倒角))
                    _繁体.FontFamily = 字条.字体
                    TopBg.Children.Add(_繁体)
                Case 模板.单元选项.拼音
                    拼音.FontFamily = 模板.字库.拼音
                    拼音.FontSize = B.字号 + 2
                    拼音.Margin = New Thickness(字条.间距, 0, 字条.间距, 0)
                    TopBg.Children.Add(拼音)
                Case 模板.单元选项.部首
                    部首.FontFamily = 字条.字体
                    部首.FontSize = B.字号 - 5
                    部首.Margin = New Thickness(字条.间距, 0, 字条.间距, 0)
                    TopBg.Children.Add(部首)
                Case 模板.单元选项.笔数
                    笔画.FontFamily = 字条.字体
                    笔画.FontSize = B.字号 - 5
                    笔画.Margin = New Thickness(字条.间距, 0, 字条.间距, 0)
                    TopBg.Children.Add(笔画)
                Case 模板.单元选项.结构
                    结构.FontFamily = 字条.字体
                    结构.FontSize = B.字号 - 5
                    结构.Margin = New Thickness(字条.间距, 0, 字条.间距, 0)
                    TopBg.Children.Add(结构)
                Case 模板.单元选项.繁体
                    繁体.FontFamily = 模板.字体库.楷体
                    繁体.Margin = New Thickness(字条.间距, 0, 字条.间距, 0)
                    TopBg.Children.Add(繁体)
                Case 模板.单元选项.笔划
                    笔顺.Margin = New Thickness(字条.间距, 0, 字条.间距, 0)
                    ' A 笔宽 of 0 leaves the stroke-order panel at its automatic width.
                    If 字条.笔宽 <> 0 Then 笔顺.Width = 字条.笔宽
                    TopBg.Children.Add(笔顺)
            End Select
        Next
    End Sub

    Private Sub Ctr_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        ' Only labels are subscribed, so the cast holds. D.卡片 must have been set by setCard before
        ' a double-click, because its 编号 is read here.
        Dim lab As Controls.Label = CType(sender, Controls.Label)
        Dim n As New 模板.事件内容
        n.编号 = D.卡片.编号
        n.信息 = JsonConvert.SerializeObject(D)
        ' Caption and value labels raise the same command, so double-clicking either "拼音" or the
        ' pinyin itself selects pinyin.
        Select Case lab.Name
            Case "PINYIN0", "PINYIN1"
                RaiseEvent 返回指令(模板.单元事件.拼音选择, n)
            Case "BUSHOU0", "BUSHOU1"
                RaiseEvent 返回指令(模板.单元事件.部首选择, n)
        End Select
    End Sub

End Class
