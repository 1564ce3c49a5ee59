Imports CyvoTo
Imports FenmetraControls

''' <summary>
''' The option group of the property rows: a row of radio buttons, or in 列表 mode a drop-down. 列表
''' holds the options (key, text); 选项 the chosen positions; 默认 the keys chosen when it reloads.
''' A click raises 重新选择 and 返回选择 with the chosen text.
''' </summary>
Public Class 选择组
    Inherits UserControl
    Public Enum 选择类型
        单选
        列表
    End Enum
    Public Event 重新选择()
    Public Event 返回选择(s As String)

    Public Shared ReadOnly 倒角Property As DependencyProperty = DependencyProperty.Register("倒角", GetType(Integer), GetType(选择组), New PropertyMetadata(0, Sub(d, e) CType(d, 选择组).设置()))
    Public Shared ReadOnly 标距Property As DependencyProperty = DependencyProperty.Register("标距", GetType(Thickness), GetType(选择组), New PropertyMetadata(New Thickness(0), Sub(d, e) CType(d, 选择组).设置()))
    Public Property 倒角 As Integer
        Get
            Return GetValue(倒角Property)
        End Get
        Set(value As Integer)
            SetValue(倒角Property, value)
        End Set
    End Property
    Public Property 标距 As Thickness
        Get
            Return GetValue(标距Property)
        End Get
        Set(value As Thickness)
            SetValue(标距Property, value)
        End Set
    End Property

    Public Property 类型 As 选择类型 = 选择类型.单选
    Public Property 列表 As New List(Of KeyVal)
    Public Property 选项 As New List(Of Integer) From {0}
    Public Property 默认 As New List(Of Short)
    Public Property 组名 As String = ""
    Public Property 间距 As Integer = 2
    Public Property 字号 As Integer = 12
    ''' <summary>Width of each option button (0 = as wide as its text).</summary>
    Public Property 标号 As Integer = 0
    Public Property 高度 As Integer = 24
    ''' <summary>How far a key may lie from a 默认 value and still be chosen by 重选.</summary>
    Public Property 公差 As Integer = 0
    Public Property 来源 As String = ""

    ''' <summary>Options from plain texts: each text's key is its position.</summary>
    Public WriteOnly Property 列值 As List(Of String)
        Set(value As List(Of String))
            列表 = value.Select(Function(v, i) New KeyVal With {.key = i, .Val = v}).ToList
        End Set
    End Property
    ''' <summary>The first chosen position, -1 when none.</summary>
    Public ReadOnly Property 首项 As Integer
        Get
            Return If(选项.Count > 0, 选项(0), -1)
        End Get
    End Property
    ''' <summary>The text of the last option, the one that stands for free input.</summary>
    Public ReadOnly Property 未项 As String
        Get
            Return If(列表.Count > 0, 列表.Last.Val, "")
        End Get
    End Property

    Private ReadOnly 按钮 As New List(Of RadioButton)
    Private ReadOnly 下拉 As New ComboBox
    Private 载入中 As Boolean

    ''' <summary>Rebuilds the options from 列表 and chooses those whose key is in 默认 (else the first).</summary>
    Public Sub 重载()
        选项 = 匹配(0)
        If 选项.Count = 0 Then 选项.Add(0)
        载入中 = True
        按钮.Clear()
        If 类型 = 选择类型.列表 Then
            下拉.Items.Clear()
            列表.ForEach(Sub(k) 下拉.Items.Add(k.Val))
            Content = 下拉
        Else
            Dim sp As New StackPanel With {.Orientation = Orientation.Horizontal}
            For i = 0 To 列表.Count - 1
                Dim r As New RadioButton With {.Content = 列表(i).Val, .Tag = i, .GroupName = 组名 & GetHashCode(), .VerticalContentAlignment = VerticalAlignment.Center}
                AddHandler r.Click, AddressOf 按钮_Click
                按钮.Add(r)
                sp.Children.Add(r)
            Next
            Content = sp
        End If
        载入中 = False
        设置()
        选择()
    End Sub
    ''' <summary>Chooses the options whose key lies within 公差 of a 默认 value; with none, the last one.</summary>
    Public Sub 重选()
        选项 = 匹配(公差)
        If 选项.Count = 0 AndAlso 列表.Count > 0 Then 选项.Add(列表.Count - 1)
        选择()
    End Sub
    Private Function 匹配(差 As Integer) As List(Of Integer)
        Return Enumerable.Range(0, 列表.Count).Where(Function(i) 默认.Any(Function(d) Math.Abs(列表(i).key - d) <= 差)).ToList
    End Function
    ''' <summary>Shows 选项 as chosen, raising nothing.</summary>
    Public Sub 选择()
        载入中 = True
        For i = 0 To 按钮.Count - 1
            按钮(i).IsChecked = 选项.Contains(i)
        Next
        If 类型 = 选择类型.列表 Then 下拉.SelectedIndex = If(首项 < 列表.Count, 首项, -1)
        载入中 = False
    End Sub
    ''' <summary>Applies spacing, corner, font size, width and height to the options.</summary>
    Public Sub 设置()
        For Each r In 按钮
            r.Margin = New Thickness(0, 0, 间距, 0)
            r.Padding = 标距
            r.FontSize = 字号
            r.Height = 高度
            If 标号 > 0 Then r.Width = 标号
            ControlAttachProperty.SetCornerRadius(r, New CornerRadius(倒角))
        Next
        下拉.FontSize = 字号
        下拉.Height = 高度
        ControlAttachProperty.SetCornerRadius(下拉, New CornerRadius(倒角))
    End Sub
    Private Sub 按钮_Click(sender As Object, e As RoutedEventArgs)
        选中(CInt(CType(sender, RadioButton).Tag))
    End Sub
    Private Sub 下拉_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If 下拉.SelectedIndex >= 0 Then 选中(下拉.SelectedIndex)
    End Sub
    Private Sub 选中(i As Integer)
        If 载入中 Then Return
        选项 = New List(Of Integer) From {i}
        RaiseEvent 重新选择()
        RaiseEvent 返回选择(列表(i).Val)
    End Sub
    Public Sub New()
        AddHandler 下拉.SelectionChanged, AddressOf 下拉_SelectionChanged
    End Sub
End Class
