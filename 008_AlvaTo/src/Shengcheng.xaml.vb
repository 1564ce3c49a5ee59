' Offers export choices (single image, PDF list, multi-image) with a selectable output DPI, and
' passes each request to its owner through the 返回指令 event instead of exporting here. Each action
' copies the chosen DPI into 生成, serializes 生成 to JSON as the event payload, raises the matching
' 单元事件 and hides the window. Closing is cancelled and turned into a 返回预览 request, so the same
' window is hidden and shown again rather than destroyed. The DPI list is filled on load, and
' choices of 600 and above are checked against 版本.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Printing
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports CyvoTo
Imports RalnoLio.模板
Imports Newtonsoft.Json

Partial Public Class Shengcheng
Inherits FenmetraControls.WindowBase
    Property 版本 As 软件版本 = 软件版本.通用

    Event 返回指令(指令 As 单元事件, 内容 As 事件内容)

    ''' <summary>
    ''' Settings sent out with every command; within this class only its DPI is written.
    ''' </summary>
    Public 生成 As New 生成打印
    Dim Qli As New ObservableCollection(Of ComboLi)
    ''' <summary>
    ''' Built once when the window is created, so the start and screen DPI shown on activation are
    ''' the values read at that moment; only the generated DPI is appended later.
    ''' </summary>
    Dim Sdpi As String = "初始DPI：" & CyvoTo.打印纸.Dpi & "，屏幕DPI：" & RalnoLio.GridToBmp.getLogPiex & "，生成DPI："

    '图片导出
    Private Sub PNG_Click(sender As Object, e As RoutedEventArgs)
        生成.DPI = PrintDpi.SelectedValue
        Dim p As New 事件内容
        ' DPI is copied into 生成 before serializing so the JSON carries the current combo choice;
        ' every handler below keeps this order.
        p.信息 = JsonConvert.SerializeObject(生成)
        RaiseEvent 返回指令(单元事件.导出图片, p)
        Me.Hide()
    End Sub

    '输出PDF
    Private Sub PDF_Click(sender As Object, e As RoutedEventArgs)
        生成.DPI = PrintDpi.SelectedValue
        Dim p As New 事件内容
        p.信息 = JsonConvert.SerializeObject(生成)
        RaiseEvent 返回指令(单元事件.导出清单PDF, p)
        Me.Hide()
    End Sub

    '生成图片
    Private Sub Image_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs)
        生成.DPI = PrintDpi.SelectedValue
        Dim p As New 事件内容
        p.信息 = JsonConvert.SerializeObject(生成)
        RaiseEvent 返回指令(单元事件.导出图片, p)
        Me.Hide()
    End Sub
    '生成PDF
    Private Sub Image_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        生成.DPI = PrintDpi.SelectedValue
        Dim p As New 事件内容
        p.信息 = JsonConvert.SerializeObject(生成)
        RaiseEvent 返回指令(单元事件.导出清单PDF, p)
        Me.Hide()
    End Sub
    '多图导出
    Private Sub TIFFB_Click(sender As Object, e As RoutedEventArgs)
        生成.DPI = PrintDpi.SelectedValue
        Dim p As New 事件内容
        p.信息 = JsonConvert.SerializeObject(生成)
        RaiseEvent 返回指令(单元事件.多图生成, p)
        Me.Hide()
    End Sub
    '生成多图
    Private Sub TIFFP_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        生成.DPI = PrintDpi.SelectedValue
        Dim p As New 事件内容
        p.信息 = JsonConvert.SerializeObject(生成)
        RaiseEvent 返回指令(单元事件.多图生成, p)
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Cancelling the close keeps this instance alive for reuse, while the owner still gets the
    ''' current settings with a 返回预览 command.
    ''' </summary>
    Private Sub Shengcheng_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        生成.DPI = PrintDpi.SelectedValue
        Dim p As New 事件内容
        p.信息 = JsonConvert.SerializeObject(生成)
        RaiseEvent 返回指令(单元事件.返回预览, p)
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub Shengcheng_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged

        ' Topmost is set only while shown, so a hidden instance is not held above other windows.
        If Me.Visibility = Windows.Visibility.Visible Then
            Me.Topmost = True

        Else
            Me.Topmost = False

        End If
    End Sub

    Private Sub Dong()

        ' Fades the layout root to almost transparent over 300 ms.
        Dim anim As New System.Windows.Media.Animation.DoubleAnimation(0.01, New Duration(TimeSpan.FromMilliseconds(300)))
        LayoutRoot.BeginAnimation(Window.OpacityProperty, anim)

    End Sub

    Private Sub Shengcheng_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        SetQli()
    End Sub

    Private Sub SetQli()
        ' Cleared first so a repeated load does not add the entries twice.
        Qli.Clear()
        Qli.Add(New ComboLi() With {.Id = 72, .Val = "最低"})
        Qli.Add(New ComboLi() With {.Id = 96, .Val = "较低"})
        Qli.Add(New ComboLi() With {.Id = 150, .Val = "中等"})
        Qli.Add(New ComboLi() With {.Id = 220, .Val = "较高"})
        Qli.Add(New ComboLi() With {.Id = 300, .Val = "最佳"})
        Qli.Add(New ComboLi() With {.Id = 600, .Val = "高清"})
        Qli.Add(New ComboLi() With {.Id = 900, .Val = "超清"})
        Qli.Add(New ComboLi() With {.Id = 1200, .Val = "超高清"})
        PrintDpi.ItemsSource = Qli
        ' SelectedValue becomes the Id, the DPI number the handlers copy into 生成.DPI; selecting
        ' 300 here also runs PrintDpi_SelectionChanged.
        PrintDpi.SelectedValuePath = "Id"
        PrintDpi.DisplayMemberPath = "Val"
        PrintDpi.SelectedValue = 300
    End Sub

    Private Sub PrintDpi_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        Try
            Dim a = CInt(PrintDpi.SelectedValue)
            ' 600, 900 and 1200 are all blocked unless 版本 is 机构版.
            If a >= 600 And 版本 <> 软件版本.机构版 Then
                ' For a = 900 the nested IIf gives 超清(900 DPI); any value other than 600 or 900
                ' that reaches here is named as 1200.
                FenmetraControls.Msg.Warning("您当前选择的是" & IIf(a = 600, "高清(600 DPI)", IIf(a = 900, "超清(900 DPI)", "超高清(1200 DPI)")) & ",该选项仅支持机构版用户 " & vbCrLf & "系统将默认为你选择高清选项,谢谢合作")
                ' Index 4 is the 300 entry, so the change re-enters this handler and passes the
                ' check.
                PrintDpi.SelectedIndex = 4
            Else
                ShowDpi.Content = "初始DPI：" & CyvoTo.打印纸.Dpi & "，屏幕DPI：" & RalnoLio.GridToBmp.getLogPiex & "，生成DPI：" & a
            End If
        Catch ex As Exception
            ' Failures are only logged, leaving the selection and label as they were.
            CyvoTo.Tlog.WriteLine(ex.ToString)
        End Try

    End Sub

    Private Sub Shengcheng_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Each activation shows the DPI that is selected now.
        ShowDpi.Content = Sdpi & PrintDpi.SelectedValue
    End Sub
End Class
