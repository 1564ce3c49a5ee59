Imports System.Windows
Imports RalnoLio.模板
Imports Newtonsoft.Json

Public Class 行列设置器
    Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)
    Public Property 页参 As New RalnoLio.Page
    Private Sub 确认_Click(sender As Object, e As RoutedEventArgs)
        MyBase.Hide()

        ' Width and Height are edited on the read size and written back, and Snum becomes their
        ' product, so 3 and 4 give 12.
        Dim 尺寸 = 页参.XYN
        ' If 行 fails to convert, both old values stay; if only 列 fails, the new width is kept.
        Try
            尺寸.Width = 行.Text
            尺寸.Height = 列.Text
        Catch ex As Exception
        End Try
        页参.XYN = 尺寸
        页参.Snum = 页参.XYN.Width * 页参.XYN.Height
        Dim 内容 As New 事件内容
        内容.编号 = 0
        内容.信息 = JsonConvert.SerializeObject(页参)
        ' Command 1 sends the whole page as JSON with number 0.
        RaiseEvent 返回指令(1, 内容)
    End Sub

    Private Sub 表格设置器_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        MyBase.Hide() '只是隐藏此窗体
        e.Cancel = True
    End Sub
    ''' <summary>
    ''' 行 gets the width and 列 the height, the same pairing that 确认_Click reads back.
    ''' </summary>
    Public Sub 页参赋值()
        行.Text = 页参.XYN.Width
        列.Text = 页参.XYN.Height
    End Sub

End Class
