''' <summary>
''' A tile of the template gallery for one local image (img): clicking it raises 打开 with the
''' file; when Dbtn is set its 删除 button raises 删除 with the file.
''' </summary>
Public Class DIbutton
    Inherits IBtn

    Public Event 打开(p As String)
    Public Event 删除(p As String)
    Public Property img As String = ""
    Private ReadOnly 名称 As New TextBlock With {.VerticalAlignment = VerticalAlignment.Bottom}
    Private ReadOnly 删 As New Button With {.Content = "删除", .Visibility = Visibility.Collapsed, .HorizontalAlignment = HorizontalAlignment.Right, .VerticalAlignment = VerticalAlignment.Top}

    Public Sub New()
        Dim G As New Grid
        G.Children.Add(名称)
        G.Children.Add(删)
        Content = G
        AddHandler 删.Click, Sub(s, e)
                                 e.Handled = True
                                 RaiseEvent 删除(img)
                             End Sub
    End Sub

    Public Property Text As String
        Get
            Return 名称.Text
        End Get
        Set(value As String)
            名称.Text = value
        End Set
    End Property

    Public Property Dbtn As Boolean
        Get
            Return 删.Visibility = Visibility.Visible
        End Get
        Set(value As Boolean)
            删.Visibility = If(value, Visibility.Visible, Visibility.Collapsed)
        End Set
    End Property

    Protected Overrides Sub OnClick()
        MyBase.OnClick()
        RaiseEvent 打开(img)
    End Sub
End Class
