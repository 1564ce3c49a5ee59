' Keeps a WPF panel of 控件行 rows in step with the 控件库 list of the template M, one row per 编号, and
' passes row commands on to the host. 刷新列表 updates existing rows in place, adds rows for new
' entries, drops rows whose entry is gone and can select the row for a given id. 重载列表 instead
' discards every row and rebuilds from scratch. Each row's caption is taken from the entry's JSON
' 数据, read according to its 类型. Row events arrive at 接收指令, which handles 重命名 itself and raises
' 返回指令 for everything else; 滚动 brings a chosen row into view.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Shapes

Imports RalnoLio
Imports RalnoLio.模板

Imports Newtonsoft.Json

Public Class 操作技巧
    ''' <summary>
    ''' The template whose 控件库 the list mirrors; both refresh methods read it, and the two-argument
    ''' 刷新列表 replaces it.
    ''' </summary>
    Public Property M As New 模板

    ''' <summary>
    ''' Rows currently shown in Wbox, matched to 控件库 entries by 编号; rows are added here and to Wbox
    ''' together so the two stay aligned.
    ''' </summary>
    Private 控件组 As New List(Of 控件行)

    ''' <summary>
    ''' Raised for every row command except 重命名, which is handled inside this control.
    ''' </summary>
    Public Event 返回指令(指令 As 单元事件, 内容 As 事件内容)

    Private Sub 操作技巧_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    End Sub

    Public Sub 刷新列表(Kid As Long, Optional 选中 As Boolean = True)
        ' An element that fails is logged and skipped, and the rest are still refreshed. Any other
        ' exception ends the refresh silently.
        Try
            M.控件库.ForEach(Sub(x As 控件)
                                 Try
                                 Dim l As Integer = 控件组.FindIndex(Function(Y) Y.行.编号 = x.编号)
                                 ' Inside the lambda this local M shadows the template property,
                                 ' so M here is always a row, never the template.
                                 Dim M As New 控件行
                                 If l < 0 Then
                                     ' Only newly created rows get their id, type, fixed 32-unit
                                     ' height and handler, so a reused row is never subscribed
                                     ' twice.
                                     M.Height = 32
                                     M.行.编号 = x.编号
                                     M.行.类型 = x.类型
                                     AddHandler M.返回指令, AddressOf 接收指令
                                     控件组.Add(M)
                                     Wbox.Children.Add(M)
                                 Else
                                     M = 控件组.Item(l)
                                 End If
                                 M.行.锁定 = x.锁定
                                 M.行.隐藏 = x.隐藏
                                 M.行.自定义 = x.名称
                                 Select Case x.类型
                                     Case 控件类型.文字格
                                         Dim j As 行 = JsonConvert.DeserializeObject(Of 行)(x.数据)
                                         ' When the stored text is empty, the type's own label is
                                         ' shown instead, e.g. an empty 文字格 reads "文字格".
                                         M.行.内容 = IIf(j.内容 = "", "文字格", j.内容)
                                     Case 控件类型.笔顺格
                                         Dim j As 笔顺 = JsonConvert.DeserializeObject(Of 笔顺)(x.数据)
                                         M.行.内容 = IIf(j.单字 = "", "笔顺格", j.单字)
                                     Case 控件类型.多边形
                                         Dim j As 图元 = JsonConvert.DeserializeObject(Of 图元)(x.数据)
                                         M.行.内容 = j.类型.ToString
                                     Case 控件类型.矢量图
                                         Dim j As 图元 = JsonConvert.DeserializeObject(Of 图元)(x.数据)
                                         M.行.内容 = "矢量图"
                                     Case 控件类型.图片
                                         Dim j As 图片 = JsonConvert.DeserializeObject(Of 图片)(x.数据)
                                         ' 图源 is resolved to an absolute path first, and only the
                                         ' file name part is shown.
                                         M.行.内容 = IO.Path.GetFileName(CyvoTo.寻址.绝对地址(j.图源))
                                     Case 控件类型.文本框
                                         Dim j As 文本 = JsonConvert.DeserializeObject(Of 文本)(x.数据)
                                         M.行.内容 = IIf(j.内容 = "", "文本框", j.内容)
                                     Case 控件类型.模块
                                         Dim j As 模块 = JsonConvert.DeserializeObject(Of 模块)(x.数据)
                                         M.行.内容 = IIf(j.参.内容 = "", "模块", j.参.内容)
                                 End Select
                                 ' Pushes the updated 行 values into the row's display.
                                 M.设置()
                                 Catch ex As Exception
                                     Trace.WriteLine(ex.ToString)
                                 End Try
                             End Sub)
            控件组.ToList().ForEach(Sub(x As 控件行)
                                        ' A row whose 编号 no longer appears in 控件库 is taken off the
                                        ' panel and out of the list.
                                        If M.控件库.FindIndex(Function(y) y.编号 = x.行.编号) < 0 Then
                                            Wbox.Children.Remove(x)
                                            控件组.Remove(x)
                                        End If
                                        If 选中 Then

                                            Select Case x.行.类型
                                                Case 控件类型.模块
                                                    ' Module rows are matched against the group id
                                                    ' derived from Kid, not against Kid itself, so
                                                    ' selecting any member of a group selects its module
                                                    ' row.
                                                    Dim 组编号 As Long = (New CyvoTo.数据.编号).分组(Kid, 1)
                                                    If x.行.编号 = 组编号 Then
                                                        滚动(x.TranslatePoint(New Point(0, 0), Wbox).Y)
                                                        x.当选(True)
                                                    Else
                                                        x.当选(False)
                                                    End If
                                                Case Else
                                                    ' Every other row type is selected only when its 编号
                                                    ' equals Kid exactly; all non-matching rows are
                                                    ' deselected.
                                                    If x.行.编号 = Kid Then
                                                        滚动(x.TranslatePoint(New Point(0, 0), Wbox).Y)
                                                        x.当选(True)
                                                    Else
                                                        x.当选(False)
                                                    End If
                                            End Select
                                        End If
                                    End Sub)

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Swaps in a new template, then refreshes with selection enabled.
    ''' </summary>
    Public Sub 刷新列表(Mo As 模板, Kid As Long)
        M = Mo
        刷新列表(Kid)
    End Sub

    ''' <summary>
    ''' Unlike 刷新列表, this clears every row first, so all rows are rebuilt. No row is selected, and
    ''' the image caption uses 图源 without resolving it first.
    ''' </summary>
    Public Sub 重载列表()
        控件组.Clear()
        Wbox.Children.Clear()
        M.控件库.ForEach(Sub(x As 控件)
                             Try
                                 ' After the clear, a match is found only when 控件库 holds the same
                                 ' 编号 twice; the later entry then overwrites the first one's row.
                                 Dim l As Integer = 控件组.FindIndex(Function(Y) Y.行.编号 = x.编号)
                                 Dim M As New 控件行
                                 If l < 0 Then
                                     M.Height = 32
                                     M.行.编号 = x.编号
                                     M.行.类型 = x.类型
                                     AddHandler M.返回指令, AddressOf 接收指令
                                     控件组.Add(M)
                                     Wbox.Children.Add(M)
                                 Else
                                     M = 控件组.Item(l)
                                 End If
                                 M.行.锁定 = x.锁定
                                 M.行.隐藏 = x.隐藏
                                 M.行.自定义 = x.名称
                                 Select Case x.类型
                                     Case 控件类型.文字格
                                         Dim j As 行 = JsonConvert.DeserializeObject(Of 行)(x.数据)
                                         M.行.内容 = IIf(j.内容 = "", "文字格", j.内容)
                                     Case 控件类型.笔顺格
                                         Dim j As 笔顺 = JsonConvert.DeserializeObject(Of 笔顺)(x.数据)
                                         M.行.内容 = IIf(j.单字 = "", "笔顺格", j.单字)
                                     Case 控件类型.多边形
                                         Dim j As 图元 = JsonConvert.DeserializeObject(Of 图元)(x.数据)
                                         M.行.内容 = j.类型.ToString
                                     Case 控件类型.矢量图
                                         Dim j As 图元 = JsonConvert.DeserializeObject(Of 图元)(x.数据)
                                         M.行.内容 = "矢量图"

                                     Case 控件类型.图片
                                         Dim j As 图片 = JsonConvert.DeserializeObject(Of 图片)(x.数据)
                                         M.行.内容 = IO.Path.GetFileName(j.图源)
                                     Case 控件类型.文本框
                                         Dim j As 文本 = JsonConvert.DeserializeObject(Of 文本)(x.数据)
                                         M.行.内容 = IIf(j.内容 = "", "文本框", j.内容)

                                     Case 控件类型.模块
                                         Dim j As 模块 = JsonConvert.DeserializeObject(Of 模块)(x.数据)
                                         M.行.内容 = IIf(j.参.内容 = "", "模块", j.参.内容)
                                 End Select
                                 M.设置()
                             Catch ex As Exception
                                 Trace.WriteLine(ex.ToString)
                             End Try


                         End Sub)
    End Sub

    ''' <summary>
    ''' Handles commands raised by the rows, either keeping them here or passing them upward.
    ''' </summary>
    Private Sub 接收指令(指令 As 单元事件, 内容 As 事件内容)
        Trace.WriteLine("接收指令==========" & 指令.ToString)
        Select Case 指令
            Case 单元事件.重命名
                ' The rename payload carries the row's id; that row is scrolled into view and
                ' selected, and every other row loses focus.
                Dim s As 控件行.单行 = JsonConvert.DeserializeObject(Of 控件行.单行)(内容.信息)
                控件组.ForEach(Sub(x As 控件行)
                                   If x.行.编号 <> s.编号 Then
                                       x.失去焦点()
                                   Else
                                       滚动(x.TranslatePoint(New Point(0, 0), Wbox).Y)
                                       x.当选(True)
                                   End If

                               End Sub)
            Case Else
                RaiseEvent 返回指令(指令, 内容)
        End Select

    End Sub
    ''' <summary>
    ''' Scrolls only when Y lies outside the visible band. With offset 100 and height 300, Y = 250
    ''' stays put, while Y = 450 scrolls so 450 becomes the top.
    ''' </summary>
    Private Sub 滚动(Y As Integer)
        Try
            Dim ss As Single = SBox.VerticalOffset
            If Y < ss Or Y > ss + SBox.ActualHeight Then
                SBox.ScrollToVerticalOffset(Y)
            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
