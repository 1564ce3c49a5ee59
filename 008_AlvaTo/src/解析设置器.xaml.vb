' Lets the user annotate one Chinese character with vector shapes (lines, arcs, arrows, text,
' curves and others). It saves each result as a PNG image that carries the annotation as embedded
' JSON, and it can send a chosen saved entry back to the window's owner. The nested 解析字 holds the
' unit and its vector list; the control lists 图组, 曲组 and 文组 and the row list 列表 mirror it by a
' shared 编号, and 载入 rebuilds all of them from 解. Rows report through LI_返回指令, shapes through
' Tu_返回指令 and the property panel through 属性_返回属性, and each of these writes back into 解.矢量. GetZi
' lists the saved files as tiles, and a tile's command goes to PD_指令.
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media
Imports CyvoTo
Imports MoluControls
Imports RalnoLio
Imports Newtonsoft.Json

Public Class 解析设置器
    Inherits WindowBase


    ''' <summary>
    ''' Raised when a saved parse is applied, with 文素转换 and the serialized unit in 信息; the 编号 it
    ''' carries is this window's 编号 property.
    ''' </summary>
    Public Event 返回指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)
    ''' <summary>
    ''' Identifier the owner sets and gets back in 返回指令; -1 until set.
    ''' </summary>
    Public Property 编号 As Long = -1
    ''' <summary>
    ''' While False, closing only hides the window (see Me_Closing); set it to True to let the
    ''' window really close.
    ''' </summary>
    Public Property 关闭 As Boolean = False

    ''' <summary>
    ''' Serializable pair of the character unit and its annotation vectors; 确认_Click encodes this
    ''' into a PNG, and 读取条目 deserializes it back.
    ''' </summary>
    Public Class 解析字
        Public Sub New()
            单元 = 新单元()
        End Sub
        Public Property 矢量 As New List(Of 模板.矢量)

        Public Property 单元 As 模板.单元

        ''' <summary>
        ''' Adds N unless a vector with the same 编号 is already present, so repeated reports for one
        ''' shape leave one entry; the check is a linear scan.
        ''' </summary>
        Public Sub 添加(N As 模板.矢量)
            For i As Integer = 0 To 矢量.Count - 1
                If (矢量(i).编号 = N.编号) Then
                    Return
                End If
            Next
            矢量.Add(N)
        End Sub
        ''' <summary>
        ''' Default unit: a 1024×1024 cell with font size 900 and no border. Shape scales are taken
        ''' against 1024 elsewhere (比例 = Mbox.Width / 1024).
        ''' </summary>
        Private Function 新单元() As 模板.单元
            Dim M = New 模板.单元
            M.尺寸 = New Size(1024, 1024)
            M.字号 = 900
            M.锁定 = 模板.锁定状态.锁定汉字
            M.底格 = New DLineS() With {.Name = "田字格"}
            M.边框 = New Thickness(0)
            Return M
        End Function
    End Class

    ''' <summary>
    ''' Replaced as a whole when a saved entry is read (读取条目), so handlers look it up each time
    ''' instead of keeping a reference.
    ''' </summary>
    Public Property 解 As New 解析字
    ''' <summary>
    ''' Last character listed by GetZi; 设置文本 uses it to refill an empty card character.
    ''' </summary>
    Private 汉字 As String = ""
    Private 总色 As List(Of 颜色.色彩) = 颜色.中国.列表
    Private 手选 As New 手写字选择器
    ''' <summary>
    ''' Pixels added to or taken from Mbox's width and height per wheel notch.
    ''' </summary>
    Private 步进 As Integer = 50
    ''' <summary>
    ''' Filled in the same order as 主字体's items, so a selected index maps straight to a FontFamily.
    ''' </summary>
    Private MyFlib As New List(Of MyFont)


    ''' <summary>
    ''' Tool selection. The drag overlay and the correction area are hidden first, and only the
    ''' matching case shows one again. Afterwards every vector, row and control loses its top or
    ''' current flag and the property panel collapses, so a new tool always starts with nothing
    ''' selected.
    ''' </summary>
    Private Sub RadioButton_Click(sender As Object, e As RoutedEventArgs)
        Dim index = CType(sender, RadioButton)
        RectBox.Visibility = Visibility.Collapsed
        矫正区.Visibility = Visibility.Collapsed
        Select Case index.Name
            Case "线段"
                指令 = SignLi.类别.线段
            Case "圆弧"
                指令 = SignLi.类别.圆弧
            Case "箭头"
                指令 = SignLi.类别.箭头
            Case "标示"
                指令 = SignLi.类别.标示
            Case "矩形"
                指令 = SignLi.类别.矩形
            Case "圆形"
                指令 = SignLi.类别.圆形
            Case "角度"
                指令 = SignLi.类别.角度
            Case "文本"
                指令 = SignLi.类别.文本
            Case "曲线"
                指令 = SignLi.类别.曲线
            Case "散点"
                指令 = SignLi.类别.散点
            Case "方向"
                指令 = SignLi.类别.方向
            Case "拖动"
                指令 = SignLi.类别.空置
                RectBox.Visibility = Visibility.Visible
                ' Aligns the drag overlay with the glyph box, so dragging starts from where the
                ' box is.
                Canvas.SetLeft(RectBox, Canvas.GetLeft(Mbox))
                Canvas.SetTop(RectBox, Canvas.GetTop(Mbox))
            Case "字样"
                指令 = SignLi.类别.空置
                ' Toggles between solid and hollow; switching to solid also checks the 空置 radio
                ' button.
                If 解.单元.字样 = 模板.实心字样.空心字样 Then
                    解.单元.字样 = 模板.实心字样.实心字样
                    空置.IsChecked = True
                Else
                    解.单元.字样 = 模板.实心字样.空心字样
                End If
                主.SetT()
            Case "矫正"
                矫正区.Visibility = Visibility.Visible
                指令 = SignLi.类别.空置
            Case Else
                指令 = SignLi.类别.空置
        End Select
        解.矢量.ForEach(Sub(x) x.置顶 = False)
        列表.ForEach(Sub(x) x.当前 = False)
        图组.ForEach(Sub(x) x.置顶 = False)
        曲组.ForEach(Sub(x) x.置顶 = False)
        文组.ForEach(Sub(x) x.置顶 = False)
        属性设置.Height = New GridLength(0)
    End Sub
    Private 图组 As New List(Of 矢量画)
    Private 曲组 As New List(Of 多曲线)
    Private 文组 As New List(Of 文本框)
    ''' <summary>
    ''' Side-list rows, one per vector, matched to controls and to 解.矢量 by 编号.
    ''' </summary>
    Private 列表 As New List(Of SignLi)
    ''' <summary>
    ''' Current drawing tool; Border_PreviewMouseLeftButtonUp uses it to decide which shape a click
    ''' creates.
    ''' </summary>
    Private 指令 As SignLi.类别 = SignLi.类别.空置

    ''' <summary>
    ''' A click on the drawing area creates a shape only when no row is current. The row, the
    ''' control and the vector all share the ID from Unix.Ms(0), which is how every later handler
    ''' finds them. The property panel gets the control's own S object.
    ''' </summary>
    Private Sub Border_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Dim li = 列表.Find(Function(X) X.当前)
        If IsNothing(li) Then
            Dim ID = Unix.Ms(0)
            Select Case 指令
                Case SignLi.类别.空置
                ' Text: a two-point vector from the click to 500 right and 45 down, font size 45,
                ' with placeholder text. The row is unmarked at once and shows that text.
                Case SignLi.类别.文本
                    Dim LI1 = New SignLi With {.类型 = 指令, .当前 = True, .编号 = ID, .Height = 39, .解析 = True}
                    AddHandler LI1.返回指令, AddressOf LI_返回指令
                    列表.Add(LI1)
                    列表组.Children.Add(LI1)

                    Dim N = New 模板.矢量.三点
                    N.起点 = e.GetPosition(主区域)
                    N.终点 = 数据.坐标.增加(N.起点, New Point(500, 45))
                    Dim M As New 文本框
                    M.S.类型 = 图类转换(指令)
                    M.S.置顶 = True
                    M.S.编号 = ID
                    M.S.字号 = 45
                    M.S.点阵.Add(N)
                    M.S.文本 = "请在左侧列表栏修改文本数据"
                    AddHandler M.返回指令, AddressOf Tu_返回指令
                    解.添加(M.S)
                    M.置顶 = True
                    M.载入()

                    LI1.当前 = False
                    LI1.T.Content = M.S.文本
                    LI1.赋值()

                    文组.Add(M)
                    文本组.Children.Add(M)

                    属性.S = M.S
                ' Curve: the control starts with no points and is appended to 解.矢量 directly. Its
                ' row stays current while the curve is drawn.
                Case SignLi.类别.曲线
                    Dim LI1 = New SignLi With {.类型 = 指令, .当前 = True, .编号 = ID, .Height = 39, .解析 = True}
                    AddHandler LI1.返回指令, AddressOf LI_返回指令
                    列表.Add(LI1)
                    列表组.Children.Add(LI1)

                    Dim M = New 多曲线
                    M.S.类型 = 图类转换(指令)
                    M.置顶 = True
                    M.S.编号 = ID
                    AddHandler M.返回指令, AddressOf Tu_返回指令
                    曲组.Add(M)
                    解.矢量.Add(M.S)
                    图形组.Children.Add(M)

                    属性.S = M.S
                ' Every other tool uses a 矢量画 whose kind comes from 图类转换.
                Case Else
                    Dim LI1 = New SignLi With {.类型 = 指令, .当前 = True, .编号 = ID, .Height = 39, .解析 = True}
                    AddHandler LI1.返回指令, AddressOf LI_返回指令
                    列表.Add(LI1)
                    列表组.Children.Add(LI1)

                    Dim M = New 矢量画
                    M.S.类型 = 图类转换(指令)
                    M.置顶 = True
                    M.S.编号 = ID
                    AddHandler M.返回指令, AddressOf Tu_返回指令
                    解.添加(M.S)
                    图组.Add(M)
                    图形组.Children.Add(M)

                    属性.S = M.S
            End Select
            Return
        End If
        ' With a row already current, the click creates nothing.
        Trace.WriteLine("++++++++++++++++++++++已发现当前::编号:" + CStr(li.编号) + " 指令:" + 指令.ToString)


        解.矢量.Find(Function(x) x.编号 = li.编号)

    End Sub


    ''' <summary>
    ''' Row commands. Selecting a row sets the 空置 tool, hides the overlay, marks only that row
    ''' current, and brings its control to the top with key points shown at the current zoom. The
    ''' panel gets a JSON round-trip copy, so editing it changes nothing until 属性_返回属性 copies it
    ''' back. The parameter 指令 shadows the field of the same name, so the Select below tests the
    ''' event, not the tool.
    ''' </summary>
    Private Sub LI_返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)

        空置.IsChecked = True
        RectBox.Visibility = Visibility.Collapsed
        列表.ForEach(Sub(x) x.当前 = IIf(x.编号 = 内容.编号, True, False))
        图组.ForEach(Sub(X)
                       If X.S.编号 = 内容.编号 Then
                           X.置顶 = True
                           属性.S = JsonConvert.DeserializeObject(Of 模板.矢量)(JsonConvert.SerializeObject(X.S))
                           属性.重置()
                           ' Example: with Mbox at 1536 px wide, 比例 is 1.5.
                           X.S.比例 = Mbox.Width / 1024
                           X.关键点(True)
                       Else
                           X.置顶 = False
                       End If
                       ' Set on every shape control, whether selected or not.
                       X.操作 = 模板.矢量.状态.关键点结束
                   End Sub)
        曲组.ForEach(Sub(X)
                       If X.S.编号 = 内容.编号 Then
                           X.置顶 = True
                           属性.S = JsonConvert.DeserializeObject(Of 模板.矢量)(JsonConvert.SerializeObject(X.S))
                           属性.重置()
                           X.S.比例 = Mbox.Width / 1024
                           X.关键点(True)
                       Else
                           X.置顶 = False
                           ' Curves that are not selected also hide their key points.
                           X.关键点(False)
                       End If
                       X.操作 = 模板.矢量.状态.曲线结束
                   End Sub)
        文组.ForEach(Sub(X)
                       If X.S.编号 = 内容.编号 Then
                           X.置顶 = True
                           属性.S = JsonConvert.DeserializeObject(Of 模板.矢量)(JsonConvert.SerializeObject(X.S))
                           属性.重置()
                           X.S.比例 = Mbox.Width / 1024
                           ' Return leaves only this lambda call; ForEach goes on with the next
                           ' text box.
                           Return
                       End If
                       X.置顶 = False
                   End Sub)

        ' 信息 is read as a Label; only its Show flag is used, in the eye case.
        Dim LAB As RalnoLio.Label = JsonConvert.DeserializeObject(Of RalnoLio.Label)(内容.信息)
        Select Case 指令
            Case 模板.单元事件.切换控件显隐
                ' A row's delete (SignLi). Removed controls are only collapsed and dropped from the
                ' lists. They stay children of their panel until 载入 clears it; the row goes at once.
                Dim U = 图组.FindLast(Function(x) x.S.编号 = 内容.编号)
                If Not IsNothing(U) Then
                    U.Visibility = Visibility.Collapsed
                    图组.Remove(U)
                End If
                Dim W = 文组.FindLast(Function(x) x.S.编号 = 内容.编号)
                If Not IsNothing(W) Then
                    W.Visibility = Visibility.Collapsed
                    文组.Remove(W)
                End If
                Dim P = 曲组.FindLast(Function(x) x.S.编号 = 内容.编号)
                If Not IsNothing(P) Then
                    P.Visibility = Visibility.Collapsed
                    曲组.Remove(P)
                End If
                Dim R = 解.矢量.FindIndex(Function(x) x.编号 = 内容.编号)
                If (R >= 0) Then
                    解.矢量.RemoveAt(R)
                End If
                列表组.Children.Remove(列表.Find(Function(x) x.编号 = 内容.编号))
                列表.RemoveAll(Function(x) x.编号 = 内容.编号)
                ' The panel no longer holds the deleted shape (编号 -1), so an edit cannot put it back in 解.矢量.
                属性.S = New 模板.矢量
            Case 模板.单元事件.实时流值接入
                ' A row's eye (SignLi): the vector keeps the state for saving, as does the panel's copy
                ' (a panel edit replaces the vector with it), and its control shows it.
                Dim index = 解.矢量.FindIndex(Function(X) X.编号 = 内容.编号)
                If (index >= 0) Then
                    解.矢量(index).可见 = IIf(LAB.Show = False, Visibility.Collapsed, Visibility.Visible)
                    属性.S.可见 = 解.矢量(index).可见
                    图组.ForEach(Sub(x) If x.S.编号 = 内容.编号 Then x.Visibility = 解.矢量(index).可见)
                    曲组.ForEach(Sub(x) If x.S.编号 = 内容.编号 Then x.Visibility = 解.矢量(index).可见)
                    文组.ForEach(Sub(x) If x.S.编号 = 内容.编号 Then x.Visibility = 解.矢量(index).可见)
                End If
        End Select
        ' The panel height follows the selected kind: 360 with both text areas for 标示, 240 with
        ' one for 文本, and 240 with none otherwise.
        Select Case 属性.S.类型
            Case 模板.矢量.图形.标示
                属性设置.Height = New GridLength(360)
                属性.显示文本区(True, True)
            Case 模板.矢量.图形.文本
                属性设置.Height = New GridLength(240)
                属性.显示文本区(True, False)
            Case Else
                属性设置.Height = New GridLength(240)
                属性.显示文本区(False, False)
        End Select


    End Sub
    ''' <summary>
    ''' Shape reports. The 编号 locates the row and the vector. After the case work, the panel and
    ''' 解.矢量 always receive 数据, which replaces the entry with that 编号 or is appended if there is
    ''' none.
    ''' </summary>
    Private Sub Tu_返回指令(编号 As Long, 指令 As 模板.矢量.状态, 数据 As 模板.矢量)
        Dim index As Integer
        Select Case 指令
            Case 模板.矢量.状态.关键点再编辑
                Dim li = 列表.Find(Function(x) x.编号 = 编号)
                If Not IsNothing(li) Then
                    li.当前 = False
                    ' Row label: the text for 标示 and 文本, the text plus a degree sign for 角度 (text
                    ' 45 shows 45°), and the vector string otherwise.
                    li.T.Content = IIf(数据.类型 = 模板.矢量.图形.标示 Or 数据.类型 = 模板.矢量.图形.文本, 数据.文本, IIf(数据.类型 = 模板.矢量.图形.角度, 数据.文本 + "°", 数据.矢量))
                    li.赋值()
                End If
            Case 模板.矢量.状态.编辑
                Dim li = 列表.Find(Function(x) x.编号 = 编号)
                If Not IsNothing(li) Then
                    ' Only curve rows follow live edits, and they are marked current while
                    ' editing.
                    If li.类型 = SignLi.类别.曲线 Then
                        li.当前 = True
                        li.T.Content = 数据.矢量
                        li.赋值()
                    End If
                End If
            Case 模板.矢量.状态.关键点结束
                ' Me. is needed because the parameter 指令 hides the tool field; finishing key-point
                ' editing drops back to no tool.
                Me.指令 = SignLi.类别.空置
        End Select


        属性.S = 数据
        index = 解.矢量.FindIndex(Function(x) x.编号 = 编号)
        If index >= 0 Then
            解.矢量(index) = 数据
        Else
            解.矢量.Add(数据)
        End If

    End Sub

    ''' <summary>
    ''' Maps a tool to its vector kind; a tool without a kind, such as 空置, becomes 线段.
    ''' </summary>
    Private Function 图类转换(类 As SignLi.类别) As 模板.矢量.图形
        Select Case 类
            Case SignLi.类别.圆弧
                Return 模板.矢量.图形.圆弧
            Case SignLi.类别.圆形
                Return 模板.矢量.图形.圆形
            Case SignLi.类别.标示
                Return 模板.矢量.图形.标示
            Case SignLi.类别.矩形
                Return 模板.矢量.图形.矩形
            Case SignLi.类别.箭头
                Return 模板.矢量.图形.箭头
            Case SignLi.类别.线段
                Return 模板.矢量.图形.线段
            Case SignLi.类别.角度
                Return 模板.矢量.图形.角度
            Case SignLi.类别.文本
                Return 模板.矢量.图形.文本
            Case SignLi.类别.曲线
                Return 模板.矢量.图形.曲线
            Case SignLi.类别.方向
                Return 模板.矢量.图形.方向
            Case SignLi.类别.散点
                Return 模板.矢量.图形.散点

            Case Else
                Return 模板.矢量.图形.线段
        End Select
    End Function

    ''' <summary>
    ''' Inverse of 图类转换, used by 载入 to type rows; unknown kinds become 线段.
    ''' </summary>
    Private Function 类图转换(图 As 模板.矢量.图形) As SignLi.类别
        Select Case 图
            Case 模板.矢量.图形.圆弧
                Return SignLi.类别.圆弧
            Case 模板.矢量.图形.圆形
                Return SignLi.类别.圆形
            Case 模板.矢量.图形.标示
                Return SignLi.类别.标示
            Case 模板.矢量.图形.矩形
                Return SignLi.类别.矩形
            Case 模板.矢量.图形.箭头
                Return SignLi.类别.箭头
            Case 模板.矢量.图形.线段
                Return SignLi.类别.线段
            Case 模板.矢量.图形.角度
                Return SignLi.类别.角度
            Case 模板.矢量.图形.文本
                Return SignLi.类别.文本
            Case 模板.矢量.图形.曲线
                Return SignLi.类别.曲线
            Case 模板.矢量.图形.方向
                Return SignLi.类别.方向
            Case 模板.矢量.图形.散点
                Return SignLi.类别.散点
            Case Else
                Return SignLi.类别.线段
        End Select
    End Function

    ''' <summary>
    ''' Pushes 解.单元 into the main preview 主 and redraws it. The character box is editable only in
    ''' the plain character state. Clearing 解析.数据 keeps the unit under edit from carrying an earlier
    ''' parse's JSON, and an empty card character is refilled from the cached 汉字.
    ''' </summary>
    Private Sub 设置文本()
        If 解.单元.状态 = 模板.内容类型.汉字 Then
            主字.IsReadOnly = False
        Else
            主字.IsReadOnly = True
        End If
        解.单元.卡片.解析.数据 = ""
        If 解.单元.卡片.汉字 = "" Then
            解.单元.卡片.汉字 = (汉字)
        End If
        主.M = 解.单元
        主.SetT()
        主.SetCon("主")
        主.SetDi(False)
        主.SetBD()
        主.SetWY()
    End Sub


    ''' <summary>
    ''' Builds the background preview 背 from a copy made by 模板.新单, with a 回字格 grid and an empty
    ''' character.
    ''' </summary>
    Private Sub 背格()
        背.M = 模板.新单(解.单元)
        Dim M As HanYin = 背.M.卡片
        M.汉字 = Chr(32)
        背.M.底格 = New DLineS With {.Name = "回字格"}
        M.汉字 = ""
        背.SetT()
        背.SetCon("")
        背.SetDi(False)
        背.SetBD()
    End Sub
    ''' <summary>
    ''' Runs on load. It switches the unit to a bordered 方格 grid, draws both previews, then fills
    ''' the colour, line width and font pickers. Setting 主颜色.SelectedIndex fires
    ''' 主颜色_SelectionChanged, which applies the colour.
    ''' </summary>
    Private Sub 解析设置器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        解.单元.边框 = New Thickness(1)
        解.单元.底格 = New DLineS() With {.Name = "方格"}
        设置文本()
        背格()
        AddHandler 手选.返回指令, AddressOf 手选_返回指令
        For i As Integer = 0 To 总色.Count - 1
            Dim nItem = New ComboBoxItem
            nItem.Content = 总色(i).名称
            ControlAttachProperty.SetMoluBackground(nItem, New SolidColorBrush(总色(i).色彩))
            主颜色.Items.Add(nItem)
        Next
        ' Sixteen widths from 0.5 to 8 px in half-pixel steps; 主线号_SelectionChanged turns the
        ' index back into a width.
        For i As Integer = 1 To 16
            主线号.Items.Add(CStr(i * 0.5) + " PX")
        Next
        系统字体()
        主颜色.SelectedIndex = 总色.FindIndex(Function(x) x.名称 = "朱砂")
        主字.Text = 解.单元.卡片.汉字
        属性.M = 解.单元
        属性.设置()
    End Sub

    ''' <summary>
    ''' Each activation rebuilds the saved-entry tiles, so files changed since the last view show
    ''' up.
    ''' </summary>
    Private Sub 解析设置器_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        GetZi()
    End Sub
    ''' <summary>
    ''' Keeps Topmost in step with the window's visibility.
    ''' </summary>
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If MyBase.Visibility = Visibility.Visible Then
            MyBase.Topmost = True
        Else
            MyBase.Topmost = False
        End If
    End Sub

    ''' <summary>
    ''' A unit change from the panel replaces the whole unit and redraws the preview.
    ''' </summary>
    Private Sub 属性_返回单元(单元 As 模板.单元)
        解.单元 = 单元
        设置文本()
    End Sub

    ''' <summary>
    ''' Panel edits. Each control with the matching 编号 gets its own JSON copy and redraws; curves
    ''' first rebuild their points from the vector. 解.矢量 then stores the panel's object itself,
    ''' replacing by 编号 or appending. A 编号 of zero or less, as on the blank vector set after a
    ''' delete, stops before that step. Any exception is dropped.
    ''' </summary>
    Private Sub 属性_返回属性(单元 As 模板.矢量) Handles 属性.返回属性
        Try
            图组.ForEach(Sub(x)
                           If x.S.编号 = 单元.编号 Then
                               x.S = JsonConvert.DeserializeObject(Of 模板.矢量)(JsonConvert.SerializeObject(单元))
                               x.设置线形()
                           End If
                       End Sub)
            曲组.ForEach(Sub(x)
                           If x.S.编号 = 单元.编号 Then
                               x.S = JsonConvert.DeserializeObject(Of 模板.矢量)(JsonConvert.SerializeObject(单元))
                               x.矢量转点阵()
                               x.设置线形()
                           End If
                       End Sub)
            文组.ForEach(Sub(x)
                           If x.S.编号 = 单元.编号 Then
                               Trace.WriteLine("文组=======属性_返回属性")
                               x.S = JsonConvert.DeserializeObject(Of 模板.矢量)(JsonConvert.SerializeObject(单元))
                               x.设置文本()
                           End If
                       End Sub)

            If 单元.编号 <= 0 Then Return
            Dim index = 解.矢量.FindIndex(Function(X) X.编号 = 单元.编号)
            If index >= 0 Then
                解.矢量(index) = 单元
            Else
                解.矢量.Add(单元)
            End If
        Catch ex As Exception

        End Try


    End Sub


    Private Sub 主_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
    End Sub

    ''' <summary>
    ''' Wheel zoom on the glyph box. Each size grows by 步进 while under 4096 and is set to 4096 once
    ''' it reaches that; it shrinks by 步进 while over 64 and is set to 64 otherwise. Example: a width
    ''' of 1024 scrolled up becomes 1074.
    ''' </summary>
    Private Sub Mbox_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)
        Mbox.Width = IIf(e.Delta > 0, IIf(Mbox.Width < 4096, Mbox.Width + 步进, 4096), IIf(Mbox.Width > 64, Mbox.Width - 步进, 64))
        Mbox.Height = IIf(e.Delta > 0, IIf(Mbox.Height < 4096, Mbox.Height + 步进, 4096), IIf(Mbox.Height > 64, Mbox.Height - 步进, 64))
        RectBox.Width = Mbox.Width
        RectBox.Height = Mbox.Height
        Dim N As Point = e.GetPosition(Mbox)
        Dim M As Point
        M.X = Canvas.GetTop(Mbox) - N.X / Mbox.Width * 步进
        M.Y = Canvas.GetLeft(Mbox) - N.Y / Mbox.Height * 步进
        ' The box is shifted by the cursor's share of the step, so the point under the cursor
        ' stays roughly in place. Example: N.X of 512 with a new width of 1074 moves the left edge
        ' 512/1074×50 ≈ 23.8 px to the left.
        If e.Delta > 0 Then
            Canvas.SetTop(Mbox, Canvas.GetTop(Mbox) - N.Y / Mbox.Height * 步进)
            Canvas.SetLeft(Mbox, Canvas.GetLeft(Mbox) - N.X / Mbox.Width * 步进)
        Else
            Canvas.SetTop(Mbox, Canvas.GetTop(Mbox) + N.Y / Mbox.Height * 步进)
            Canvas.SetLeft(Mbox, Canvas.GetLeft(Mbox) + N.X / Mbox.Width * 步进)
        End If
        ' The overlay follows the box. Curve and shape scales follow the new width, while text
        ' boxes keep theirs.
        Canvas.SetTop(RectBox, Canvas.GetTop(Mbox))
        Canvas.SetLeft(RectBox, Canvas.GetLeft(Mbox))

        曲组.ForEach(Sub(x) x.S.比例 = Mbox.Width / 1024)
        图组.ForEach(Sub(x) x.S.比例 = Mbox.Width / 1024)
    End Sub

    ''' <summary>
    ''' Dragging the overlay moves it by the delta and puts the glyph box at the overlay's new
    ''' position.
    ''' </summary>
    Private Sub RectBox_DragDelta(sender As Object, e As DragDeltaEventArgs)
        Dim XX As Double = e.HorizontalChange
        Dim YY As Double = e.VerticalChange

        Canvas.SetLeft(RectBox, Canvas.GetLeft(RectBox) + XX)
        Canvas.SetTop(RectBox, Canvas.GetTop(RectBox) + YY)
        Canvas.SetLeft(Mbox, Canvas.GetLeft(RectBox))
        Canvas.SetTop(Mbox, Canvas.GetTop(RectBox))
    End Sub

    ''' <summary>
    ''' Same zoom as Mbox_PreviewMouseWheel, for when the drag overlay covers the box and receives
    ''' the wheel.
    ''' </summary>
    Private Sub RectBox_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)
        Mbox.Width = IIf(e.Delta > 0, IIf(Mbox.Width < 4096, Mbox.Width + 步进, 4096), IIf(Mbox.Width > 64, Mbox.Width - 步进, 64))
        Mbox.Height = IIf(e.Delta > 0, IIf(Mbox.Height < 4096, Mbox.Height + 步进, 4096), IIf(Mbox.Height > 64, Mbox.Height - 步进, 64))
        RectBox.Width = Mbox.Width
        RectBox.Height = Mbox.Height
        Dim N As Point = e.GetPosition(Mbox)
        Dim M As Point
        M.X = Canvas.GetTop(Mbox) - N.X / Mbox.Width * 步进
        M.Y = Canvas.GetLeft(Mbox) - N.Y / Mbox.Height * 步进
        If e.Delta > 0 Then
            Canvas.SetTop(Mbox, Canvas.GetTop(Mbox) - N.Y / Mbox.Height * 步进)
            Canvas.SetLeft(Mbox, Canvas.GetLeft(Mbox) - N.X / Mbox.Width * 步进)
        Else
            Canvas.SetTop(Mbox, Canvas.GetTop(Mbox) + N.Y / Mbox.Height * 步进)
            Canvas.SetLeft(Mbox, Canvas.GetLeft(Mbox) + N.X / Mbox.Width * 步进)
        End If
        Canvas.SetTop(RectBox, Canvas.GetTop(Mbox))
        Canvas.SetLeft(RectBox, Canvas.GetLeft(Mbox))

        曲组.ForEach(Sub(x) x.S.比例 = Mbox.Width / 1024)
        图组.ForEach(Sub(x) x.S.比例 = Mbox.Width / 1024)
    End Sub

    Private Sub 空心_Click(sender As Object, e As RoutedEventArgs)
    End Sub

    ''' <summary>
    ''' The colour is taken from 总色 at the combo's index, since the items were added in 总色's order;
    ''' the current opacity is reapplied too.
    ''' </summary>
    Private Sub 主颜色_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        解.单元.文字颜色 = New SolidColorBrush(总色(主颜色.SelectedIndex).色彩)
        解.单元.文字透明 = 主透明.Value
        主.M = 解.单元
        主.SetT()
    End Sub

    Private Sub 主透明_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        解.单元.文字透明 = 主透明.Value
        主.M = 解.单元
        主.SetT()
    End Sub

    Private Sub 拖动_Click(sender As Object, e As RoutedEventArgs)
    End Sub

    ''' <summary>
    ''' Centres the box in its container. Example: a container 1200 wide and a box 1024 wide give a
    ''' left of 88.
    ''' </summary>
    Private Sub Mbor_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        Canvas.SetTop(Mbox, (Mbor.ActualHeight - Mbox.Height) / 2)
        Canvas.SetLeft(Mbox, (Mbor.ActualWidth - Mbox.Width) / 2)
    End Sub

    ''' <summary>
    ''' The index is valid in MyFlib because both lists were filled together; choosing a font
    ''' switches the unit back to the plain character state.
    ''' </summary>
    Private Sub 主字体_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If 主字体.SelectedIndex >= 0 Then
            解.单元.字体 = MyFlib(主字体.SelectedIndex).Font
            解.单元.状态 = 模板.内容类型.汉字
            设置文本()
        End If


    End Sub
    ''' <summary>
    ''' Keeps only families that have a zh-cn name and lists that name. 主字体 and MyFlib get one entry
    ''' per family, in the same order.
    ''' </summary>
    Private Sub 系统字体()
        MyFlib.Clear()
        For Each f As FontFamily In Fonts.SystemFontFamilies
            Dim familyNames As LanguageSpecificStringDictionary = f.FamilyNames
            If familyNames.ContainsKey(XmlLanguage.GetLanguage("zh-cn")) Then
                Dim fontName As String = Nothing
                If familyNames.TryGetValue(XmlLanguage.GetLanguage("zh-cn"), fontName) Then
                    主字体.Items.Add(fontName)
                    MyFlib.Add(New MyFont With {.Name = fontName, .Font = f})
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Moves the correction handle and stores its offset as a fraction of 1024, mirrored into the
    ''' opposite sides. Example: left 102.4 and top 0 give (0.1, 0, -0.1, 0).
    ''' </summary>
    Private Sub 矫正器_DragDelta(sender As Object, e As DragDeltaEventArgs)
        Dim X As Double = e.HorizontalChange
        Dim Y As Double = e.VerticalChange
        Canvas.SetLeft(矫正器, Canvas.GetLeft(矫正器) + X)
        Canvas.SetTop(矫正器, Canvas.GetTop(矫正器) + Y)
        解.单元.位移 = New Thickness(Canvas.GetLeft(矫正器) / 1024, Canvas.GetTop(矫正器) / 1024, -Canvas.GetLeft(矫正器) / 1024, -Canvas.GetTop(矫正器) / 1024)
        主.M.位移 = 解.单元.位移
        主.SetWY()
    End Sub

    ''' <summary>
    ''' Picks an image under Img; an empty path means the dialog was cancelled. The picture becomes
    ''' both the card image and the parse image, and the unit switches to the image state.
    ''' </summary>
    Private Sub 图片_Click(sender As Object, e As RoutedEventArgs)
        Dim fi As New Ford
        Dim Path As String = fi.GetAs(AppDomain.CurrentDomain.BaseDirectory & "Img", "图片文件 (*.png)|*.png|图片文件 (*.jpg)|*.jpg|图片文件 (*.jpeg)|*.jpeg")
        If Path = "" Then Return
        解.单元.卡片.图片 = Path
        解.单元.卡片.解析.图像 = Path
        解.单元.状态 = 模板.内容类型.汉字图片
        主.M = 解.单元
        主.SetCon("")
    End Sub

    ''' <summary>
    ''' Opens the handwriting selector modally at the address that 替换.手写入址 gives for the card's
    ''' character; the pick arrives in 手选_返回指令.
    ''' </summary>
    Private Sub 手写_Click(sender As Object, e As RoutedEventArgs)
        Dim L = 替换.手写入址(0, 主.M.卡片.汉字, 0)
        手选.大编号 = L
        手选.事件 = 手写字选择器.版本.新版210522
        手选.ShowDialog()
    End Sub

    ''' <summary>
    ''' Loads the first family found in the chosen TTF file; an empty path means the dialog was
    ''' cancelled.
    ''' </summary>
    Private Sub 加载_Click(sender As Object, e As RoutedEventArgs)
        Dim fi As New Ford
        Dim Path As String = fi.GetAs(AppDomain.CurrentDomain.BaseDirectory & "Fonts", "字体文件 (*.TTF)|*.TTF")
        If Path = "" Then Return
        Dim F As FontFamily = Fonts.GetFontFamilies(Path).ElementAtOrDefault(0)
        解.单元.字体 = F
        解.单元.状态 = 模板.内容类型.汉字
        设置文本()
    End Sub

    ''' <summary>
    ''' 信息 holds a Card as JSON. Only its handwriting image and vector are copied, and the unit
    ''' switches to the handwriting state. JSON that fails to parse is traced, and the unit is left
    ''' as it was.
    ''' </summary>
    Private Sub 手选_返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)

        Dim S = 内容.信息
        Try
            Dim MM As Card = JsonConvert.DeserializeObject(Of Card)(S)
            解.单元.卡片.手写.图像 = MM.手写.图像
            解.单元.卡片.手写.矢量 = MM.手写.矢量
            解.单元.状态 = 模板.内容类型.汉字手写
            设置文本()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' The slider is a percentage of the 900 base size. Example: 80 gives 720.
    ''' </summary>
    Private Sub 主字号_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        Try
            Dim N As Double = 主字号.Value / 100
            解.单元.字号 = 900 * N
            主.M = 解.单元
            主.SetT()
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' A new character clears the vectors and reloads, then lists that character's saved entries.
    ''' </summary>
    Private Sub 主字_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            新建()
            GetZi()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current annotation. Key points and the border are hidden so they stay out of the
    ''' image. 主区域 is rendered to a PNG in a folder named after the character, or its stroke name in
    ''' the stroke state, and 解 is then encoded into that PNG. Stroke files get a leading '-', which
    ''' makes their numeric names negative; GetZi uses the sign to tell the two kinds apart.
    ''' </summary>
    Private Sub 确认_Click(sender As Object, e As RoutedEventArgs)
        图组.ForEach(Sub(x) x.关键点(False))
        曲组.ForEach(Sub(x) x.关键点(False))
        Dim dirPath As String = AppDomain.CurrentDomain.BaseDirectory + "Fonts\解析字\" & IIf(解.单元.状态 = 模板.内容类型.汉字笔画, 替换.汉字转笔画(解.单元.卡片.汉字), 解.单元.卡片.汉字) & "\"
        Dim fi As New Ford
        fi.BulidMoreFord(dirPath)

        Dim F As String = IIf(解.单元.状态 = 模板.内容类型.汉字笔画, "-", "") & Unix.Unix(0) & ".png"
        主.无边 = Visibility.Collapsed
        Dim Bmp As New GridToBmp
        Bmp.RenderVisaulToBitmap(dirPath + F, 主区域, 300)
        GetZi()
        Try
            EXIF.Img.写PNG(dirPath + F, 数据.Json.编码(解))
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
        主.无边 = Visibility.Visible
    End Sub
    ''' <summary>
    ''' Rebuilds the tile strip. File names must parse as whole numbers. The stroke state shows
    ''' names ≤ 0 and other states show names ≥ 0, so 0 shows in both. A name that does not parse
    ''' throws, and the outer Try then ends the listing without adding the new-entry tile.
    ''' </summary>
    Private Sub GetZi()
        Try
            ' Activated can run before the tile panel exists.
            If IsNothing(Wbox) Then Return
            Dim fi As New Ford
            Wbox.Children.Clear()
            If 解.单元.卡片.汉字 <> "" Then
                汉字 = 解.单元.卡片.汉字
                Dim dir As String = AppDomain.CurrentDomain.BaseDirectory + "Fonts\解析字\" & IIf(解.单元.状态 = 模板.内容类型.汉字笔画, 替换.汉字转笔画(解.单元.卡片.汉字), 解.单元.卡片.汉字)
                fi.BulidMoreFord(dir)
                Dim DL = fi.GetAllFF(dir, True)
                Dim index As Integer = 0
                For Each 文件 In DL
                    If 文件.Extension.ToLower = ".png" Then
                        Dim ID As Long = CLng(文件.Name.Replace(文件.Extension, ""))
                        If 解.单元.状态 = 模板.内容类型.汉字笔画 Then
                            If ID > 0 Then
                                Continue For
                            End If
                        Else
                            If ID < 0 Then
                                Continue For
                            End If
                        End If

                        Dim DD = New ED_DWB
                        DD.指令串 = "使用此解析数据"
                        AddHandler DD.指令, AddressOf PD_指令
                        AddHandler DD.MouseLeave, AddressOf EDDWB_MouseLeave
                        DD.操作 = DragZoom.弹性放大
                        ' 编号 is the tile's position in the strip; M.编号 keeps the file's number.
                        DD.编号 = index
                        DD.M.编号 = ID
                        DD.M.尺寸 = New Size(100, 100)
                        DD.Margin = New Thickness(5)
                        DD.Background = New SolidColorBrush(Color.FromRgb(255, 255, 255))
                        DD.M.底格 = New DLineS() With {.Name = "方格"}
                        DD.M.边框 = New Thickness(1)
                        DD.M.状态 = 模板.内容类型.汉字图片
                        DD.M.卡片.图片 = 文件.FullName
                        DD.M.卡片.解析.图像 = 文件.FullName
                        DD.M.卡片.解析.数据 = ""
                        DD.SetCon()
                        DD.SetSize()
                        DD.SetBD()
                        DD.Width = 100
                        DD.Height = 100
                        Wbox.Children.Add(DD)
                        index += 1
                    End If
                Next
            End If

            ' Last tile: an icon button that starts a fresh annotation through 新建 on mouse up.
            Dim DWB = New DWB
            AddHandler DWB.MouseEnter, AddressOf DWB_MouseEnter
            AddHandler DWB.MouseLeave, AddressOf DWB_MouseLeave
            AddHandler DWB.PreviewMouseUp, AddressOf DWB_PreviewMouseLeftButtonUp

            With DWB.M
                .Id = 10000
                .尺寸 = New Size(100, 100)
                .底格 = New DLineS() With {.Name = "方格"}
                .字号 = 45
                .字体 = 模板.字体库.M图标
                .卡片.汉字 = 替换.图标输入("F055")
                .边框 = New Thickness(1)
            End With

            DWB.Margin = New Thickness(5)
            DWB.SetCon("")
            DWB.SetSize(False)
            DWB.SetBD()
            Wbox.Children.Add(DWB)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DWB_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Dim L = CType(sender, ED_DWB).M
    End Sub

    Private Sub PD_指令(C As 模板.操作类型, I As Long)
        Select Case C
            Case 模板.操作类型.删除字卡, 模板.操作类型.删除 ' 删除 is what a tile's frame delete (ED_Drag.DelBtn) sends.
                Dim M As New 寻址.解析
                M.字序 = CInt(I)
                M.汉字 = IIf(解.单元.状态 = 模板.内容类型.汉字笔画, 替换.汉字转笔画(解.单元.卡片.汉字), 解.单元.卡片.汉字)
                Dim R = Msg.询问("是否要删除该解析数据?", 200, Nothing, 14)
                If R = False Then Return

                Try
                    Dim di = M.图像()
                    File.Delete(di)
                    Dim w As New 手写字选择器.文操()
                    w.文件 = di
                    AddHandler w.返回, AddressOf 操_返回
                    ThreadPool.QueueUserWorkItem(Sub() Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.SystemIdle, New Action(Sub() w.存在())))
                Catch ex As Exception
                    Trace.WriteLine(ex.ToString)
                End Try
                新建()
            ' Read: loads the entry's PNG metadata into 解 for editing. Empty metadata is only
            ' traced; "{}" means the file holds no parse, and it is deleted.
            Case 模板.操作类型.读取条目
                Try
                    Dim F = CStr(I) + ".Png"
                    Dim PATH As String = AppDomain.CurrentDomain.BaseDirectory + "Fonts\解析字\" & IIf(解.单元.状态 = 模板.内容类型.汉字笔画, 替换.汉字转笔画(解.单元.卡片.汉字), 解.单元.卡片.汉字) & "\" & F
                    Dim DD = EXIF.Img.读PNG(PATH)
                    If DD <> "" Then
                        If DD = "{}" Then
                            Trace.WriteLine("当前解析字不存在")
                            删除(PATH)
                        Else
                            ' The text passes through 替换.UT转汉字 before JSON parsing. 解 is replaced
                            ' whole, and 载入 rebuilds the controls from it.
                            Dim MD = 替换.UT转汉字(DD)
                            解 = JsonConvert.DeserializeObject(Of 解析字)(MD)
                            载入()
                        End If
                    Else
                        Trace.WriteLine("无法获取该解析信息")
                    End If

                Catch ex As Exception
                    Trace.WriteLine(ex.ToString)
                End Try
            ' Applying copies the decoded JSON and image path into the unit's card. The unit is
            ' sent to the owner under this window's 编号, and the window is hidden rather than
            ' closed. 有底字 is what a tile's 使用此解析数据 button (ED_Drag.左按钮) sends.
            Case 模板.操作类型.确认解析, 模板.操作类型.使用解析, 模板.操作类型.有底字
                Dim F = CStr(I) + ".Png"
                Dim PATH As String = AppDomain.CurrentDomain.BaseDirectory + "Fonts\解析字\" & IIf(解.单元.状态 = 模板.内容类型.汉字笔画, 替换.汉字转笔画(解.单元.卡片.汉字), 解.单元.卡片.汉字) & "\" & F
                Dim DD = EXIF.Img.读PNG(PATH)
                If DD <> "" Then
                    If DD = "{}" Then
                        Trace.WriteLine("当前解析字不存在")
                        删除(PATH)
                    Else
                        Dim MD = 替换.UT转汉字(DD)
                        Trace.WriteLine("明文：：：：：" + MD)
                        解.单元.卡片.解析.数据 = MD
                        解.单元.卡片.图片 = PATH
                        解.单元.卡片.解析.图像 = PATH
                        ' Only the vectors are taken from the stored parse; the unit under edit
                        ' keeps its own settings, now pointing at this file.
                        Dim JSON = JsonConvert.DeserializeObject(Of 解析字)(MD)
                        解.矢量 = JSON.矢量
                        Trace.WriteLine(1)
                        Dim Y = New 模板.事件内容
                        Y.编号 = 编号
                        Y.信息 = JsonConvert.SerializeObject(解.单元)
                        Trace.WriteLine(2)

                        ' The owner receives the unit, whose card now carries the parse JSON and
                        ' image path.
                        RaiseEvent 返回指令(模板.单元事件.文素转换, Y)
                        Me.Hide()
                    End If
                Else
                    Trace.WriteLine("无法获取该解析信息")
                End If


        End Select
        Return
    End Sub

    ''' <summary>
    ''' A False result from the existence check rebuilds the tiles.
    ''' </summary>
    Private Sub 操_返回(s As Boolean)
        If s = False Then
            GetZi()
        End If
    End Sub
    ''' <summary>
    ''' Deletes a file and rebuilds the tiles; a failure is dropped, and the tiles are left as they
    ''' were.
    ''' </summary>
    Private Sub 删除(F As String)
        Try
            File.Delete(F)
            GetZi()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds rows and controls from 解, returning early until the list panel exists. Rows start
    ''' not current and use the same label rules as Tu_返回指令. Text and curve controls take the
    ''' vector's visibility, and shape controls load through 图形载入. The controls hold the vector
    ''' objects of 解.矢量 themselves, not copies. An error ends the loop quietly and keeps what was
    ''' built so far.
    ''' </summary>
    Public Sub 载入()

        Try
            If IsNothing(列表组) Then Return
            列表.Clear()
            列表组.Children.Clear()
            曲组.Clear()
            图组.Clear()
            文组.Clear()
            图形组.Children.Clear()
            文本组.Children.Clear()
            ' Realigns the drag overlay with the glyph box.
            Canvas.SetLeft(RectBox, Canvas.GetLeft(Mbox))
            Canvas.SetTop(RectBox, Canvas.GetTop(Mbox))

            For i As Integer = 0 To 解.矢量.Count - 1
                Dim DD As 模板.矢量 = 解.矢量(i)
                Dim LI1 = New SignLi With {.类型 = 类图转换(DD.类型), .当前 = True, .编号 = DD.编号, .Height = 39, .解析 = True}
                LI1.当前 = False
                ' Text rows are typed IsStr, and all others InStr.
                LI1.T.Type = IIf(DD.类型 = 模板.矢量.图形.文本, "IsStr", "InStr")
                LI1.T.Content = IIf(DD.类型 = 模板.矢量.图形.标示 Or DD.类型 = 模板.矢量.图形.文本, DD.文本, IIf(DD.类型 = 模板.矢量.图形.角度, DD.文本 + "°", DD.矢量))
                LI1.T.Show = IIf(DD.可见 = Visibility.Visible, True, False)
                LI1.赋值()


                AddHandler LI1.返回指令, AddressOf LI_返回指令
                列表.Add(LI1)
                列表组.Children.Add(LI1)
                Select Case DD.类型
                    Case 模板.矢量.图形.文本
                        Dim M = New 文本框
                        M.S = DD
                        AddHandler M.返回指令, AddressOf Tu_返回指令
                        文组.Add(M)
                        文本组.Children.Add(M)
                        M.载入()
                        M.Visibility = DD.可见
                    Case 模板.矢量.图形.曲线
                        Dim M = New 多曲线
                        M.S = DD
                        AddHandler M.返回指令, AddressOf Tu_返回指令
                        曲组.Add(M)
                        图形组.Children.Add(M)
                        M.载入()
                        M.Visibility = DD.可见
                    Case Else
                        Dim M = New 矢量画
                        M.S = DD
                        AddHandler M.返回指令, AddressOf Tu_返回指令
                        图组.Add(M)
                        图形组.Children.Add(M)
                        M.图形载入()
                End Select
            Next
            主.M = 解.单元
            设置文本()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Starts a blank annotation for the character in 主字: vectors cleared, size back to 900,
    ''' correction offset zeroed, then controls rebuilt.
    ''' </summary>
    Public Sub 新建()
        解.矢量.Clear()
        Dim M = 解.单元
        M.卡片.汉字 = (主字.Text.Trim)
        M.字号 = 900
        M.位移 = New Thickness(0)
        载入()
    End Sub

    ''' <summary>
    ''' Entry point for the owner. When the text actually changes, 主字_TextChanged also runs 新建 and
    ''' GetZi.
    ''' </summary>
    Public Sub 新字(字 As String)
        主字.Text = 字
        新建()
    End Sub
    ''' <summary>
    ''' Handles the new-entry tile.
    ''' </summary>
    Private Sub DWB_PreviewMouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        新建()
    End Sub

    Private Sub DWB_MouseEnter(sender As Object, e As MouseEventArgs)
        CType(sender, DWB).Background = 颜色.淡红笔刷
    End Sub

    Private Sub DWB_MouseLeave(sender As Object, e As MouseEventArgs)
        CType(sender, DWB).Background = 颜色.白色笔刷
    End Sub

    ''' <summary>
    ''' A tile hides its drag controls when the pointer leaves it.
    ''' </summary>
    Private Sub EDDWB_MouseLeave(sender As Object, e As MouseEventArgs)
        CType(sender, ED_DWB).隐藏拖动()
    End Sub

    ''' <summary>
    ''' Example: index 3 gives a width of 2 px.
    ''' </summary>
    Private Sub 主线号_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        解.单元.线框 = (主线号.SelectedIndex + 1) * 0.5
        设置文本()
    End Sub


    ''' <summary>
    ''' Unless 关闭 is True, closing is cancelled and the window hidden, so the owner can show the
    ''' same instance again.
    ''' </summary>
    Private Sub Me_Closing(sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If 关闭 = False Then
            MyBase.Hide()
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Only in the stroke state does a click on the character open the radical selector, modally;
    ''' its result comes back through UL_返回指令.
    ''' </summary>
    Private Sub 主字_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Try
            Select Case 解.单元.状态
                Case 模板.内容类型.汉字笔画
                    Dim L = New 部首选择器
                    AddHandler L.返回指令, AddressOf UL_返回指令
                    L.关闭 = True
                    L.标记号 = 解.单元.编号
                    L.事件 = IIf(指令 = 26, 28, 29)
                    L.信息 = JsonConvert.SerializeObject(解.单元)
                    L.SetBi()
                    L.ShowDialog()
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the chosen character into 主字, which raises 主字_TextChanged.
    ''' </summary>
    Private Sub UL_返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        Dim DWB = JsonConvert.DeserializeObject(Of 模板.单元)(内容.信息)
        主字.Text = DWB.卡片.汉字
    End Sub

    ''' <summary>
    ''' A right-click anywhere clears the top flag on every control.
    ''' </summary>
    Private Sub 解析设置器_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseRightButtonUp
        图组.ForEach(Sub(X) X.置顶 = False)
        曲组.ForEach(Sub(X) X.置顶 = False)
        文组.ForEach(Sub(X) X.置顶 = False)
    End Sub
End Class
