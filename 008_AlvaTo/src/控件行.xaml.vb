' Shows one entry (a 单行 record) as a WPF list row with a type icon, a display name, lock and hide
' toggles, and move and delete buttons. Callers fill 行 and then call 设置, which defers 赋值 to the UI
' dispatcher. 当选 paints the row as selected or not, and the flag it stores decides which colour an
' unchecked toggle gets when it is later clicked. Each user action serializes 行 to JSON and raises
' 返回指令 with the row's 编号 and an event kind, so reordering, deleting and renaming are carried out
' by whoever listens.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class 控件行
    ''' <summary>
    ''' Set only by 当选. 锁定_Click and 隐藏_Click read it to choose black or white for a toggle that has
    ''' just been unchecked.
    ''' </summary>
    Private 当前行 As Boolean = False
    Public Property 行 As New 单行
    Public Event 返回指令(指令 As RalnoLio.模板.单元事件, 内容 As RalnoLio.模板.事件内容)
    Public Sub 设置()
        ' A thread-pool item posts the work back to the dispatcher, so 赋值 runs later and
        ' asynchronously. Controls read straight after 设置 can still hold their old values.
        System.Threading.ThreadPool.QueueUserWorkItem(Sub() Call fs())
    End Sub
    Private Sub fs()
        ' SystemIdle priority holds the assignment until the dispatcher has no higher-priority
        ' work left, such as layout or input.
        Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.SystemIdle, New Action(Sub() 赋值()))
    End Sub
    ''' <summary>
    ''' Must run on the UI thread. Setting IsChecked here does not raise Click, so the toggles are
    ''' only recoloured by 当选 or by the click handlers.
    ''' </summary>
    Public Sub 赋值()
        Call 图标()
        数据.Text = 行.名称
        锁定.IsChecked = 行.锁定
        隐藏.IsChecked = 行.隐藏
    End Sub
    Public Sub 当选(T As Boolean)
        当前行 = T
        If T = True Then
            当前行 = True
            MainGrid.Background = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.配色34_2)
            类标.Foreground = CyvoTo.颜色.黑色笔刷
            内容.Foreground = CyvoTo.颜色.黑色笔刷
            置顶.Foreground = CyvoTo.颜色.黑色笔刷
            向上.Foreground = CyvoTo.颜色.黑色笔刷
            向下.Foreground = CyvoTo.颜色.黑色笔刷
            置底.Foreground = CyvoTo.颜色.黑色笔刷
            删除.Foreground = CyvoTo.颜色.黑色笔刷
            ' A checked toggle gets the 配色34_0 brush in both branches, so its "on" look does not
            ' depend on selection.
            If 隐藏.IsChecked = True Then
                隐藏.Foreground = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.配色34_0)
            Else
                隐藏.Foreground = CyvoTo.颜色.黑色笔刷
            End If
            If 锁定.IsChecked = True Then
                锁定.Foreground = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.配色34_0)
            Else
                锁定.Foreground = CyvoTo.颜色.黑色笔刷
            End If
        Else
            当前行 = False
            MainGrid.Background = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.配色34_3)
            类标.Foreground = CyvoTo.颜色.白色笔刷
            内容.Foreground = CyvoTo.颜色.白色笔刷
            置顶.Foreground = CyvoTo.颜色.白色笔刷
            向上.Foreground = CyvoTo.颜色.白色笔刷
            向下.Foreground = CyvoTo.颜色.白色笔刷
            置底.Foreground = CyvoTo.颜色.白色笔刷
            删除.Foreground = CyvoTo.颜色.白色笔刷
            If 隐藏.IsChecked = True Then
                隐藏.Foreground = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.配色34_0)
            Else
                隐藏.Foreground = CyvoTo.颜色.白色笔刷
            End If
            If 锁定.IsChecked = True Then
                锁定.Foreground = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.配色34_0)
            Else
                锁定.Foreground = CyvoTo.颜色.白色笔刷
            End If
        End If
    End Sub
    ''' <summary>
    ''' Maps the control type to an icon glyph code. 图片框 and 页码 share one glyph, and 单元格 shares its
    ''' glyph with Case Else, so any unlisted type shows the 单元格 icon.
    ''' </summary>
    Private Sub 图标()
        Select Case 行.类型
            Case RalnoLio.模板.控件类型.文本框
                类标.Content = CyvoTo.替换.图标输入("F2E8")
            Case RalnoLio.模板.控件类型.格式化框
                类标.Content = CyvoTo.替换.图标输入("F30E")
            Case RalnoLio.模板.控件类型.时间框
                类标.Content = CyvoTo.替换.图标输入("F305")
            Case RalnoLio.模板.控件类型.图片框
                类标.Content = CyvoTo.替换.图标输入("F306")
            Case RalnoLio.模板.控件类型.代码框
                类标.Content = CyvoTo.替换.图标输入("F32C")
            Case RalnoLio.模板.控件类型.页码
                类标.Content = CyvoTo.替换.图标输入("F306")
            Case RalnoLio.模板.控件类型.单元格
                类标.Content = CyvoTo.替换.图标输入("F319")
            Case Else
                类标.Content = CyvoTo.替换.图标输入("F319")
        End Select
    End Sub
    Private Sub 删除_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)

        ' 删除控件 is raised only when the confirmation returns True. The row never removes itself.
        If MoluControls.Msg.询问("删除后将无法恢复，是否继续删除", 200, Nothing, 14) = True Then
            Dim C As New RalnoLio.模板.事件内容
            C.编号 = 行.编号
            ' 编号 is sent apart from the JSON snapshot, so listeners can find the row without
            ' parsing 信息.
            C.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(行)
            RaiseEvent 返回指令(RalnoLio.模板.单元事件.删除控件, C)
        End If

    End Sub

    Private Sub 锁定_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)

    End Sub

    Private Sub 锁定_Click(sender As Object, e As RoutedEventArgs)
        Dim C As New RalnoLio.模板.事件内容
        行.锁定 = 锁定.IsChecked
        If 锁定.IsChecked = True Then
            锁定.Foreground = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.配色34_0)
        Else
            If 当前行 = True Then
                锁定.Foreground = CyvoTo.颜色.黑色笔刷
            Else
                锁定.Foreground = CyvoTo.颜色.白色笔刷
            End If
        End If
        C.编号 = 行.编号
        C.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(行)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.控件锁定状态变化, C)
    End Sub

    Private Sub 内容_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)

        Dim C As New RalnoLio.模板.事件内容
        C.编号 = 行.编号
        C.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(行)
        ' A single click asks the listener to rename. A double click instead opens the inline 输入
        ' editor.
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.重命名, C)
    End Sub
    Private Sub 置顶_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)

        Dim C As New RalnoLio.模板.事件内容
        C.编号 = 行.编号
        C.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(行)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.控件置顶, C)
    End Sub
    Private Sub 向上_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)

        Dim C As New RalnoLio.模板.事件内容
        C.编号 = 行.编号
        C.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(行)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.控件上移, C)
    End Sub

    Private Sub 向下_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)

        Dim C As New RalnoLio.模板.事件内容
        C.编号 = 行.编号
        C.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(行)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.控件下移, C)

    End Sub

    Private Sub 置底_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)

        Dim C As New RalnoLio.模板.事件内容
        C.编号 = 行.编号
        C.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(行)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.控件置底, C)

    End Sub

    Private Sub 置顶_MouseEnter(sender As Object, e As MouseEventArgs)

    End Sub

    Private Sub 向上_MouseEnter(sender As Object, e As MouseEventArgs)

    End Sub

    Private Sub 向下_MouseEnter(sender As Object, e As MouseEventArgs)

    End Sub

    Private Sub 置底_MouseEnter(sender As Object, e As MouseEventArgs)

    End Sub

    Private Sub 隐藏_Click(sender As Object, e As RoutedEventArgs)
        Dim C As New RalnoLio.模板.事件内容
        行.隐藏 = 隐藏.IsChecked
        If 隐藏.IsChecked = True Then
            隐藏.Foreground = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.配色34_0)
        Else
            If 当前行 = True Then
                隐藏.Foreground = CyvoTo.颜色.黑色笔刷
            Else
                隐藏.Foreground = CyvoTo.颜色.白色笔刷
            End If
        End If
        C.编号 = 行.编号
        C.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(行)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.控件状态变化, C)
    End Sub

    Private Sub 内容_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        输入.Visibility = Visibility
    End Sub

    Private Sub 输入_GotFocus(sender As Object, e As RoutedEventArgs) Handles 输入.GotFocus

    End Sub

    ''' <summary>
    ''' Hides the editor and refreshes 数据 from 行.名称. 输入_TextChanged has already stored the typed
    ''' text in 自定义, and 控件改名 then reports the result.
    ''' </summary>
    Private Sub 输入_LostFocus(sender As Object, e As RoutedEventArgs) Handles 输入.LostFocus
        失去焦点()
        Dim C As New RalnoLio.模板.事件内容
        C.编号 = 行.编号
        C.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(行)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.控件改名, C)
    End Sub

    Private Sub 控件行_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseUp
        ' Runs on PreviewMouseUp, so it fires for a click on any child element before the child's
        ' own handlers.
        Focus()
    End Sub

    Public Sub 失去焦点()
        输入.Visibility = Visibility.Collapsed
        数据.Text = 行.名称
    End Sub

    Private Sub 输入_TextChanged(sender As Object, e As TextChangedEventArgs) Handles 输入.TextChanged
        行.自定义 = 输入.Text
    End Sub
    ''' <summary>
    ''' The record that 设置 displays and that every raised event serializes whole into 信息.
    ''' </summary>
    Public Class 单行
        Public Property 编号 As Long = 0
        Public Property 类型 As RalnoLio.模板.控件类型 = 0
        Public Property 内容 As String = ""
        Public Property 自定义 As String = ""
        Public Property 锁定 As Boolean = False
        Public Property 隐藏 As Boolean = False

        ''' <summary>
        ''' Declared without As, so it returns Object. For example, with 内容 "Title", a 自定义 of "
        ''' Head " gives "Head", and a 自定义 of "   " gives "Title".
        ''' </summary>
        Public Function 名称()
            If 自定义.Trim = "" Then
                Return 内容
            Else
                Return 自定义.Trim
            End If
        End Function

    End Class

End Class
