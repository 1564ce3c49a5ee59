Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.ComponentModel
Imports CyvoTo
Imports RalnoLio.模板

''' <summary>
''' Picks one of the handwritten forms of a character (the PNGs under Fonts\手写字\&lt;字&gt;, each
''' holding its encrypted strokes). 大编号 is the address 替换.手写入址 gives for the cell and the
''' character; the choice goes back through 返回指令 (手写字体) as the JSON of a card holding that
''' 手写字, as its callers read it.
''' </summary>
Public Class 手写字选择器
    Inherits MoluControls.WindowBase

    Public Enum 版本
        新版210522
    End Enum

    Public Delegate Sub 矢二Handler(p As String, p1 As String)
    Public Event 返回指令(指令 As 单元事件, 内容 As 事件内容)
    Public Property 大编号 As Long
    Public Property 事件 As 版本 = 版本.新版210522
    Private ReadOnly 列表 As New WrapPanel

    ''' <summary>Checks on request whether 文件 still exists and reports it through 返回.</summary>
    Public Class 文操
        Public Property 文件 As String = ""
        Public Event 返回(有 As Boolean)
        Public Sub 存在()
            RaiseEvent 返回(IO.File.Exists(文件))
        End Sub
    End Class

    Public Sub New()
        Title = "手写字选择器"
        Width = 520
        Height = 400
        Content = New ScrollViewer With {.Content = 列表}
    End Sub

    Private ReadOnly Property 汉字 As String
        Get
            Return 替换.INT转汉字(CInt(大编号 \ 100000000000000L), 0, 0)
        End Get
    End Property

    Private Sub 手写字选择器_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        Topmost = IsVisible
        If Not IsVisible Then Return
        列表.Children.Clear()
        Dim 目录 = AppDomain.CurrentDomain.BaseDirectory & "Fonts\手写字\" & 汉字
        If Not IO.Directory.Exists(目录) Then Return
        For Each F In IO.Directory.GetFiles(目录, "*.png")
            Dim B As New Button With {.Width = 96, .Height = 96, .Margin = New Thickness(4), .Tag = F,
                .Content = New Image With {.Source = New BitmapImage(New Uri(F))}}
            AddHandler B.Click, AddressOf 选中
            列表.Children.Add(B)
        Next
    End Sub

    Private Sub 选中(sender As Object, e As RoutedEventArgs)
        Dim F As String = CType(sender, Button).Tag
        Dim W As New 手写字 With {.图像 = F, .矢量 = 寻址.手写.详情(F, 汉字)}
        Hide()
        RaiseEvent 返回指令(单元事件.手写字体, New 事件内容 With {.编号 = 大编号, .信息 = Newtonsoft.Json.JsonConvert.SerializeObject(New Card With {.汉字 = 汉字, .手写 = W})})
    End Sub

    Private Sub 手写字选择器_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Hide()
        e.Cancel = True
    End Sub
End Class
