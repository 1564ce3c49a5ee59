' A WPF list row that shows three 数据.列表 values, each as its 前缀 followed by its 数值, together with a
' fill colour and a row number. Hovering and the delete button report through ReAct. Picking a
' colour, or scrolling the mouse wheel over any of the three values, raises ReArt with a 圆形.圆. In
' that 圆, 前值 and 后值 are the centre X and Y, 三值 is the radius and the current brush colour is the
' fill.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports CyvoTo

Public Class 列表行
    ''' <summary>
    ''' The fields start as new instances, so the wheel handlers have something to change before the
    ''' properties are first assigned.
    ''' </summary>
    Private _前值 As New 数据.列表
    Private _后值 As New 数据.列表
    Private _三值 As New 数据.列表
    ''' <summary>
    ''' ReAct sends "标记" on mouse enter, "未标" on mouse leave and "删除" on delete, each with the row's
    ''' 编号.
    ''' </summary>
    Public Event ReAct(Act As String, Id As Integer)
    Public Event ReArt(A As 圆形.圆, Id As Integer)

    ''' <summary>
    ''' The row number lives in the Id text box and is converted implicitly in both directions, so
    ''' non-numeric text there makes the getter throw.
    ''' </summary>
    Public Property 编号 As Integer
        Get
            Return Id.Text
        End Get
        Set(value As Integer)
            Id.Text = value
        End Set
    End Property
    Public Property 前值 As 数据.列表
        Get
            Return _前值
        End Get
        Set(value As 数据.列表)
            _前值 = value
            内容1.Text = value.前缀 & value.数值
        End Set
    End Property
    Public Property 后值 As 数据.列表
        Get
            Return _后值
        End Get
        Set(value As 数据.列表)
            _后值 = value
            内容2.Text = value.前缀 & value.数值
        End Set
    End Property
    Public Property 三值 As 数据.列表
        Get
            Return _三值
        End Get
        Set(value As 数据.列表)
            _三值 = value
            内容3.Text = value.前缀 & value.数值
        End Set
    End Property
    Public Property 颜色 As SolidColorBrush
        Get
            Return 填充.Background
        End Get
        Set(value As SolidColorBrush)
            填充.Background = value
        End Set
    End Property
    Private Sub 列表行_MouseEnter(sender As Object, e As MouseEventArgs) Handles Me.MouseEnter
        RaiseEvent ReAct("标记", 编号)
    End Sub
    Private Sub 列表行_MouseLeave(sender As Object, e As MouseEventArgs) Handles Me.MouseLeave
        RaiseEvent ReAct("未标", 编号)
    End Sub
    Private Sub 删除_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAct("删除", 编号)
    End Sub


    ''' <summary>
    ''' Each click opens a new modal picker and subscribes only that instance to ReColor.
    ''' </summary>
    Private Sub 填充_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Dim cp As New QuaraLor.颜色选择器
        AddHandler cp.ReColor, AddressOf Cp_ReColor
        cp.ShowDialog()
    End Sub
    ''' <summary>
    ''' The brush is replaced before the circle is built, and any exception is swallowed silently,
    ''' so a failure can leave the new colour showing without ReArt being raised.
    ''' </summary>
    Private Sub Cp_ReColor(s As 颜色.色彩)
        Try
            颜色 = New SolidColorBrush(s.色彩)
            Dim A As New 圆形.圆
            A.圆心 = New Point(前值.数值, 后值.数值)
            A.半径 = 三值.数值
            A.填充 = 颜色.Color
            RaiseEvent ReArt(A, 编号)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Wheel up adds 1 to the radius and wheel down subtracts 1, but never below 5. For example 6
    ''' becomes 5, 5 stays 5, and 3 jumps to 5.
    ''' </summary>
    Private Sub 内容3_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        Try
            三值.数值 = IIf(e.Delta > 0, 三值.数值 + 1, IIf(三值.数值 <= 5, 5, 三值.数值 - 1))
            内容3.Text = 三值.前缀 & 三值.数值
            Dim A As New 圆形.圆
            A.圆心 = New Point(前值.数值, 后值.数值)
            A.半径 = 三值.数值
            A.填充 = 颜色.Color
            RaiseEvent ReArt(A, 编号)
            ' Marking the wheel event handled keeps it from also scrolling a parent container.
            e.Handled = True
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the radius, the centre Y has no lower bound and can go negative.
    ''' </summary>
    Private Sub 内容2_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        Try
            后值.数值 = IIf(e.Delta > 0, 后值.数值 + 1, 后值.数值 - 1)
            内容2.Text = 后值.前缀 & 后值.数值
            Dim A As New 圆形.圆
            A.圆心 = New Point(前值.数值, 后值.数值)
            A.半径 = 三值.数值
            A.填充 = 颜色.Color
            RaiseEvent ReArt(A, 编号)
            e.Handled = True
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The centre X is likewise unbounded in both directions.
    ''' </summary>
    Private Sub 内容1_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        Try
            前值.数值 = IIf(e.Delta > 0, 前值.数值 + 1, 前值.数值 - 1)
            内容1.Text = 前值.前缀 & 前值.数值
            Dim A As New 圆形.圆
            A.圆心 = New Point(前值.数值, 后值.数值)
            A.半径 = 三值.数值
            A.填充 = 颜色.Color
            RaiseEvent ReArt(A, 编号)
            e.Handled = True
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

End Class
