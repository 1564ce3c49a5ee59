' Provides a font size dialog that edits the 字号 of unit M and reports every change at once. The
' slider scales 默认字号 into 当前字号, whose setter writes the text box. The text box handler parses that
' text into M.字号 and calls 返回, which raises 已更新单元 with M serialized as JSON. Closing only hides
' the window.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports RalnoLio
Imports Newtonsoft.Json


Public Class 字号选择器
    Dim MFsize As Integer = 45
    Public Property 默认字号 As Integer
        Set(value As Integer)
            MFsize = value
            默认.Content = "默认字号:" & value
        End Set
        Get
            Return MFsize
        End Get
    End Property
    Public Property 当前字号 As Integer
        Set(value As Integer)
            当前.Text = value
        End Set
        Get
            ' Reads back from M, not from the text box, so text that failed to parse does not show
            ' up here.
            Return M.字号
        End Get
    End Property

    Public Property M As 模板.单元 = New 模板.单元
    Public Event 返回指令(ByVal 指令 As RalnoLio.模板.单元事件, ByVal 编号 As RalnoLio.模板.事件内容)

    Private Sub 滑动缩放_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)

    End Sub

    ''' <summary>
    ''' Size is MFsize scaled by the slider value as a percent. MFsize 45 with value 200 gives 90.
    ''' </summary>
    Private Sub 滑动缩放_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        当前字号 = CInt(MFsize * e.NewValue / 100)
    End Sub

    Private Sub 确定_Click(sender As Object, e As RoutedEventArgs)
        返回()
        ' 返回 reports M once more here, even though each edit of the text was already reported.
        Hide()
    End Sub

    Private Sub Me_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Hide()
        e.Cancel = True
    End Sub

    Private Sub 当前_TextChanged(sender As Object, e As TextChangedEventArgs)

        Try
            ' Non-integer text makes CInt throw. The empty Catch then leaves M unchanged and
            ' raises nothing.
            M.字号 = CInt(当前.Text)
            返回()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Keeps the dialog above other windows only while it is shown.
    ''' </summary>
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Visibility = Visibility.Visible Then
            Topmost = True
        Else
            Topmost = False
        End If

    End Sub
    Private Sub 返回()
        Try
            Dim c As New 模板.事件内容
            ' The update is addressed by the 编号 of whatever unit was last assigned to M.
            c.编号 = M.编号
            c.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(M)
            RaiseEvent 返回指令(RalnoLio.模板.单元事件.已更新单元, c)
        Catch ex As Exception

        End Try

    End Sub

End Class
