' Lets the user enter a custom paper width and height in a chosen unit, converts them to pixels
' and reports the result. Each edit of the width, the height or the unit is written into the 纸张
' object and then 返回 is called. 返回 computes 像素 from 尺寸 using 打印纸.Dpi, marks the paper as 自定义,
' shows the pixel size and raises 返回指令 with the paper serialized as JSON. Closing only hides the
' window, so the same instance and its 纸张 state persist between showings.
Imports CyvoTo
Imports RalnoLio
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports Newtonsoft.Json

Public Class 纸张设置器
    Inherits FenmetraControls.WindowBase

    Property 纸张 As New 纸
    Public Event 返回指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)

    Private Sub 纸张设置器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim li As New ObservableCollection(Of ComboLi)

        ' Each item pairs a 纸.单位 value as Key with its display text, and SelectedValuePath makes
        ' SelectedValue return that Key, which the handlers cast to Integer and store in 纸张.标准.
        li.Add(New ComboLi With {.Id = 0, .Key = 纸.单位.毫米, .Val = "毫米"})
        li.Add(New ComboLi With {.Id = 1, .Key = 纸.单位.厘米, .Val = "厘米"})
        li.Add(New ComboLi With {.Id = 2, .Key = 纸.单位.英寸, .Val = "英寸"})
        li.Add(New ComboLi With {.Id = 3, .Key = 纸.单位.像素, .Val = "像素"})

        单位.ItemsSource = li
        单位.SelectedValuePath = "Key"
        单位.DisplayMemberPath = "Val"
        单位.SelectedValue = 1

    End Sub

    Private Sub 确定_Click(sender As Object, e As RoutedEventArgs)
        返回()
        Topmost = False
        Me.Hide()

    End Sub

    Private Sub 纸张设置器_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Topmost = False
        Me.Hide()
        ' Cancelling the close keeps the window alive so it can be shown again, the same way
        ' 确定_Click hides it.
        e.Cancel = True
    End Sub

    Private Sub 宽度_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Text that does not convert to Integer, such as an empty box while the user types, throws
        ' here and is silently ignored, which leaves 纸张 unchanged.
        Try
            纸张.标准 = CInt(单位.SelectedValue)
            纸张.尺寸 = New Size(CInt(宽度.Text), CInt(高度.Text))
            返回()
        Catch ex As Exception

        End Try


    End Sub

    Private Sub 高度_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            纸张.标准 = CInt(单位.SelectedValue)
            纸张.尺寸 = New Size(CInt(宽度.Text), CInt(高度.Text))
            返回()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub 返回()
        Dim t As New 模板.事件内容
        Select Case 纸张.标准
            Case 纸.单位.像素
                纸张.像素 = 纸张.尺寸

            ' For example, 21 cm at a Dpi of 96 gives 21*96/2.54 ≈ 793.7 pixels, and a 标准 that
            ' matches none of these cases leaves 像素 as it was.
            Case 纸.单位.厘米
                纸张.像素 = New Size(纸张.尺寸.Width * 打印纸.Dpi() / 2.54, 纸张.尺寸.Height * 打印纸.Dpi() / 2.54)

            Case 纸.单位.毫米
                纸张.像素 = New Size(纸张.尺寸.Width * 打印纸.Dpi() / 25.4, 纸张.尺寸.Height * 打印纸.Dpi() / 25.4)


            Case 纸.单位.英寸
                纸张.像素 = New Size(纸张.尺寸.Width * 打印纸.Dpi(), 纸张.尺寸.Height * 打印纸.Dpi())


        End Select
        纸张.纸张 = 纸.纸型.自定义
        像素.Text = "像素值：" & CInt(纸张.像素.Width) & "," & CInt(纸张.像素.Height)

        t.编号 = 0
        t.信息 = JsonConvert.SerializeObject(纸张)
        RaiseEvent 返回指令(模板.单元事件.显示纸张信息, t)
    End Sub

    Private Sub 单位_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        纸张.标准 = CInt(单位.SelectedValue)

        返回()
    End Sub

    Private Sub 纸张设置器_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        像素.Text = "像素值：" & CInt(纸张.像素.Width) & "," & CInt(纸张.像素.Height)

        Topmost = True
    End Sub
End Class
