' A WPF list row that stands for one page element (a logo, a picture, a text label or a drawn
' shape) and shows a type glyph, a caption, a visibility toggle and a delete button. Setting 类型
' calls 赋值, which fills the glyph and caption from Logo, 图片 or T, so those objects should be
' assigned first. User actions change only the row's own flags and visuals. The page itself is
' left to listeners, which receive ReElogo, or 返回指令 and 控件操作 with 编号 and the object serialized to
' JSON. 当前 and the hover handlers share MainBg's background, and 解析 selects what a left click
' does.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports Newtonsoft.Json
Imports Template
Imports CyvoTo
Imports MoluControls
Imports RalnoLio.模板

Public Class SignLi

#Region "成员"
    Public Property 版本 As 软件版本 = 软件版本.内测版
    Public Property 动作 As 鼠标动作 = 鼠标动作.双击打开
    Public Property 指令 As 单元事件 = 单元事件.左键单击
    Public Property 总页 As Integer = 1
    Public Property Logo As New RalnoLio.Elogo
    Public Property T As New RalnoLio.Label With {.FontSize = 45}
    Public Property 图片 As New RalnoLio.模板.图片
    Public Property 编号 As Long = 0
    Public Property 控件 As New RalnoLio.模板.控件
    Public Property 解析 As Boolean = False
    Private _当前 As Boolean = False
    ''' <summary>
    ''' The setter repaints MainBg right away, using 选色 when True and 底色 otherwise;
    ''' MainBg_MouseLeave reapplies the same rule after the hover colour.
    ''' </summary>
    Public Property 当前 As Boolean
        Get
            Return _当前
        End Get
        Set(value As Boolean)
            _当前 = value
            MainBg.Background = IIf(value, 颜色.笔刷(选色), 颜色.笔刷(底色))
        End Set
    End Property
    ''' <summary>
    ''' These colours are read only when 当前 is set or the mouse leaves, so changing them does not
    ''' repaint the row by itself.
    ''' </summary>
    Public Property 底色 As Color = 颜色.中国.乌黑
    Public Property 选色 As Color = 颜色.中国.墨色

    ''' <summary>
    ''' Raised with "E" and the Logo object after a logo row's visibility or image changes.
    ''' </summary>
    Public Event ReElogo(a As String, e As RalnoLio.Elogo)

    ''' <summary>
    ''' Carries a command plus an 事件内容 whose 信息 is the JSON of T or 图片, so listeners get a snapshot
    ''' rather than the live object.
    ''' </summary>
    Public Event 返回指令(指令 As 单元事件, 编号 As RalnoLio.模板.事件内容)
    Public Event 控件操作(指令 As 操作类型, 控件 As RalnoLio.模板.控件)
    Public Delegate Sub ShowHandler()

    Private _类型 As 类别 = 类别.图标
    ''' <summary>
    ''' The setter calls 赋值 at once, so the caption reflects whatever Logo, 图片 or T hold at that
    ''' moment.
    ''' </summary>
    Public Property 类型 As 类别
        Get
            Return _类型
        End Get
        Set(value As 类别)
            _类型 = value
            赋值()
        End Set
    End Property
#End Region
#Region "赋值"
    ''' <summary>
    ''' Picks a glyph code and caption per category; 空置 and 笔势 have no case and leave the current
    ''' text unchanged. Any exception is written to Trace and swallowed, leaving the earlier text in
    ''' place.
    ''' </summary>
    Public Sub 赋值()
        Try
            Select Case 类型
                Case 类别.图片
                    TypeIco.Text = RalnoLio.Ico.Font("E63D")
                    ' The caption is the file name taken from the image path after the ">>>::"
                    ' marker is replaced by the application base directory.
                    Con.Text = 文件.名称(图片.图源.Replace(">>>::", AppDomain.CurrentDomain.BaseDirectory))
                Case 类别.图标
                    TypeIco.Text = RalnoLio.Ico.Font("E63D")
                    Con.Text = 文件.名称(Logo.Img)
                Case 类别.文本
                    TypeIco.Text = RalnoLio.Ico.Font("E69D")
                    Con.Text = T.Content
                Case 类别.指令
                    TypeIco.Text = RalnoLio.Ico.Font("E69D")
                    Con.Text = T.Content
                Case 类别.线段
                    TypeIco.Text = RalnoLio.Ico.Font("E6A7")
                    Con.Text = T.Content
                Case 类别.圆弧
                    TypeIco.Text = RalnoLio.Ico.Font("E6A8")
                    Con.Text = T.Content
                Case 类别.角度
                    TypeIco.Text = RalnoLio.Ico.Font("E6A9")
                    Con.Text = T.Content
                Case 类别.箭头
                    TypeIco.Text = RalnoLio.Ico.Font("E6AA")
                    Con.Text = T.Content
                Case 类别.标示
                    TypeIco.Text = RalnoLio.Ico.Font("E6AB")
                    Con.Text = T.Content
                Case 类别.矩形
                    TypeIco.Text = RalnoLio.Ico.Font("E6AC")
                    Con.Text = T.Content
                Case 类别.圆形
                    TypeIco.Text = RalnoLio.Ico.Font("E6AD")
                    Con.Text = T.Content
                Case 类别.曲线
                    TypeIco.Text = RalnoLio.Ico.Font("E6B6")
                    Con.Text = T.Content
                Case 类别.方向
                    TypeIco.Text = RalnoLio.Ico.Font("E6B1")
                    Con.Text = T.Content
                ' This is the only case that changes TypeIco's font family.
                Case 类别.散点
                    TypeIco.Text = RalnoLio.Ico.Font("F30D")
                    TypeIco.FontFamily = 字库.M图标
                    Con.Text = T.Content
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub
    Public Enum 类别
        空置
        图片
        图标
        指令
        文本
        线段
        圆弧
        角度
        箭头
        标示
        矩形
        圆形
        曲线
        方向
        散点
        笔势
    End Enum
