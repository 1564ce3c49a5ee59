' Hosts the font picker control, fills it when loaded, and passes the picked font library on to
' its own listeners before closing.
Imports FenmetraControls

Class 字体选择器 : Inherits WindowBase
    Sub 加载()
        Try
            选择器.字体()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Public Event 返回字库(K As 系统字体.字库)
    Private Sub 选择器_返回字库(K As 系统字体.字库) Handles 选择器.返回字库
        ' This is raised before Close, so handlers get the choice while the window still exists.
        RaiseEvent 返回字库(K)
        Me.Close()
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        ' The window stays above other windows only while it is shown.
        If Me.Visibility = Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub
End Class
