Imports CyvoTo

''' <summary>A preset of a 预设输入: its picture, caption and the value it stands for.</summary>
Public Class 预设数据
    Public Property 图 As String = ""
    Public Property 文 As String = ""
    Public Property 赋值 As String = ""
End Class

''' <summary>An option of a 项目选择: its place in the row (左/中/右), picture and command.</summary>
Public Class 选择数据
    Public Property 组合 As String = ""
    Public Property 图标 As String = ""
    Public Property 命令 As String = ""
End Class

''' <summary>
''' A titled row of toggle options, from 菜单选项 (comma-separated) or 项目 (选择数据). With 类型 "排斥" one
''' option is on at a time. A click raises 返回选择 (the clicked position and all positions on) and
''' 返回指令 (the option's command).
''' </summary>
Public Class 项目选择
    Inherits UserControl
    Public Class 返回数据
        Public Property 单选 As Integer = -1
        Public Property 多选 As New List(Of Integer)
    End Class
    Public Event 返回选择(数据 As 返回数据)
    Public Event 返回指令(指令 As String)

    Public Property 类型 As String = ""
    Public Property 编号 As String = ""
    Public Property 占位 As String = ""
    ''' <summary>
    ''' The show rule of the form pages: "!行名=选项" shows the row only while the row 行名 of the same
    ''' view has 选项 on, "!行名" only while 行名 has an option on.
    ''' </summary>
    Public Property 预设 As String = ""
    Public Property 图标 As String = ""
    Public Property 标题 As String
        Get
            Return CStr(名称.Content)
        End Get
        Set(value As String)
            名称.Content = value
            名称.Visibility = If(String.IsNullOrEmpty(value), Visibility.Collapsed, Visibility.Visible)
        End Set
    End Property
    Public Property Title As String
        Get
            Return 标题
        End Get
        Set(value As String)
            标题 = value
        End Set
    End Property
    Private 命令 As New List(Of String)
    Public Property 菜单选项 As String
        Get
            Return String.Join(",", 命令)
        End Get
        Set(value As String)
            重建(Split(value, ",").Select(Function(x) New 选择数据 With {.命令 = x.Trim}).Where(Function(x) x.命令 <> ""))
        End Set
    End Property
    Public WriteOnly Property 项目 As IEnumerable
        Set(value As IEnumerable)
            重建(value.OfType(Of 选择数据))
        End Set
    End Property
    ''' <summary>The option on: its position, or its command text.</summary>
    Public Property 默认 As String
        Get
            Return String.Join(",", 开())
        End Get
        Set(value As String)
            ' Set ahead of the options (an attribute written before 菜单选项), it waits for them.
            If 按钮.Count = 0 Then 待默认 = value : Return
            Dim i = If(IsNumeric(value), CInt(value), 命令.IndexOf(value))
            For j = 0 To 按钮.Count - 1
                按钮(j).IsChecked = (j = i)
            Next
        End Set
    End Property
    ''' <summary>
    ''' Shows a rule object's flags: an option is on when the Boolean named by its command (or by its
    ''' command and 同步) is True.
    ''' </summary>
    Public WriteOnly Property 规则 As Object
        Set(value As Object)
            For j = 0 To 按钮.Count - 1
                Dim p = If(value.GetType.GetProperty(命令(j)), value.GetType.GetProperty(命令(j) & "同步"))
                按钮(j).IsChecked = p IsNot Nothing AndAlso p.GetValue(value) = True
            Next
        End Set
    End Property
    ''' <summary>Turns on the positions of a comma list (negative ones are skipped), the others off.</summary>
    Public Sub 选项(s As String)
        Dim on_ = Split(s, ",").Where(Function(x) IsNumeric(x)).Select(Function(x) CInt(x)).ToList
        For j = 0 To 按钮.Count - 1
            按钮(j).IsChecked = on_.Contains(j)
        Next
    End Sub

    Private ReadOnly 名称 As New Label With {.VerticalContentAlignment = VerticalAlignment.Center, .Visibility = Visibility.Collapsed}
    Private ReadOnly 行 As New StackPanel With {.Orientation = Orientation.Horizontal}
    Private ReadOnly 按钮 As New List(Of Primitives.ToggleButton)
    Private 待默认 As String = ""
    Private Event 已变()
    Private 依 As 项目选择
    Private 依值 As String = ""
    Public Sub New()
        行.Children.Add(名称)
        Content = 行
    End Sub
    Private Sub 接规则(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If 依 IsNot Nothing OrElse 预设 = "" Then Return
        Dim r = Split(预设.TrimStart("!"c), "=")
        依 = TryCast(FindName(r(0)), 项目选择)
        If 依 Is Nothing Then Return
        依值 = If(r.Length > 1, r(1), "")
        AddHandler 依.已变, AddressOf 显隐
        显隐()
    End Sub
    Private Sub 显隐()
        Dim 开的 = 依.开().Select(Function(j) 依.命令(j)).ToList
        Visibility = If(If(依值 = "", 开的.Count > 0, 开的.Contains(依值)), Visibility.Visible, Visibility.Collapsed)
    End Sub
    Private Function 开() As List(Of Integer)
        Return Enumerable.Range(0, 按钮.Count).Where(Function(j) 按钮(j).IsChecked = True).ToList
    End Function
    Private Sub 重建(项 As IEnumerable(Of 选择数据))
        按钮.ForEach(Sub(b) 行.Children.Remove(b))
        按钮.Clear()
        命令 = 项.Select(Function(x) x.命令).ToList
        For Each x In 项
            Dim b As New Primitives.ToggleButton With {.Tag = 按钮.Count, .ToolTip = x.命令, .MinWidth = 28, .Margin = New Thickness(1, 0, 1, 0), .Padding = New Thickness(4, 0, 4, 0)}
            b.Content = x.命令
            ' The picture, when it can be loaded, stands for the command text.
            Try
                If x.图标 <> "" Then b.Content = New Image With {.Source = New BitmapImage(New Uri(x.图标, UriKind.RelativeOrAbsolute)), .Height = 20}
            Catch ex As Exception
            End Try
            AddHandler b.Click, AddressOf 按钮_Click
            AddHandler b.Checked, Sub() RaiseEvent 已变()
            AddHandler b.Unchecked, Sub() RaiseEvent 已变()
            按钮.Add(b)
            行.Children.Add(b)
        Next
        If 待默认 <> "" Then 默认 = 待默认 : 待默认 = ""
    End Sub
    Private Sub 按钮_Click(sender As Object, e As RoutedEventArgs)
        Dim i = CInt(CType(sender, FrameworkElement).Tag)
        If 类型 = "排斥" Then 默认 = i
        RaiseEvent 返回选择(New 返回数据 With {.单选 = i, .多选 = 开()})
        RaiseEvent 返回指令(命令(i))
    End Sub
End Class