#End Region
#Region "成员赋值"
    Private _图标可视 As Boolean = True
    ''' <summary>
    ''' Hiding collapses the 40-unit icon column to 0 and gives Con a 10-unit left margin so the
    ''' text does not touch the edge.
    ''' </summary>
    Public Property 图标可视 As Boolean
        Get
            Return _图标可视
        End Get
        Set(value As Boolean)
            _图标可视 = value
            If value Then
                图标.Width = New GridLength(40)
                Con.Margin = New Thickness(0)
            Else
                图标.Width = New GridLength(0)
                Con.Margin = New Thickness(10, 0, 0, 0)
            End If
        End Set
    End Property
#End Region
#Region "事件区域"
    Private Sub Grid_MouseEnter(sender As Object, e As MouseEventArgs)
        ' The delete button appears only while the pointer is over the row; Hidden, not Collapsed,
        ' keeps the layout from shifting.
        DelLi.Visibility = Visibility.Visible
    End Sub

    Private Sub Grid_MouseLeave(sender As Object, e As MouseEventArgs)
        DelLi.Visibility = Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Logo rows are never removed, only made invisible. Picture rows leave deletion to the
    ''' listener via 删除图片. 指令 rows do nothing. All other rows need the 询问 prompt to return True.
    ''' </summary>
    Private Sub DelLi_Click(sender As Object, e As RoutedEventArgs)
        Select Case 类型
            Case 类别.图标
                MsgBox("此条目为不可删除信息，系统将操作此条目为不可见模式")
                Logo.IsShow = False
                See.Text = RalnoLio.Ico.Font("E6A1")
                RaiseEvent ReElogo("E", Logo)
            Case 类别.图片
                RaiseEvent 返回指令(单元事件.删除图片, New RalnoLio.模板.事件内容 With {.编号 = 编号, .信息 = JsonConvert.SerializeObject(图片)})
            Case 类别.指令

            Case Else
                If Msg.询问("是否继续删除此条信息，删除后将无法恢复", 200, Nothing, 14) Then
                    ' Labels of Type "RpStr" are hidden like logos; any other label hides this row
                    ' and sends 切换控件显隐 with the label JSON.
                    If T.Type = "RpStr" Then
                        MsgBox("此条目为不可删除信息，系统将操作此条目为不可见模式")
                        T.Show = False
                        See.Text = RalnoLio.Ico.Font("E6A1")
                        RaiseEvent 返回指令(单元事件.实时流值接入, New RalnoLio.模板.事件内容 With {.编号 = 编号, .信息 = JsonConvert.SerializeObject(T)})
                    Else
                        Visibility = Visibility.Hidden
                        RaiseEvent 返回指令(单元事件.切换控件显隐, New RalnoLio.模板.事件内容 With {.编号 = 编号, .信息 = JsonConvert.SerializeObject(T)})
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Toggles the flag and swaps glyph E6A0/E6A1, then notifies listeners. Only the non-logo
    ''' branch recolours the glyph green or red.
    ''' </summary>
    Private Sub See_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        If 类型 = 类别.图标 Then
            If Logo.IsShow = False Then
                Logo.IsShow = True
                See.Text = RalnoLio.Ico.Font("E6A0")
            Else
                Logo.IsShow = False
                See.Text = RalnoLio.Ico.Font("E6A1")
            End If
            RaiseEvent ReElogo("E", Logo)
        Else
            If T.Show = False Then
                T.Show = True
                See.Text = RalnoLio.Ico.Font("E6A0")
                See.Foreground = 颜色.笔刷(颜色.中国.松柏绿)
            Else
                T.Show = False
                See.Text = RalnoLio.Ico.Font("E6A1")
                See.Foreground = 颜色.笔刷(颜色.中国.丹)
            End If
            RaiseEvent 返回指令(单元事件.实时流值接入, New RalnoLio.模板.事件内容 With {.编号 = 编号, .信息 = JsonConvert.SerializeObject(T)})
        End If
    End Sub

    ''' <summary>
    ''' Programmatic hide; pass 返回 False to update the flag and glyph without raising an event, for
    ''' example when the listener itself made the change.
    ''' </summary>
    Public Sub 不显示(Optional 返回 As Boolean = True)
        If 类型 = 类别.图标 Then
            Logo.IsShow = False
            See.Text = RalnoLio.Ico.Font("E6A1")
            See.Foreground = 颜色.笔刷(颜色.中国.丹)
            If 返回 Then RaiseEvent ReElogo("E", Logo)
        Else
            T.Show = False
            See.Text = RalnoLio.Ico.Font("E6A1")
            See.Foreground = 颜色.笔刷(颜色.中国.丹)
            If 返回 Then RaiseEvent 返回指令(单元事件.实时流值接入, New RalnoLio.模板.事件内容 With {.编号 = 编号, .信息 = JsonConvert.SerializeObject(T)})
        End If
    End Sub
    ''' <summary>
    ''' Mirror of 不显示 for showing, with the same 返回 switch controlling notification.
    ''' </summary>
    Public Sub 显示(Optional 返回 As Boolean = True)
        If 类型 = 类别.图标 Then
            Logo.IsShow = True
            See.Text = RalnoLio.Ico.Font("E6A0")
            See.Foreground = 颜色.笔刷(颜色.中国.松柏绿)
            If 返回 Then RaiseEvent ReElogo("E", Logo)
        Else
            T.Show = True
            See.Text = RalnoLio.Ico.Font("E6A0")
            See.Foreground = 颜色.笔刷(颜色.中国.松柏绿)
            If 返回 Then RaiseEvent 返回指令(单元事件.实时流值接入, New RalnoLio.模板.事件内容 With {.编号 = 编号, .信息 = JsonConvert.SerializeObject(T)})
        End If
    End Sub

    ''' <summary>
    ''' Matches the eye glyph and colour to Logo.IsShow for logo rows, or T.Show otherwise, when the row is loaded.
    ''' </summary>
    Private Sub SignLi_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If If(类型 = 类别.图标, Logo.IsShow, T.Show) Then
            See.Text = RalnoLio.Ico.Font("E6A0")
            See.Foreground = 颜色.笔刷(颜色.中国.松柏绿)
        Else
            See.Text = RalnoLio.Ico.Font("E6A1")
            See.Foreground = 颜色.笔刷(颜色.中国.丹)
        End If
    End Sub

    ''' <summary>
    ''' Opens the editing path for the row's category by raising an event, except for logo rows,
    ''' which are edited in place.
    ''' </summary>
    Private Sub ReEdit()
        Select Case 类型
            Case 类别.文本
                RaiseEvent 控件操作(操作类型.修改文本, 控件)
            Case 类别.指令
                RaiseEvent 返回指令(指令, New RalnoLio.模板.事件内容 With {.编号 = 1, .信息 = JsonConvert.SerializeObject(T)})
            Case 类别.标示
                RaiseEvent 控件操作(操作类型.修改文本, 控件)
            Case 类别.图片
                图片.图源 = 寻址.转绝对(图片.图源)
                RaiseEvent 返回指令(单元事件.图片设置, New RalnoLio.模板.事件内容 With {.编号 = 1, .信息 = JsonConvert.SerializeObject(图片)})
            Case 类别.图标
                Dim For1 As New Ford
                Dim 路径 As String = For1.GetAs("图片文件 (*.png)|*.png|图片文件 (*.jpg)|*.jpg|图片文件 (*.jpeg)|*.jpeg|All files (*.*)|*.*")
                ' An empty path means the file dialog was cancelled, so Logo keeps its image and
                ' no event is raised.
                If 路径 = "" Then Exit Sub
                Logo.Img = 路径
                RaiseEvent ReElogo("E", Logo)
            Case 类别.线段

            Case 类别.圆弧

            Case 类别.角度

            Case 类别.箭头

            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' 控件操作 is raised before the modal SignEdit dialog opens; T is handed to the dialog as InLa,
    ''' and St_ReEdit handles its result.
    ''' </summary>
    Private Sub LabelDoubelClick()
        RaiseEvent 控件操作(操作类型.修改文本, 控件)
        Dim St As New SignEdit With {.类型 = SignEdit.文本类型.标签文本, .MFontF = T.FFont, .版本 = 版本, .总页 = 总页}
        AddHandler St.ReEdit, AddressOf St_ReEdit
        St.InLa = T
        St.ShowDialog()
    End Sub
    ''' <summary>
    ''' The caption comes from the returned label r, but the JSON sent to listeners is built from T.
    ''' </summary>
    Private Sub St_ReEdit(r As RalnoLio.Label)
        Con.Text = r.Content
        RaiseEvent 返回指令(单元事件.实时流值接入, New RalnoLio.模板.事件内容 With {.编号 = 编号, .信息 = JsonConvert.SerializeObject(T)})
    End Sub
    Private Sub 接收指令(指令 As 单元事件, 内容 As RalnoLio.模板.事件内容)
        RaiseEvent 返回指令(指令, 内容)
    End Sub

    ''' <summary>
    ''' The hover colour is a fixed RGB(75, 83, 103) regardless of 当前; MouseLeave restores the
    ''' selection-based colour.
    ''' </summary>
    Private Sub MainBg_MouseEnter(sender As Object, e As MouseEventArgs)
        MainBg.Background = New SolidColorBrush(Color.FromRgb(75, 83, 103))
    End Sub

    Private Sub MainBg_MouseLeave(sender As Object, e As MouseEventArgs)
        MainBg.Background = IIf(当前, 颜色.笔刷(选色), 颜色.笔刷(底色))
    End Sub

    Private Sub MainBg_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        If 动作 = 鼠标动作.双击 Then

        End If
    End Sub

    ''' <summary>
    ''' With 解析 set, a click opens the editor only when 动作 is 单击打开, then marks the row current and
    ''' asks listeners to scroll to it. Otherwise the click raises 控件操作 only.
    ''' </summary>
    Private Sub MainBg_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        If 解析 Then
            If 动作 = 鼠标动作.单击打开 Then
                ReEdit()
            End If
            当前 = True
            RaiseEvent 返回指令(单元事件.滚动到指定控件, New RalnoLio.模板.事件内容 With {.编号 = 编号, .信息 = JsonConvert.SerializeObject(T)})
        Else
            ' RaiseEvent runs handlers synchronously, so this catches exceptions thrown by
            ' listeners and writes them to Trace.
            Try
                RaiseEvent 控件操作(操作类型.修改文本, 控件)
            Catch ex As Exception
                Trace.WriteLine(ex.ToString)
            End Try
        End If

    End Sub
#End Region

End Class
