' Provides a window for adjusting a character cell's offset, using either two sliders or a
' draggable thumb. Each change is written into the preview model of 汉字区 and redrawn with SetWY. It
' then raises 返回指令 with the cell's 编号 and a JSON point of the new offset. On every activation the
' window copies 单元 into the preview and sets the sliders from its offset. Closing only hides the
' window, so the same instance and its 单元 can be shown again.
Imports System.Windows
Imports System.Windows.Controls
Imports System.ComponentModel
Imports System.Windows.Controls.Primitives
Imports RalnoLio
Imports RalnoLio.模板
Imports Newtonsoft.Json

Public Class AdJustChar
    Inherits MoluControls.WindowBase

    Public Event 返回指令(ByVal 指令 As RalnoLio.模板.单元事件, ByVal 编号 As RalnoLio.模板.事件内容)

    ''' <summary>
    ''' The default cell has size 250, a grid named "米字格" and the character "本". The CType calls
    ''' require 卡片 to be a CyvoTo.HanYin, or they throw.
    ''' </summary>
    Public Property 单元 As 模板.单元 = 新单元()

    Public Property 事件 As RalnoLio.模板.单元事件 = RalnoLio.模板.单元事件.调整位移

    Public Property 位移 As Point = New Point(0, 0)

    Private Function 新单元() As 模板.单元
        Dim 单元 As New 单元 With {.字号 = 250}
        单元.底格 = New RalnoLio.DLineS With {.Name = "米字格"}
        CType(单元.卡片, CyvoTo.HanYin).汉字 = "本"
        Return 单元
    End Function

    ''' <summary>
    ''' A slider value divided by 300 gives the offset fraction, and the opposite sides get the
    ''' negated value so the glyph shifts without resizing. For example, X=150 and Y=-60 give
    ''' Thickness(0.5, -0.2, -0.5, 0.2) and JSON for Point(0.5, -0.2).
    ''' </summary>
    Private Sub Xslider_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))

        单元.位移 = New Thickness(Xslider.Value / 300, Yslider.Value / 300, -Xslider.Value / 300, -Yslider.Value / 300)
        Me.汉字区.M.位移 = 单元.位移
        Me.汉字区.SetWY()

        Dim dic As New 事件内容
        dic.编号 = 单元.编号
        dic.信息 = JsonConvert.SerializeObject(New Point(Xslider.Value / 300, Yslider.Value / 300))
        RaiseEvent 返回指令(事件, dic)

    End Sub

    ''' <summary>
    ''' Both values are read here as in the X handler, so the offset always reflects both sliders
    ''' whichever one moved.
    ''' </summary>
    Private Sub Yslider_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))

        单元.位移 = New Thickness(Xslider.Value / 300, Yslider.Value / 300, -Xslider.Value / 300, -Yslider.Value / 300)
        Me.汉字区.M.位移 = 单元.位移
        Me.汉字区.SetWY()

        Dim dic As New 事件内容
        dic.编号 = 单元.编号
        dic.信息 = JsonConvert.SerializeObject(New Point(Xslider.Value / 300, Yslider.Value / 300))
        RaiseEvent 返回指令(事件, dic)

    End Sub

    ''' <summary>
    ''' Cancelling the close and hiding keeps the window alive for later reuse.
    ''' </summary>
    Private Sub AdJustChar_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub AdJustChar_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Me.汉字区.M.编号 = 单元.编号
        Me.汉字区.M.边框 = New Thickness(1)
        CType(Me.汉字区.M.卡片, CyvoTo.HanYin).汉字 = CType(单元.卡片, CyvoTo.HanYin).汉字
        Me.汉字区.M.状态 = 单元.状态
        Me.汉字区.M.尺寸 = 单元.尺寸
        Me.汉字区.M.底格 = 单元.底格
        Me.汉字区.M.字体 = 单元.字体
        Me.汉字区.M.字号 = 单元.字号
        Me.汉字区.M.字样 = 单元.字样
        Me.汉字区.M.文字颜色 = 单元.文字颜色
        Me.汉字区.M.文字透明 = 单元.文字透明
        Me.汉字区.M.线框透明 = 单元.线框透明
        Me.汉字区.M.位移 = 单元.位移
        ' This is the inverse of the handlers' division by 300: for example, Left 0.25 puts
        ' Xslider at 75.
        Dim 原位移 As Thickness = 单元.位移
        Xslider.Value = 原位移.Left * 300
        Yslider.Value = 原位移.Top * 300
        ' These refresh calls run only after every model field above has been copied.
        Me.汉字区.SetSize(True)
        Me.汉字区.SetBD()
        Me.汉字区.SetCon("")
        Me.汉字区.SetT()
        汉字区.SetWY()
    End Sub

    ''' <summary>
    ''' Unlike the slider handlers, this sets only the preview model's 位移 and leaves 单元.位移
    ''' unchanged.
    ''' </summary>
    Private Sub 矫正器_DragDelta(sender As Object, e As DragDeltaEventArgs)

        Dim posX As Double = e.HorizontalChange
        Dim posY As Double = e.VerticalChange

        Canvas.SetLeft(矫正器, Canvas.GetLeft(矫正器) + posX)
        Canvas.SetTop(矫正器, Canvas.GetTop(矫正器) + posY)

        ' These limits keep the thumb within ±300 after this drag's delta is added.
        If (Canvas.GetLeft(矫正器) > 300) Then
            Canvas.SetLeft(矫正器, 300)
        End If
        If (Canvas.GetLeft(矫正器) < -300) Then
            Canvas.SetLeft(矫正器, -300)
        End If
        If (Canvas.GetTop(矫正器) > 300) Then
            Canvas.SetTop(矫正器, 300)
        End If
        If (Canvas.GetTop(矫正器) < -300) Then
            Canvas.SetTop(矫正器, -300)
        End If

        ' Clamping to ±300 bounds the offset to -1..1. For example, a thumb at 280 dragged +40
        ' reaches 320, is clamped to 300 and gives Left 1.0 and Right -1.0.
        Me.汉字区.M.位移 = New Thickness(Canvas.GetLeft(矫正器) / 300, Canvas.GetTop(矫正器) / 300, _
                                         -Canvas.GetLeft(矫正器) / 300, -Canvas.GetTop(矫正器) / 300)

        Me.汉字区.SetWY()

        Dim dic As New 事件内容
        dic.编号 = 单元.编号
        dic.信息 = JsonConvert.SerializeObject(New Point(Canvas.GetLeft(矫正器) / 300, Canvas.GetTop(矫正器) / 300))
        RaiseEvent 返回指令(事件, dic)
    End Sub

End Class
