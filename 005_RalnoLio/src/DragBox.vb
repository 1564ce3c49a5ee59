' A WPF user control that lays out a set of cards as DragTable children, one per card number, and
' pushes style settings down to every child. Cards arrive through SetCli or Gch_ReCh, which store
' them in CLI and create or refresh the matching DragTable. When a child reports an edited card,
' DG_reCard writes it back and raises the recomputed page total. The resize handle SCtrl sets
' Main's size, Main_SizeChanged resizes KuB and MainGrid from it, and KuB's size change raises
' ReWorkArea. The shared 行 template holds the current style and seeds each new child.
Imports CyvoTo
Imports CyvoTo.模板
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports Newtonsoft.Json

Public Class DragBox
    Inherits UserControl
    Public Property CLI As New CardLI
    Public Property sty As String = ""  '风格，含体现九宫格
    Public Property 组距 As Double = 5 '格子之间的距离
    Public Property 页码 As Integer = 1
    Public Property 总页 As Integer = 1 '主要用于总选集
    Dim DLi As New List(Of DragTable)
    Public Event ReWorkArea(W As Thickness)  '行容，相对父，格式
    Public Event ReCard(c As Card)
    Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)
    Public Property 行 As New 模板.行 With {.字体 = 字体库.楷体, .首行 = True, .锁定 = "0", .可调 = "-1"}
    Dim GchRun As Boolean = False
    Public Event ReEve(b As Boolean)
    Dim AllStr As String = ""
    Dim _XyNum As Size
    Private Sub DragBox_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim W = Me.Width, H = Me.Height
        MainGrid.Width = W - 10
        MainGrid.Height = H - 10
        KuB.Width = W
        KuB.Height = H
        ' The handle's top-left sits 28 px in from the right and bottom edges, the same 28 px that
        ' SCtrl_DragDelta adds back to get Main's size.
        Canvas.SetLeft(SCtrl, Me.Width - 28)
        Canvas.SetTop(SCtrl, Me.Height - 28)
    End Sub
    ''' <summary>
    ''' Runs every stored card through Gch_ReCh in index order, so each one gets a DragTable that is
    ''' created or redrawn.
    ''' </summary>
    Sub SetCli()
        For i = 0 To CLI.Count - 1 Step 1
            Gch_ReCh(CLI.Item(i))
        Next
    End Sub
    Sub Gch_ReCh(C As Card)
        CLI.Item(C.编号) = C
        TagT.Visibility = IIf(CLI.Count > 0, Visibility.Collapsed, Visibility.Visible)
        ' Each card number has at most one DragTable, so a card whose number is already shown
        ' redraws that table instead of adding another.
        Dim Drr = DLi.Find(Function(x) x.行.编号 = C.编号)
        If Drr IsNot Nothing Then
            Drr.ShowAll(C)
        Else
            Drr = New DragTable
            AddHandler Drr.reCard, AddressOf DG_reCard
            ' A new child copies the control's current 行 style, so earlier font, colour and
            ' opacity settings also apply to tables added later.
            Drr.行 = 新行(行, 0)
            Drr.行.音画.Add(C)
            Drr.行.编号 = C.编号
            Drr.Sty = Me.sty
            Drr.Margin = New Thickness(组距)
            ' A table is six cells wide and one cell high.
            Drr.Width = Drr.Csize.Width * 6
            Drr.Height = Drr.Csize.Height
            DLi.Add(Drr)
            MainGrid.Children.Add(Drr)
            Drr.ShowAll(C)
        End If
        ' Tables at positions from CLI.Count onward are collapsed, which hides surplus tables when
        ' there are fewer cards than tables.
        For i = CLI.Count To DLi.Count - 1 Step 1
            DLi(i).Visibility = Visibility.Collapsed
        Next
        ' Card pages start at 0 and this control's 页码 starts at 1. With 页码 = 1, only cards on page
        ' 0 are shown, using the card's own 可见 value.
        Drr.Visibility = IIf(C.页码 = 页码 - 1, C.可见, Visibility.Collapsed)
    End Sub
    Sub DG_reCard(c As Card)
        CLI.Item(c.编号) = c
        ' The total page count is the largest 页码 among all stored cards.
        CLI.总页 = CLI.LI.Max(Function(x) x.页码)
        RaiseEvent 返回指令(单元事件.返回总页, New 事件内容(CLI.总页))
    End Sub
    Private Sub DoE_ReEv(b As Boolean)  '转发
        RaiseEvent ReEve(b)
    End Sub

    ''' <summary>
    ''' Returns the distinct non-space characters in the order they first appear, so "a b a c" gives
    ''' "abc".
    ''' </summary>
    Private Function Re2Ch(t As String)
        Dim s As String = "", tmp$
        For i = 1 To Len(t)
            tmp = Mid(t, i, 1)
            If tmp = " " Then

            ElseIf InStr(s, tmp) > 0 Then
            Else
                s = s & tmp
            End If
        Next
        Return s
    End Function
    ''' <summary>
    ''' Works like Re2Ch, but adds the characters to AllStr. Across several calls, each character is
    ''' stored in AllStr only once.
    ''' </summary>
    Private Sub Push(t As String)
        Dim tmp$
        For i = 1 To Len(t)
            tmp = Mid(t, i, 1)
            If tmp = " " Then
            ElseIf InStr(AllStr, tmp) > 0 Then
            Else
                AllStr = AllStr & tmp
            End If
        Next

    End Sub
    Public Property XyNum As Size
        Set(value As Size)
            _XyNum = value
            Me.Width = value.Width
            Me.Height = value.Height
        End Set
        Get
            Return _XyNum
        End Get
    End Property

    Public Property Shuxie As String = "横向书写"
    Public Property Dige As String
        Get
            Return 行.底格.Name
        End Get
        Set(value As String)
            ' A value whose first character is "{" is read as a JSON DLineS. Any other value is
            ' treated as a name only. The raw string is then passed to every child.
            If 替换.提取(value, 1, 1) = "{" Then
                Me.行.底格 = JsonConvert.DeserializeObject(Of DLineS)(value)
            Else
                Me.行.底格 = New DLineS With {.Name = value}
            End If
            DLi.ForEach(Sub(x) x.Dige = value)
        End Set
    End Property
    Public Property FontFamily As Windows.Media.FontFamily
        Get
            Return 行.字体
        End Get
        Set(value As Windows.Media.FontFamily)
            Me.行.字体 = value
            ' After each child's 行 is updated, ModiFont is called so the child applies the new
            ' font.
            DLi.ForEach(Sub(x)
                            x.行.字体 = value
                            x.ModiFont()
                        End Sub)
        End Set
    End Property
    Public Property FontSize As Double
        Get
            Return 行.字号
        End Get
        Set(value As Double)
            Me.行.字号 = value
            DLi.ForEach(Sub(x)
                            x.行.字号 = value
                            x.ModiFont()
                        End Sub)
        End Set
    End Property
    Public Property BColor As Brush
        Get
            Return KuB.BorderBrush
        End Get
        Set(value As Brush)
            Me.KuB.BorderBrush = value
            Me.行.底格颜色 = value
            Me.行.线框颜色 = value
            DLi.ForEach(Sub(x) x.BColor = value)
        End Set
    End Property

    Public Property Tcolor As SolidColorBrush
        Get
            Return 行.文字颜色
        End Get
        Set(value As SolidColorBrush)
            Me.行.文字颜色 = value
            DLi.ForEach(Sub(x) x.Tcolor = value)
        End Set
    End Property

    Public Property Shiti As 实心字样
        Get
            Return 行.字样
        End Get
        Set(value As 实心字样)
            Me.行.字样 = value
            DLi.ForEach(Sub(x) x.Shiti = value)
        End Set
    End Property

    Public Property Dop As Integer
        Get
            Return 行.线框透明度
        End Get
        Set(value As Integer)
            Me.行.线框透明度 = value
            Me.行.底格透明度 = value
            ' The percentage also becomes the border's opacity, so 50 gives 0.5. The same value
            ' sets both frame and grid transparency.
            KuB.Opacity = value / 100
            DLi.ForEach(Sub(x) x.Dop = value)
        End Set
    End Property
    Public Property Wop As Integer
        Get
            Return 行.文字透明度
        End Get
        Set(value As Integer)
            Me.行.文字透明度 = value
            DLi.ForEach(Sub(x) x.Wop = value)
        End Set
    End Property

    Private Sub Main_MouseEnter(sender As Object, e As MouseEventArgs)
        Me.Focus()
        SCtrl.Opacity = 1
    End Sub

    Private Sub Main_MouseLeave(sender As Object, e As MouseEventArgs)
        Bsha.BlurRadius = 0
        ' On leave, the handle and shadow fade to 0.01. Main_MouseEnter restores the handle to
        ' full opacity.
        Bsha.Opacity = 1 / 100
        SCtrl.Opacity = 1 / 100
    End Sub

    Private Sub SCtrl_DragDelta(sender As Object, e As Primitives.DragDeltaEventArgs)
        Try
            ' A drag that would make the canvas smaller than the handle plus 4 px is ignored.
            Dim x = e.HorizontalChange
            Dim y = e.VerticalChange
            If Canvas.GetLeft(SCtrl) + x - 5 + 28 < 28 + 4 Then Exit Sub
            If Canvas.GetTop(SCtrl) + y - 5 + 28 < 28 + 4 Then Exit Sub
            ' Moving the handle also moves Main's edge. With the left at 100 and a drag of 10, the
            ' new left is 105 and Main's width becomes 133. Exceptions are ignored.
            Canvas.SetLeft(SCtrl, Canvas.GetLeft(SCtrl) + x - 5)
            Canvas.SetTop(SCtrl, Canvas.GetTop(SCtrl) + y - 5)
            Main.Width = Canvas.GetLeft(SCtrl) + 28
            Main.Height = Canvas.GetTop(SCtrl) + 28
        Catch ex As Exception

        End Try

    End Sub

    Private Sub SCtrl_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs)
    End Sub

    Private Sub Main_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Main.SizeChanged
        KuB.Width = Main.Width
        KuB.Height = Main.Height
        ' MainGrid keeps an 18 px margin on resize, while DragBox_Loaded uses 10 px.
        MainGrid.Width = Main.Width - 18
        MainGrid.Height = Main.Height - 18
    End Sub

    Private Sub KuB_SizeChanged(sender As Object, e As SizeChangedEventArgs)

        ' The area's width and height are sent in the Right and Bottom fields, with Left and Top
        ' set to zero.
        RaiseEvent ReWorkArea(New Thickness(0, 0, Me.KuB.ActualWidth, Me.KuB.ActualHeight))
    End Sub

    Private Sub TTbox_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        ' A "bihua" style, compared without regard to case, asks for whole input. Any other style
        ' asks for radical-based selection. The current page is sent in both cases.
        RaiseEvent 返回指令(IIf(sty.ToLower = "bihua", 单元事件.整体输入, 单元事件.部首选字), New 事件内容(页码))
    End Sub
    Public Sub 取消多选()
        DLi.ForEach(Sub(x) x.取消多选())
    End Sub
    Public Event ReObj(k As String, o As Object)
    Private Sub RowsBox_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        ' On every size change, the control sends itself to listeners under the key "Drag".
        RaiseEvent ReObj("Drag", Me)
    End Sub
End Class
