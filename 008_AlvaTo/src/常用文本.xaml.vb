' A window that keeps a list of label entries stored as JSON in Sign.Eset under the application
' base directory and shows each one as a row control in Lbox. On load it reads and deserializes
' the file, then rebuilds the rows. Each row reports commands through 接收指令, which passes inserts
' on through the window's own event; removals and other commands save the list and rebuild.
' Closing only hides the window.
Imports System.Windows
Imports CyvoTo
Imports MoluControls
Imports RalnoLio
Imports Newtonsoft.Json

Public Class 常用文本

    Inherits WindowBase
    Property 列表 As New List(Of RalnoLio.Label)

    Public Event 返回指令 As 返回指令EventHandler

    Private Sub 添加_Click(sender As Object, e As RoutedEventArgs)
        Dim d As New RalnoLio.Label
        ' The new entry is added only in memory and on screen; it reaches Sign.Eset when a later
        ' row command saves the list.
        d.Id = Unix.Ms(0)
        列表.Add(d)

        Dim p As New 文本列表
        AddHandler p.返回指令, AddressOf 接收指令
        p.Li = d
        ' Count is read after the Add, so the first item gets 1 Mod 2 = 1 and the flag is true.
        ' This matches 重载's (index + 1) Mod 2 for index 0.
        p.偶 = 列表.Count Mod 2 <> 0
        p.Height = 50
        Lbox.Children.Add(p)

    End Sub
    Delegate Sub 返回指令EventHandler(指令 As RalnoLio.模板.单元事件, 编号 As RalnoLio.模板.事件内容)
    ''' <summary>
    ''' Cancelling the close keeps this instance and its list alive, so the window can be shown
    ''' again.
    ''' </summary>
    Private Sub 常用文本__Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Hide()
        e.Cancel = True
    End Sub

    Private Sub 接收指令(事件 As RalnoLio.模板.单元事件, 内容 As RalnoLio.模板.事件内容)

        Select Case 事件
            Case RalnoLio.模板.单元事件.插入
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.插入, 内容)
                Return

            Case RalnoLio.模板.单元事件.移除
                Dim d = JsonConvert.DeserializeObject(Of RalnoLio.Label)(内容.信息)
                ' Removal is matched by Id, not by position. If nothing matches, the list is
                ' unchanged but is still saved and rebuilt.
                Dim f As Integer = 列表.FindIndex(Function(x) x.Id = d.Id)
                If f >= 0 Then

                    列表.RemoveAt(f)
                End If
                文件.保存(AppDomain.CurrentDomain.BaseDirectory, "Sign.Eset", JsonConvert.SerializeObject(列表))
                重载()

            Case Else



                Dim d = JsonConvert.DeserializeObject(Of RalnoLio.Label)(内容.信息)
                Dim f As RalnoLio.Label = 列表.Find(Function(x) x.Id = d.Id)
                文件.保存(AppDomain.CurrentDomain.BaseDirectory, "Sign.Eset", JsonConvert.SerializeObject(列表))
                重载()


        End Select
    End Sub

    Private Sub 常用文本_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Try
            ' If reading or parsing fails, the message is shown and 列表 keeps its previous value.
            Dim sss As String = 文件.读取(AppDomain.CurrentDomain.BaseDirectory & "Sign.Eset")
            列表 = JsonConvert.DeserializeObject(Of List(Of RalnoLio.Label))(sss)
            重载()

        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged

        If Me.Visibility = Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub

    Sub 重载()
        ' The rebuild throws away every row and creates new ones, each with its own handler.
        Lbox.Children.Clear()
        For index = 0 To 列表.Count - 1
            Dim d = 列表(index)
            Dim p As New 文本列表
            AddHandler p.返回指令, AddressOf 接收指令
            p.Li = d
            p.偶 = (index + 1) Mod 2 <> 0
            p.Height = 50
            Lbox.Children.Add(p)

            p.重载()

        Next
    End Sub
End Class
