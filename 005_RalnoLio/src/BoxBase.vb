Imports System.Windows
Imports System.Windows.Controls
Imports CyvoTo

''' <summary>
''' What the page's layout boxes (RowsBox, WrapBox, SWBox) share: the settings row L, a frame of
''' L.边框 in L.外框颜色 with L.框距 inside, an optional title line, and the Li_Pbox blocks in 面板.
''' A subclass says how many blocks a page has and which cards of L.音画 each shows (块卡); the base
''' makes the blocks, fills them for the page 页序 (0-based) and reports the page count.
''' </summary>
Public MustInherit Class BoxBase
    Inherits UserControl

    Public Property L As New 模板.行
    Public Property 版本 As 软件版本 = 0
    Public Property Ftyp As String = ""
    Public Property Sty As String = ""
    Public Property 标题 As New List(Of String)
    Public Property 字条 As New 模板.生字条
    ''' <summary>The cells' right-click menu, handed to each block.</summary>
    Public Property 菜单 As New 右键
    Public Event 返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
    Public Event RePage(Pc As Integer, Pi As Integer)

    Protected ReadOnly 块 As New List(Of Li_Pbox)
    Protected ReadOnly 面板 As Panel
    Protected 页序 As Integer = 0
    Private ReadOnly 题 As New TextBlock With {.Visibility = Visibility.Collapsed, .Margin = New Thickness(0, 0, 0, 4)}
    Private ReadOnly 框 As New Border

    Protected Sub New(面板 As Panel)
        Me.面板 = 面板
        Dim 内 As New StackPanel
        内.Children.Add(题)
        内.Children.Add(面板)
        框.Child = 内
        Content = 框
    End Sub

    ''' <summary>Cells across (列数) and down (行数) of the page; setting it lays the page out again.</summary>
    Public Property XYN As Size
        Get
            Return New Size(L.列数, L.行数)
        End Get
        Set(value As Size)
            L.列数 = value.Width
            L.行数 = value.Height
            填充()
        End Set
    End Property

    ''' <summary>Blocks on one page.</summary>
    Protected MustOverride Function 块数() As Integer
    ''' <summary>Pages the cards of L.音画 fill.</summary>
    Protected MustOverride Function 页数() As Integer
    ''' <summary>Sets block k's own row (cell counts and margin) and returns the cards it shows on page 页序.</summary>
    Protected MustOverride Function 块卡(k As Integer, 行 As 模板.行) As List(Of Card)

    ''' <summary>Card i of L.音画, or a blank card past its end.</summary>
    Protected Function 卡(i As Integer) As Card
        Return If(i >= 0 AndAlso i < L.音画.Count, L.音画(i), New Card With {.编号 = i})
    End Function

    ''' <summary>One card repeated over the n cells of a block.</summary>
    Protected Shared Function 重复卡(c As Card, n As Integer) As List(Of Card)
        Return Enumerable.Repeat(c, Math.Max(n, 1)).ToList()
    End Function

    ''' <summary>Makes the page's blocks (reusing those there), fills them and reports the pages.</summary>
    Protected Sub 填充()
        页序 = Math.Max(0, Math.Min(页序, 页数() - 1))
        Dim n = 块数()
        Do While 块.Count > n
            面板.Children.Remove(块.Last)
            块.RemoveAt(块.Count - 1)
        Loop
        Do While 块.Count < n
            Dim B As New Li_Pbox With {.版本 = 版本, .界框 = New Thickness(0)}
            AddHandler B.返回指令, AddressOf 接收指令
            块.Add(B)
            面板.Children.Add(B)
        Loop
        For k As Integer = 0 To n - 1
            Dim 行 As New 模板.行
            模板.行赋值(行, L)
            行.内框 = L.内框
            行.页码 = 页序 + 1
            行.组号 = L.组号
            行.行号 = k + 1
            行.列数 = 1
            行.行数 = 1
            行.音画 = 块卡(k, 行)
            块(k).L = 行
            块(k).右键 = 菜单
            块(k).AddLen()
        Next
        框.BorderThickness = L.边框
        框.BorderBrush = L.外框颜色
        框.Padding = L.框距
        定位()
        RaiseEvent RePage(页数(), 页序 + 1)
    End Sub

    ''' <summary>The box sits at L.坐标 moved by 整移.</summary>
    Protected Sub 定位()
        Canvas.SetLeft(Me, L.坐标.X + 整移.X)
        Canvas.SetTop(Me, L.坐标.Y + 整移.Y)
    End Sub

    Public Property 整移 As New Point(0, 0)

    Public Sub ModiXY(p As Point)
        整移 = p
        定位()
    End Sub

    ''' <summary>The title lines above the blocks; none hides the line.</summary>
    Public Sub SetTit()
        题.Text = String.Join("  ", If(标题, New List(Of String)))
        题.Visibility = If(题.Text.Trim = "", Visibility.Collapsed, Visibility.Visible)
        If L.字体 IsNot Nothing Then 题.FontFamily = L.字体
    End Sub

    ''' <summary>A card read back replaces card 编号 of L.音画 and the blocks are filled again.</summary>
    Public Overridable Sub SetCard(H As Card)
        Dim 号 As Integer = H.编号
        If 号 < 0 OrElse 号 >= L.音画.Count Then Return
        L.音画(号) = H
        填充()
    End Sub

    ''' <summary>The special cells, lock and adjust lists of L go to every block.</summary>
    Public Sub 特殊格设置()
        填充()
    End Sub

    Public Sub 取消多选()
        块.ForEach(Sub(x) x.取消多选())
    End Sub

    Public Sub 选择整行(编号 As Long)
        块.ForEach(Sub(x) x.选择整行(编号))
    End Sub

    Public Sub 选择整列(列 As Long)
        块.ForEach(Sub(x) x.选择整列(列))
    End Sub

    Private Sub 接收指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        RaiseEvent 返回指令(指令, 内容)
    End Sub
End Class
