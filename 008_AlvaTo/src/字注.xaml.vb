' Renders one character cell with an annotation beneath it and reports clicks on it. 设置 copies the
' public properties into the template unit M, hands M to the character control 字 and sizes the
' control; SetC later refreshes only the character text. A left-button release sends 编号 and the
' JSON form of M to the host through 返回指令.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

Public Class 字注
    Private M As New RalnoLio.模板.单元

    Public Property 编号 As Long = 0
    Public Property 文字 As String = ""
    Public Property 注释 As String = ""

    Public Property 尺寸 As New Size(120, 150)
    Public Property 字体 As System.Windows.Media.FontFamily = RalnoLio.模板.字体库.楷体
    Public Event 返回指令(指令 As RalnoLio.模板.单元事件, 编号 As RalnoLio.模板.事件内容)

    Public Sub 设置()
        Try
            字高.Height = New GridLength(尺寸.Width)
            M.边框 = New Thickness(0, 0, 0, 1)
            M.字体 = 字体
            ' The cell is square on the width, so the default width of 120 gives a 120×120 cell
            ' and a font size of 84.
            M.字号 = 尺寸.Width * 0.7
            M.尺寸 = New Size(尺寸.Width, 尺寸.Width)
            M.底格 = New RalnoLio.DLineS With {.Name = "米字格"}
            M.卡片.汉字 = 文字
            字.M = M
            字.SetCon("")
            字.SetT()
            字.SetDi(False)
            字.SetBD()
            注.Text = 注释
            Me.Width = 尺寸.Width
            Me.Height = 尺寸.Height
        Catch ex As Exception
            ' Any failure while configuring is shown in a message box, not rethrown.
            MsgBox(ex.ToString)
        End Try

    End Sub
    Public Sub SetC()

        M.卡片.汉字 = 文字
        字.M = M
        字.SetCon("")
    End Sub
    Private Sub DCBorder_MouseDoubleClick()
        MsgBox("因双击选择造成了很严重的BUG,故而当前选择字体只需单击即可")
    End Sub

    Private Sub DCBorder_MouseEnter(sender As Object, e As MouseEventArgs)
        框.Background = CyvoTo.颜色.笔刷(50, CyvoTo.颜色.中国.丁香色)
    End Sub

    Private Sub DCBorder_MouseLeave(sender As Object, e As MouseEventArgs)
        框.Background = CyvoTo.颜色.微透笔刷
    End Sub

    Private Sub 框_MouseDown(sender As Object, e As MouseButtonEventArgs)
    End Sub

    Private Sub 框_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        MsgBox("单机")
        Dim NN As New RalnoLio.模板.事件内容
        NN.编号 = 编号
        ' The payload carries all of M's serialized state, so the receiver sees the current style
        ' settings.
        NN.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(M)

        RaiseEvent 返回指令(RalnoLio.模板.单元事件.点击查看样式, NN)
    End Sub
End Class
