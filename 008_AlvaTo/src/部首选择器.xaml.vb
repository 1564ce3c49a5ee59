Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Newtonsoft.Json
Imports System.Diagnostics
Imports CyvoTo
Imports CyvoTo.数据
Imports RalnoLio.模板
Imports MoluControls
Imports RalnoLio
Imports System.Threading

Public Class 部首选择器
    Inherits WindowBase
    Public Property 库 As String = 文字库.部首
    Public Property 类 As 内容类型 = 内容类型.部首
    Public Property 版本 As 软件版本
    Public Property 事件 As 单元事件 = 单元事件.字根选择
    Public Property 编号 As Long = -1
    Public Property 序号 As Integer = 0
    Public Property 已加载 As Boolean = False
    Public Property 标记号 As Long = -1
    Public Property 信息 As String = ""
    Public Property 卡片 As New Card
    Private 手写部首库 As New List(Of DWB)
    Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)
    Public Property 对象 As 目标对象 = 目标对象.部首
    ''' <summary>True closes the window for good; otherwise closing only hides it for reuse.</summary>
    Public Property 关闭 As Boolean = False
    Public Delegate Sub 重载Handler(M As 单元)
    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub SetBu()
        ' Only cells tracked in 手写部首库 are removed before reloading; built-in radical cells stay in
        ' Mbox.
        For Each i As DWB In 手写部首库
            Mbox.Children.Remove(i)
        Next
        手写部首库.Clear()
        Dim TS As New 部首类
        AddHandler TS.返回部首, AddressOf 加载部首
        ' Passes the flag as it was before this call, so the first load sees False.
        TS.已加载 = 已加载
        TS.支持手写 = True
        TS.库 = 库
        TS.类 = 类
        Dim T1 As New System.Threading.Thread(AddressOf TS.加载部首)
        T1.Start()
        已加载 = True
    End Sub
    ''' <summary>Loads the single strokes (文字库.笔划, drawn in the stroke font) instead of the radicals.</summary>
    Public Sub SetBi()
        库 = 文字库.笔划
        类 = 内容类型.单笔拆解
        SetBu()
    End Sub

    Private Sub 加载部首(M As 单元)
        Dim F As New 重载Handler(AddressOf 添加部首)
        ' The loader calls back on the worker thread; Mbox may only be changed on the UI thread,
        ' and Invoke blocks the loader until the cell is added.
        Me.Dispatcher.Invoke(F, M)
    End Sub
    Private Sub 添加部首(M As 单元)
        Dim S As New DWB
        If M.Id = 10000 Then
            ' This cell reacts to a mouse-up, so a single click opens it: the stroke entry for strokes, else the radical entry.
            If 类 = 内容类型.单笔拆解 Then
                AddHandler S.PreviewMouseUp, AddressOf 添_PreviewMouseDoubleClick
            Else
                AddHandler S.PreviewMouseUp, AddressOf 添部首_PreviewMouseDoubleClick
            End If
            S.提示 = "点击进入手写部首采集窗口"
            手写部首库.Add(S)
        Else
            AddHandler S.PreviewMouseDoubleClick, AddressOf DWB_PreviewMouseDoubleClick
            S.提示 = "点击单元格,赋值并返回工作窗口"
        End If
        S.M = M
        S.Margin = New Thickness(5)
        S.SetCon("")
        S.SetSize(False)
        S.SetBD()
        If S.M.卡片.偏旁.自带 = False Then
            手写部首库.Add(S)
        End If
        Mbox.Children.Add(S)
    End Sub
    Private Sub DWB_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Dim D As DWB = TryCast(sender, DWB)
        Dim A As 事件内容 = New RalnoLio.模板.事件内容
        ' The radical is copied onto the current card, and a stroke also as its character, which
        ' stroke cells draw; both cards must be HanYin or the cast throws.
        卡片.部首 = D.M.卡片.部首
        If 类 = 内容类型.单笔拆解 Then 卡片.汉字 = D.M.卡片.汉字
        A.信息 = JsonConvert.SerializeObject(卡片)
        A.编号 = 编号
        A.序号 = 序号
        Trace.WriteLine("DWB_PreviewMouseDoubleClick====" & 事件.ToString)
        RaiseEvent 返回指令(事件, A)
        Hide()
    End Sub
    Private Sub 添_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        If 版本 <> 软件版本.专业版 Then
            Dim P As New RalnoLio.模板.事件内容
            P.编号 = 标记号
            P.信息 = "非专业版用户暂时无法使用笔画添加功能，谢谢配合" & vbCrLf & "是否需要现在升级到专业版权限？"
            RaiseEvent 返回指令(单元事件.显示二值化图片, P)
        Else
            Hide()
            Dim s As New RalnoLio.模板.事件内容
            s.信息 = 信息
            s.编号 = 标记号
            RaiseEvent 返回指令(单元事件.添加笔, s)
        End If
    End Sub
    Private Sub 添部首_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        If 版本 <> 软件版本.专业版 Then
            Dim P As New RalnoLio.模板.事件内容
            P.编号 = 标记号
            P.信息 = "非专业版用户暂时无法使用部首添加功能，谢谢配合" & vbCrLf & "是否需要现在升级到专业版权限？"
            RaiseEvent 返回指令(单元事件.显示二值化图片, P)
        Else
            Hide()
            Dim s As New RalnoLio.模板.事件内容
            s.信息 = 信息
            s.编号 = 标记号
            RaiseEvent 返回指令(单元事件.添加部首, s)
        End If
    End Sub
    ''' <summary>
    ''' Unless 关闭 is set, closing is cancelled and the window only hidden, so the same instance and
    ''' its loaded cells are reused on the next show.
    ''' </summary>
    Private Sub 笔画选择器_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If 关闭 Then Return
        Hide()
        e.Cancel = True
    End Sub

    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Visibility = Visibility.Visible Then
            Topmost = True
        Else
            Topmost = False
        End If
    End Sub
End Class
