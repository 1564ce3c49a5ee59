' Shows and edits the shared page header, footer and logo settings held in Comm.MyFooter and
' Comm.MyLogo. On each activation the window copies those settings into its controls, and each
' control's handler writes its new value straight back to Comm and raises ReFoot so a listener can
' refresh. Closing only hides the window, so the same instance and its controls are reused. Logo
' handlers raise ReFoot with "ELogo"; all other handlers raise it with "Change".
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class sign
    ''' <summary>
    ''' Raised after every edit that is written to Comm, with "Change" for header and footer items
    ''' and "ELogo" for the logo.
    ''' </summary>
    Event ReFoot(ByVal Act As String) '改变事件
    ''' <summary>
    ''' 窗体激活模块
    ''' </summary>
    Private Sub sign_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Assigning Text runs MainHeaderT_TextChanged when the value differs, which writes the
        ' same value back and raises ReFoot, so activation can fire change events itself.
        MainHeaderT.Text = Comm.MyFooter.MainHeader.Text
        MainHeaderS.IsChecked = Comm.MyFooter.MainHeader.IsShow
        SuboHeaderT.Text = Comm.MyFooter.SuboHeader.Text
        SuboHeaderS.IsChecked = Comm.MyFooter.SuboHeader.IsShow
        PageFooterT.Text = Comm.MyFooter.PageFooter.Text
        PageFooterS.IsChecked = Comm.MyFooter.PageFooter.IsShow
        PageCoderT.Text = Comm.MyFooter.PageCoder.Text
        PageCoderS.IsChecked = Comm.MyFooter.PageCoder.IsShow
        PageUrlT.Text = Comm.MyFooter.PageUrl.Text
        PageUrlS.IsChecked = Comm.MyFooter.PageUrl.IsShow
        ' Setting PageLogo.Text runs PageLogo_TextChanged, whose Uri throws on a path that is not
        ' absolute (the default logo's pack path). The logo show switch is set first, so the box
        ' shows the logo's state also then.
        PageLogoS.IsChecked = Comm.MyLogo.IsShow
        Try
            PageLogo.Text = Comm.MyLogo.Img
            Comm.MyLogo.Img = Comm.MyLogo.Img
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' 窗体关闭模块
    ''' </summary>
    Private Sub sign_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Cancelling the close and hiding keeps this instance alive, so it can be shown again and
        ' activation refills it.
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub FButton_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
    End Sub
#Region "页眉页尾设置"
    Private Sub MainHeaderT_TextChanged(sender As Object, e As TextChangedEventArgs) Handles MainHeaderT.TextChanged
        Comm.MyFooter.MainHeader.Text = MainHeaderT.Text
        RaiseEvent ReFoot("Change")
    End Sub
    Private Sub MainHeaderS_Click(sender As Object, e As RoutedEventArgs) Handles MainHeaderS.Click
        ' IsChecked is a nullable Boolean, so comparing with True makes an unset state count as
        ' off.
        If MainHeaderS.IsChecked = True Then
            Comm.MyFooter.MainHeader.IsShow = True
        Else
            Comm.MyFooter.MainHeader.IsShow = False
        End If
        RaiseEvent ReFoot("Change")
    End Sub
    Private Sub SuboHeaderT_TextChanged(sender As Object, e As TextChangedEventArgs)
        Comm.MyFooter.SuboHeader.Text = SuboHeaderT.Text
        RaiseEvent ReFoot("Change")
    End Sub
    Private Sub SuboHeaderS_Click(sender As Object, e As RoutedEventArgs) Handles SuboHeaderS.Click
        ' The first "=" assigns and the second compares, so IsShow gets whether the box is
        ' checked.
        Comm.MyFooter.SuboHeader.IsShow = SuboHeaderS.IsChecked = True
        RaiseEvent ReFoot("Change")
    End Sub
    Private Sub PageFooterT_TextChanged(sender As Object, e As TextChangedEventArgs)
        Comm.MyFooter.PageFooter.Text = PageFooterT.Text
        RaiseEvent ReFoot("Change")
    End Sub
    Private Sub PageUrlT_TextChanged(sender As Object, e As TextChangedEventArgs)
        Comm.MyFooter.PageUrl.Text = PageUrlT.Text
        RaiseEvent ReFoot("Change")
    End Sub
    Private Sub PageCoderT_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' SelectedValue is an Object and is converted to the Text type on assignment.
        Comm.MyFooter.PageCoder.Text = PageCoderT.SelectedValue
        RaiseEvent ReFoot("Change")
    End Sub
    Private Sub PageCoderS_Click(sender As Object, e As RoutedEventArgs) Handles PageCoderS.Click
        If PageCoderS.IsChecked = True Then
            Comm.MyFooter.PageCoder.IsShow = True
        Else
            Comm.MyFooter.PageCoder.IsShow = False
        End If
        RaiseEvent ReFoot("Change")
    End Sub
    Private Sub PageFooterS_Click(sender As Object, e As RoutedEventArgs) Handles PageFooterS.Click
        If PageFooterS.IsChecked = True Then
            Comm.MyFooter.PageFooter.IsShow = True
        Else
            Comm.MyFooter.PageFooter.IsShow = False
        End If
        RaiseEvent ReFoot("Change")
    End Sub
    Private Sub PageUrlS_Click(sender As Object, e As RoutedEventArgs) Handles PageUrlS.Click
        If PageUrlS.IsChecked = True Then
            Comm.MyFooter.PageUrl.IsShow = True
        Else
            Comm.MyFooter.PageUrl.IsShow = False
        End If
        RaiseEvent ReFoot("Change")
    End Sub
#End Region
#Region "LOGO"
    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' The chosen path goes into PageLogo.Text, which runs PageLogo_TextChanged; any
            ' exception from the picker or from that handler is swallowed here.
            Dim MyFord = New CyvoTo.Ford
            ' The filter offers png, jpg and jpeg images first, then all files.
            PageLogo.Text = MyFord.GetAs("图片文件 (*.png)|*.png|图片文件 (*.jpg)|*.jpg|图片文件 (*.jpeg)|*.jpeg|All files (*.*)|*.*")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub PageLogo_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' New Uri with UriKind.Absolute throws on relative text, so for such a path Elogo,
        ' MyLogo.Img and ReFoot are left unchanged and the exception goes to the caller.
        Dim IC = New Media.Imaging.BitmapImage(New Uri(PageLogo.Text, UriKind.Absolute))
        Elogo.Source = IC
        Comm.MyLogo.Img = PageLogo.Text
        RaiseEvent ReFoot("ELogo")
    End Sub
    Private Sub PageLogoS_Click(sender As Object, e As RoutedEventArgs) Handles PageLogoS.Click
        ' The nullable IsChecked is assigned as it stands, with no comparison to True.
        Comm.MyLogo.IsShow = (PageLogoS.IsChecked)
        RaiseEvent ReFoot("ELogo")
    End Sub
#End Region
End Class
