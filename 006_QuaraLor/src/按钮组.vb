Imports FenmetraControls

''' <summary>
''' A row of buttons: 文本 names them (comma-separated) and 图标 gives their icons in the same order.
''' A click raises 返回指令 with the button's name.
''' </summary>
Public Class 按钮组
    Inherits UserControl
    Public Event 返回指令(指令 As String)
    Private _图标 As String = ""
    Private _文本 As String = ""
    Public Property 图标 As String
        Get
            Return _图标
        End Get
        Set(value As String)
            _图标 = value
            重建()
        End Set
    End Property
    Public Property 文本 As String
        Get
            Return _文本
        End Get
        Set(value As String)
            _文本 = value
            重建()
        End Set
    End Property
    Public Property 间距 As Integer = 2
    Public Property 留白 As Thickness = New Thickness(4, 0, 4, 0)
    Public Property 圆角 As Integer = 3

    Private Sub 重建()
        Dim 名 = Split(_文本, ",").Where(Function(x) x <> "").ToList
        Dim 图 = Split(_图标, ",")
        Dim sp As New StackPanel With {.Orientation = Orientation.Horizontal}
        For i = 0 To 名.Count - 1
            Dim b As New MButton With {.Content = 名(i), .Tag = 名(i), .MIcon = If(i < 图.Length, 图(i), ""), .MToolTip = 名(i),
                .Margin = New Thickness(间距, 0, 0, 0), .Padding = 留白, .CornerRadius = New CornerRadius(圆角)}
            AddHandler b.Click, Sub(s, e) RaiseEvent 返回指令(CStr(CType(s, MButton).Tag))
            sp.Children.Add(b)
        Next
        Content = sp
    End Sub
End Class
