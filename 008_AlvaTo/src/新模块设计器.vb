Imports System.Windows.Markup
Imports System.Windows
Imports System.Windows.Controls
Imports MoluControls
Imports RalnoLio
Imports System.Xaml
Imports System.Windows.Threading
Imports System.CodeDom
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Runtime.CompilerServices

Partial Public Class 新模块设计器
    Inherits WindowBase

    ''' <summary>
    ''' Current module command, starting at 菜. Methods whose parameter is also named 指令 hide this
    ''' field inside their body, so they must use Me.指令 to reach it.
    ''' </summary>
    Dim 指令 As 模板.模块指令 = 模板.模块指令.菜

    Property 版本 As CyvoTo.软件版本 = CyvoTo.软件版本.作业
    Property 参 As New 模板.行

    ''' <summary>
    ''' Created with New at construction, as 参 is, so it starts as an empty list of Long ids rather
    ''' than Nothing.
    ''' </summary>
    Property 当选组 As New List(Of Long)

    ''' <summary>
    ''' Holds no window until assigned, so any use must check for Nothing first.
    ''' </summary>
    Dim O As Window = Nothing
    ''' <summary>
    ''' Kinds of property panel. The values run implicitly from 0 (文字格) to 9 (未知), and 未知 is the
    ''' default that 属性全隐 receives.
    ''' </summary>
    Enum 属性类型
        文字格
        文特格
        笔顺格
        线框
        图片
        文字
        矢画
        模块
        布局
        未知
    End Enum

    ''' <summary>
    ''' The base constructor runs first, then InitializeComponent builds the XAML-defined children.
    ''' Named elements are Nothing until that call returns.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "模板设置按钮操作"

    Private Sub RadioButton_Click(sender As Object, e As RoutedEventArgs)

    End Sub
#End Region

#Region "UL控件操作"

    ''' <summary>
    ''' Handles binds this to the window's own Loaded event, so it runs only after construction,
    ''' once the window is in the visual tree.
    ''' </summary>
    Private Sub 模块设计器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded


    End Sub

    Private Sub UL_SizeChanged(sender As Object, e As SizeChangedEventArgs)

    End Sub

    Private Sub 接收指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)

    End Sub

    Private Sub UL_操作(指令 As 模板.操作类型, 控件 As 模板.控件)

    End Sub


    Private Sub 属性全隐(Optional 类型 As 属性类型 = 属性类型.未知)
    End Sub
#End Region

#Region "文字格设置器"
    Private Sub 文字格设置器_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
    End Sub


    Property 对象 As New 模板.操作对象

    Private Sub 文格_返回指令(指令 As String, 编号 As Long)

    End Sub

    Private Sub GL_返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)

    End Sub

    Private Sub UL_返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
    End Sub


    Private Sub Cp_返回颜色(i As Long, s As CyvoTo.颜色.色彩)

    End Sub

    Private Sub FButton_Click(sender As Object, e As RoutedEventArgs)

    End Sub


    Private Function 空间高度(G As Grid) As Integer

    End Function

    Private Sub 文特格设置_返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)

    End Sub


    Private Sub 特格设置(指令 As 模板.单元事件)
    End Sub

    Private Sub 文格_返回数据(行 As 模板.行, 对 As 模板.操作对象, 提示 As String)

    End Sub

    Private Sub WG_数据执行(可以 As Boolean, 数据 As String, 目标 As 模板.操作对象)

    End Sub

#End Region

#Region "线框设置器"

#End Region

#Region "屏幕设置器"
#End Region

#Region "笔顺格设置器"

#End Region

#Region "文字格设置器"

    Private Sub 文字格修改(行 As 模板.行, 对 As 模板.操作对象)


    End Sub
#End Region

#Region "笔顺格设置器"

#End Region

#Region "线框设置器"

    Private Sub 笔顺格设置_返回数据(行 As 模板.笔顺, 对 As 模板.操作对象)

    End Sub

    Private Sub 线框设置_返回数据(元 As 模板.图元, 对 As 模板.操作对象)

    End Sub

    Private Sub 图片设置_返回数据(图 As 模板.图片, 对 As 模板.操作对象)
    End Sub

    Private Sub 文字设置_返回数据(文 As 模板.文本, 对 As 模板.操作对象)

    End Sub

#End Region

    Private Sub GridSplitter_MouseMove(sender As Object, e As MouseEventArgs)
        ' LeftButton is a MouseButtonState: Pressed (1) converts to True and Released (0) to
        ' False. The branch is therefore taken only while the left button is held.
        If e.LeftButton Then

        End If
    End Sub

    Private Sub Border_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)

    End Sub

    Private Sub 保存_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub 载入_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub 新建_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' The default folder is a relative path, so it resolves against the process's current
    ''' directory.
    ''' </summary>
    Public Sub 加载模块(Optional 文件夹 As String = "Lib\模组库")

    End Sub

    ''' <summary>
    ''' Inside this method the Boolean parameter 模板 hides the 模板 namespace, so qualified names like
    ''' 模板.行 would not resolve here.
    ''' </summary>
    Private Sub 写入模块(p As RalnoLio.模块, 文件 As String, Optional 同名文本 As Boolean = False, Optional 新图 As Boolean = True, Optional 模板 As Boolean = True)

    End Sub

    ''' <summary>
    ''' The default for t is the 后缀类型 member whose value is 1. Here too, 模板 hides the namespace
    ''' within the method.
    ''' </summary>
    Sub saveMade(p As String, Optional t As CyvoTo.文件.后缀类型 = 1, Optional 模板 As Boolean = True)

    End Sub

    Private Sub 模块设置_返回数据(行 As 模板.行, 对 As 模板.操作对象, 提示 As String)

    End Sub

    Private Sub BD_可否执行(v As Boolean, Z As Integer)

    End Sub

    Private Sub 模块设置返回数据()


    End Sub

    Private Sub 矢画图设置_返回数据(元 As 模板.图元, 对 As 模板.操作对象)

    End Sub

    Private Sub ScrollViewer_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
    End Sub
#Region "拉杆"

    Private Sub GridSplitter_MouseEnter(sender As Object, e As MouseEventArgs)

    End Sub

    Private Sub GridSplitter_MouseLeave(sender As Object, e As MouseEventArgs)

    End Sub
#End Region
    Private Sub 操作技巧_返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)

    End Sub

    Private Sub 单元入字格(D As 模板.单元, K As 模板.控件, B As CyvoTo.数据.编号)
    End Sub

    Private Sub 布局设置_返回指令(指令 As String, 编号 As Long)

    End Sub

End Class
