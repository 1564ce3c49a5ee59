' Shows either the background or the foreground pictures from BgList, one SignLi row each, as
' chosen by 背景. Commands from the rows go to 列表指令, which may change BgList and then passes an
' event on to the owner through 返回指令. The rows are built again each time the window is activated.
' Closing only hides the window, so the same instance can be shown again.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Interop
Imports Newtonsoft.Json
Imports mPotrace
Imports CyvoTo
Imports CyvoTo.图片单元
Imports CyvoTo.维度
Imports CyvoTo.彩虹色彩
Imports RalnoLio
Imports RalnoLio.基件
Imports RalnoLio.模板
Imports SD = System.Drawing
Imports SW = System.Windows
Imports SWM = System.Windows.Media
Public Class 图像列表器
    Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)
    Public Property 总页 As Integer = 1
    Public Property 页面 As Size = New Size(200, 200)
    Public Property 版本 As 软件版本 = 0
    Public Property 背景 As Boolean = True

    Public Property 镜像 As New RalnoLio.镜像(False, False)

    Public Property 背透 As Integer = 50

    Public Property BgList As New List(Of RalnoLio.Bgpic)

    ''' <summary>
    ''' Building the rows again on each activation picks up changes the owner made to BgList while
    ''' the window was hidden.
    ''' </summary>
    Private Sub Me_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Call 重载()
    End Sub

    Sub 重载()
        MainBox.Children.Clear()
        Title = IIf(背景, "背景图列表", "前景图列表")
        ' Sli is cleared together with MainBox, so it holds only the rows now on screen.
        Sli.Clear()
        ' 编号 is the index in the full BgList, not among the shown rows. For background,
        ' foreground, background with 背景 True, the rows get 0 and 2.
        For i = 0 To BgList.Count - 1
            If BgList(i).背景 = 背景 Then
                ' A click on a row opens its picture (解析, 单击打开); its eye starts as the picture shows.
                Dim xp As New SignLi With {.图片 = BgList(i).转模板图片, .编号 = i, .解析 = True, .动作 = 鼠标动作.单击打开,
                    .T = New RalnoLio.Label With {.Show = BgList(i).Show}, .类型 = SignLi.类别.图片, .Height = 40}
                AddHandler xp.返回指令, AddressOf 列表指令
                xp.版本 = 版本
                xp.总页 = 总页
                Sli.Add(xp)
                MainBox.Children.Add(xp)
            End If
        Next
        AllHide.Content = IIf(背景, "切换到前景图", "切换到背景图")
    End Sub

    Private Sub NewSign_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        MainBox.Width = Width - 31
    End Sub

    Private Sub AllHide_Click(sender As Object, e As RoutedEventArgs)
        背景 = IIf(背景, False, True)
        Call 重载()
    End Sub

    Private Sub AddPic_Click(sender As Object, e As RoutedEventArgs)
        ' The window hides before the owner is asked to add the picture. The new picture uses an
        ' id from the current time, a placeholder image and size 200×150, and is sent as JSON.
        Hide()
        Dim it As New 模板.图片
        it.编号 = Unix.NowToStr
        it.背景 = 背景

        it.图源 = System.AppDomain.CurrentDomain.BaseDirectory & "img\LoadPic.jpg"
        it.尺寸 = New Size(200, 150)
        Dim n As New 事件内容
        n.编号 = 0
        n.信息 = JsonConvert.SerializeObject(it)
        RaiseEvent 返回指令(单元事件.添加图片, n)
    End Sub
    Dim Sli As New List(Of SignLi)
    Private Sub 列表指令(指令 As 模板.单元事件, 内容 As 事件内容)
        Select Case 指令
            Case 单元事件.消息
                Trace.WriteLine(Tlog.类名 & 内容.信息)
                Hide()
                RaiseEvent 返回指令(指令, 内容)
            Case 单元事件.删除图片
                Try
                    Dim del As 模板.图片 = JsonConvert.DeserializeObject(Of 模板.图片)(内容.信息)
                    Dim bg As RalnoLio.Bgpic = del.转PAGEPIC
                    ' The match is by Name. If no picture has that Name, nothing is raised and the
                    ' list stays as it was.
                    Dim n = BgList.FindIndex(Function(x) x.Name = bg.Name)
                    If n >= 0 Then
                        BgList.RemoveAt(n)
                        Dim m As New 事件内容
                        ' The owner gets the removed Name and the whole remaining list as JSON.
                        m.编号 = bg.Name
                        m.信息 = JsonConvert.SerializeObject(BgList)
                        RaiseEvent 返回指令(指令, m)
                        ' The rows are made again, so each row's 编号 is again its place in BgList.
                        Call 重载()
                    End If
                Catch ex As Exception
                    ' Failed JSON parsing is only traced, and BgList is left unchanged.
                    Trace.WriteLine(ex.ToString)
                End Try
            Case 单元事件.图片设置
                ' A row's edit opens the owner's picture setter on the picture it shows, as AddPic does.
                RaiseEvent 返回指令(单元事件.添加图片, 内容)
            Case 单元事件.实时流值接入
                ' A row's eye shows or hides its picture (编号 is its place in BgList).
                BgList(内容.编号).Show = JsonConvert.DeserializeObject(Of RalnoLio.Label)(内容.信息).Show
                ' The owner gets the updated picture, converted back to a template picture, as
                ' 图片设置.
                RaiseEvent 返回指令(单元事件.图片设置, New 事件内容 With {.信息 = JsonConvert.SerializeObject(BgList(内容.编号).转模板图片)})
        End Select
    End Sub

    Private Sub 接收指令(指令 As 单元事件, 内容 As 事件内容)
        RaiseEvent 返回指令(指令, 内容)
    End Sub

    Private Sub Me_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Cancelling the close keeps the window object alive.
        Hide()
        e.Cancel = True
    End Sub

End Class
