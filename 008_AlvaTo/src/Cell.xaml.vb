' Lets the user rescale a cell from its original size OSize, by a percentage slider or by typing
' into the MM box, and reports the result through 返回指令 with 同步 as a Size serialized to JSON. Each
' slider move runs SetViewSize on the UI thread, which refreshes the labels, writes MM and sends
' the size with 编号 1. Edits to MM fill PX and Nsize, and the OK button hides the window and sends
' Nsize with 编号 0. Activation resets the slider to 100, and closing only hides the window.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports MoluControls
Imports RalnoLio
Partial Public Class Cell
    Inherits MoluControls.WindowBase
    Public Event 返回指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)
    ''' <summary>
    ''' The original size that slider percentages scale. It is read on every activation and slider
    ''' change, so it must be set before the window is shown.
    ''' </summary>
    Public Property OSize As Size = New Size(50, 50)
    ''' <summary>
    ''' The last computed target size. MM_TextChanged and SetViewSize overwrite it, and IsOk_Click
    ''' sends it.
    ''' </summary>
    Private Nsize As New Size(50, 50)
    Private Sub Slider_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        ' Each slider change queues one SetViewSize call at SystemIdle dispatcher priority, so it
        ' runs on the UI thread only after pending higher-priority work.
        ThreadPool.QueueUserWorkItem(Sub()
                                         Application.Current.Dispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.SystemIdle, New Action(Sub()
                                                                                        SetViewSize()
                                                                                    End Sub)) ' 最低优先级
                                     End Sub)
    End Sub

    Private Sub SetViewSize()
        NowSize.Content = "当前尺寸：（" & CInt(OSize.Width * CellSize.Value / 100) & "," & CInt(OSize.Height * CellSize.Value / 100) & "）"
        ' Scales both sides by the slider percentage, so OSize 50×80 at 150 gives (75,120).
        Nsize = New Size(CInt(OSize.Width * CellSize.Value / 100), CInt(OSize.Height * CellSize.Value / 100))
        Try
            Dim Z = CInt(CyvoTo.打印纸.PXMM(OSize.Width * CellSize.Value * 10)) / 100
            ' Writing MM runs MM_TextChanged at once and replaces Nsize with the size that width
            ' gives in OSize's proportions, so that size is what gets sent below.
            MM.Text = Z
            Dim CO As New 模板.事件内容
            CO.编号 = 1
            CO.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(Nsize)
            RaiseEvent 返回指令(模板.单元事件.同步, CO)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub Cell_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Hide()
        e.Cancel = True
    End Sub

    Private Sub Cell_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        CellSize.Value = 100
        OldSize.Content = "原始尺寸：（" & OSize.Width & "," & OSize.Height & "）"
        NowSize.Content = "当前尺寸：（" & CInt(OSize.Width * CellSize.Value / 100) & "," & CInt(OSize.Height * CellSize.Value / 100) & "）"
        Try
            Dim Z As Integer = CInt(CyvoTo.打印纸.PXMM(OSize.Width * CellSize.Value / 100 * 10))
            MM.Text = Z
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Visibility = Visibility.Visible = True Then
            Topmost = True
            Return

        Else

            Topmost = False
        End If
    End Sub

    Private Sub ReDo_Click(sender As Object, e As RoutedEventArgs)
        CellSize.Value = 100
    End Sub

    Private Sub IsOk_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        RaiseEvent 返回指令(模板.单元事件.同步, New 模板.事件内容 With {.编号 = 0, .信息 = Newtonsoft.Json.JsonConvert.SerializeObject(Nsize)})
    End Sub

    Private Sub MM_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            Dim Z As Integer = CInt(CyvoTo.打印纸.CMPX(CDbl(MM.Text) / 10))
            PX.Text = Z
            ' Height keeps OSize's aspect ratio, so OSize 50×100 with Z = 60 gives 60×120.
            ' Non-numeric MM text makes CDbl throw, which leaves PX and Nsize unchanged.
            Nsize = New Size(Z, CInt(Z * OSize.Height / OSize.Width))
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    Private Sub PX_TextChanged(sender As Object, e As TextChangedEventArgs)
    End Sub
End Class
