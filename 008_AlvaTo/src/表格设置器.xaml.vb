' Edits the grid layout of a RalnoLio.Page held in 页参 and hands the result back as JSON. A caller
' sets 页参 and calls 页参赋值, which fills the text boxes from the page and makes each box read-only
' when the matching 参配 flag is False. Each TextChanged handler then writes its value straight into
' 页参 and recomputes the row or column total, ignoring text that fails to convert. FBtn_Click
' derives the cell count and cell size, serializes 页参 and raises 返回指令. Closing only hides the
' window, so one instance and its 页参 are reused.
Imports System.ComponentModel
Imports System.Printing
Imports System.Windows
Imports System.Windows.Controls
Imports CyvoTo.替换
Imports RalnoLio
Imports Newtonsoft.Json

Public Class 表格设置器
    Inherits MoluControls.WindowBase

    ''' <summary>
    ''' Raised only by FBtn_Click, with command 1 and the serialized page in the content's 信息.
    ''' </summary>
    Public Event 返回指令(指令 As RalnoLio.模板.单元事件, 编号 As RalnoLio.模板.事件内容)
    ''' <summary>
    ''' Edits are applied to this object as they are typed, so hiding the window without confirming
    ''' does not undo them.
    ''' </summary>
    Public Property 页参 As New RalnoLio.Page

    Private Sub 表格设置器_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Me.Hide()
        ' Cancelling keeps the window and its state alive so it can be shown again.
        e.Cancel = True '中断关闭
    End Sub


    Private Sub 表格设置器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    End Sub


    ''' <summary>
    ''' 按照Page.XYN等，更新数据
    ''' </summary>
    Public Sub 页参赋值()
        内行.Text = "" & 页参.内行
        外行.Text = "" & 页参.XYN.Height
        总行.Text = "" & 页参.内行 * 页参.XYN.Height

        内列.Text = "" & 页参.内列
        外列.Text = "" & 页参.XYN.Width
        总列.Text = "" & 页参.内列 * 页参.XYN.Width

        格宽.Text = 像素为毫米(页参.Csize.Width)
        格长.Text = IIf(等比.IsChecked.Value = True, 像素为毫米(页参.Csize.Width), 像素为毫米(页参.Csize.Height))
        格宽.IsEnabled = IIf(等比.IsChecked.Value = True, False, True)


        外框.Text = "" & 页参.WaiKuang
        框距.Text = "" & CyvoTo.数据.边界.转整数(页参.KuangJu)

        内行.IsReadOnly = IIf(页参.参配.内行 = True, False, True)
        外行.IsReadOnly = IIf(页参.参配.外行 = True, False, True)
        总行.IsReadOnly = IIf(页参.参配.总行 = True, False, True)

        内列.IsReadOnly = IIf(页参.参配.内列 = True, False, True)
        外列.IsReadOnly = IIf(页参.参配.外列 = True, False, True)
        总列.IsReadOnly = IIf(页参.参配.总列 = True, False, True)

        格长.IsReadOnly = IIf(页参.参配.格长 = True, False, True)
        格宽.IsReadOnly = IIf(页参.参配.格宽 = True, False, True)

        外框.IsReadOnly = IIf(页参.参配.外框 = True, False, True)
        框距.IsReadOnly = IIf(页参.参配.外框 = True, False, True)


        等比上.Visibility = IIf(页参.参配.等比 = True, Windows.Visibility.Collapsed, Windows.Visibility.Visible)
    End Sub

    ''' <summary>
    ''' Each PreviewMouseUp handler below only shows a warning when its box is read-only; the
    ''' read-only box itself already blocks the edit.
    ''' </summary>
    Private Sub 外行_PreviewMouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        If 外行.IsReadOnly = True Then
            MoluControls.日志.警告("", 1000)
        End If
    End Sub

    Private Sub 内行_PreviewMouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        If 内行.IsReadOnly = True Then
            MoluControls.日志.警告("", 1000)
        End If
    End Sub

    Private Sub 总行_PreviewMouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        If 总行.IsReadOnly = True Then
            MoluControls.日志.警告("", 1000)
        End If
    End Sub

    Private Sub 外列_PreviewMouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        If 外列.IsReadOnly = True Then
            MoluControls.日志.警告("", 1000)
        End If
    End Sub

    Private Sub 内列_PreviewMouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        If 内列.IsReadOnly = True Then
            MoluControls.日志.警告("", 1000)
        End If
    End Sub

    Private Sub 总列_PreviewMouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        If 总列.IsReadOnly = True Then
            MoluControls.日志.警告("", 1000)
        End If
    End Sub


    Private Sub 格长_PreviewMouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        If 格长.IsReadOnly = True Then
            MoluControls.日志.警告("", 1000)
        End If
    End Sub

    Private Sub 格宽_PreviewMouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        If 格宽.IsReadOnly = True Then
            MoluControls.日志.警告("", 1000)
        End If
    End Sub

    Private Sub 外框_PreviewMouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        If 外框.IsReadOnly = True Then
            MoluControls.日志.警告("", 1000)
        End If
    End Sub


    ''' <summary>
    ''' This overlay is visible only when 参配.等比 is False; clicking it flips the checkbox by hand and
    ''' disables 格宽 while equal ratio is on.
    ''' </summary>
    Private Sub 等比上_PreviewMouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        If 等比.IsChecked = True Then
            等比.IsChecked = False
            格宽.IsEnabled = True
        Else
            等比.IsChecked = True
            格宽.IsEnabled = False
        End If
    End Sub

    ''' <summary>
    ''' Turning equal ratio on copies 格长 into 格宽, which then runs 格宽_TextChanged.
    ''' </summary>
    Private Sub 等比_Click(sender As Object, e As RoutedEventArgs)
        If 等比.IsChecked = True Then
            格宽.Text = 格长.Text
        End If
    End Sub

    Private Sub 格宽_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Non-numeric text makes CDbl or 毫米转像素 throw, and the empty catch leaves the pixel label
        ' as it was.
        Try
            ' TextChanged can fire while the XAML is still loading, before 等比 is assigned.
            If 等比 IsNot Nothing Then
                If 等比.IsChecked = True Then
                    ' Copying only when the values differ stops the two handlers from copying back
                    ' and forth; once both boxes read 20, the next change finds them equal and
                    ' stops.
                    If CDbl(格长.Text) <> CDbl(格宽.Text) Then 格长.Text = 格宽.Text
                End If

                格宽_.Text = "毫米，约" & 毫米转像素(格宽.Text) & "像素"
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub 格长_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            If 等比 IsNot Nothing Then
                If 等比.IsChecked = True Then
                    If CDbl(格长.Text) <> CDbl(格宽.Text) Then 格宽.Text = 格长.Text
                End If

                格长_.Text = "毫米，约" & 毫米转像素(格长.Text) & "像素"
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub 外行_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            ' Outer rows live in XYN.Height while the width is kept; 外行 4 with 内行 3 gives 总行 12.
            If 内行 IsNot Nothing Then
                页参.XYN = New Size(CInt(页参.XYN.Width), CInt(外行.Text))
                总行.Text = CInt(外行.Text) * CInt(内行.Text)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub 内行_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            ' The text is stored into 页参.内行 through implicit conversion, then the total is
            ' recomputed as outer times inner.
            If 外行 IsNot Nothing And 总行 IsNot Nothing Then
                页参.内行 = 内行.Text
                总行.Text = CInt(外行.Text) * CInt(内行.Text)
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub 外列_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            ' Outer columns live in XYN.Width while the height is kept; 外列 2 with 内列 5 gives 总列
            ' 10.
            If 总列 IsNot Nothing Then
                页参.XYN = New Size(CInt(外列.Text), CInt(页参.XYN.Height))
                总列.Text = CInt(外列.Text) * CInt(内列.Text)
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub 内列_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            If 总列 IsNot Nothing Then
                页参.内列 = 内列.Text
                总列.Text = CInt(外列.Text) * CInt(内列.Text)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FBtn_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()

        '********************************************************************************
        页参.Snum = 页参.XYN.Width * 页参.XYN.Height '按照新的行列数设置格子数量
        ' 格宽 gives the pixel width and 格长 the height; CInt rounds fractional millimetres, and if
        ' either box fails to convert the previous Csize is kept.
        Try
            页参.Csize = New Size(毫米转像素(CInt(格宽.Text)), 毫米转像素(CInt(格长.Text)))
        Catch ex As Exception
        End Try
        页参.Cli.Clear()

        ' Cli is emptied just above, so the serialized page carries no Cli entries.
        Dim xx As New RalnoLio.模板.事件内容
        xx.编号 = 0
        xx.信息 = JsonConvert.SerializeObject(页参)
        RaiseEvent 返回指令(1, xx)

    End Sub

    Private Sub 外框_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Text that does not convert leaves WaiKuang unchanged.
        Try
            页参.WaiKuang = CInt(外框.Text)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub 框距_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' One integer becomes an equal margin on all four sides; 页参赋值 reads it back through
        ' 边界.转整数.
        Try
            页参.KuangJu = New Thickness(CInt(框距.Text))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 可见性变化时，控制topmost的值
    ''' </summary>
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        ' Topmost follows visibility, so the shown dialog stays above other windows and gives that
        ' up once hidden.
        If Me.Visibility = Visibility.Visible Then Me.Topmost = True Else Me.Topmost = False
    End Sub

End Class
