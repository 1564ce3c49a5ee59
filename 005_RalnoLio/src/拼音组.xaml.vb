' Lays out one row of pinyin card boxes from the row model L and lets the user slide the row
' sideways with the SCtrl thumb. SetLen sizes the containers, reuses the PY_Pbox controls in PL,
' and copies the row's styling into each card. Dragging moves Mbox and SCtrl together and limits
' widths to the space left in the parent. Releasing the mouse clamps the offset, sets both back to
' 0 and raises ReWidth with that offset. Double-clicking finds the card under the cursor and
' raises 返回指令 with that card as JSON.
Imports CyvoTo
Imports CyvoTo.HanYin
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls
Imports System.Windows.Controls.Canvas
Imports System.Windows.Input
Imports System.Windows
Imports System.Windows.Media
Imports Newtonsoft.Json
Imports CyvoTo.Card
Public Class 拼音组
    Property L As New 模板.行
    Property PL As New List(Of PY_Pbox)
    Property 外宽 As Double = 0
    Event 返回指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)
    Public Event ReWidth(id As Integer, w As Double, l As Double)
    Private 横坐标 As Double = 0
    Private 父宽度 As Double = 0
    Private ZX As Double = 0
    ''' <summary>
    ''' Width is card count times (cell width plus spacing); for example, 5 cards of width 40 with
    ''' spacing 4 give 220. The header adds the first item's X offset. The method can be called
    ''' again after the row changes.
    ''' </summary>
    Public Sub SetLen()
        Mbox.Width = L.音画.Count * (L.尺寸.Width + L.间距)
        Mbox.Height = L.尺寸.Height
        Thead.Width = Mbox.Width + L.首项.区域.X
        Thead.Height = Mbox.Height
        SCtrl.Width = Thead.Width
        SCtrl.Height = Mbox.Height
        Me.Width = Thead.Width
        Me.Height = Mbox.Height
        SetLeft(Mbox, L.首项.区域.X)
        SetLeft(SCtrl, L.首项.区域.X)
        Dim ps As Integer = PL.Count
        ' New boxes are created only past those already in PL, so repeated calls never remove
        ' children. Surplus boxes are collapsed by the next loop.
        For i = ps To L.音画.Count - 1
            Dim p1 As New PY_Pbox
            PL.Add(p1)
            Mbox.Children.Add(p1)
        Next
        For i = 0 To PL.Count - 1
            PL(i).Visibility = IIf(i < L.音画.Count, Visibility.Visible, Visibility.Collapsed)
        Next
        For i = 0 To L.音画.Count - 1
            With PL(i)
                .卡.卡片 = L.音画(i)
                .卡.锁定 = 模板.锁定状态.可调
                .卡.类型 = 模板.字卡类型.汉字可调
                .卡.尺寸 = L.尺寸
                ' Card numbers continue from the row's 编号, so card i gets 编号 + i.
                .卡.编号 = L.编号 + i
                ' With zero spacing the cards touch, so only the first keeps a left border and
                ' shared edges are not doubled. With spacing, every card gets a full 1-pixel
                ' border.
                .卡.边框 = IIf(L.间距 = 0, IIf(i = 0, New Thickness(1), New Thickness(0, 1, 1, 1)), New Thickness(1))
                .卡.文字颜色 = L.文字颜色
                .卡.文字透明 = L.文字透明度
                .卡.字样 = L.字样
                .卡.字体 = L.字体
                .卡.字号 = L.字号
                .卡.线框透明 = L.线框透明度
                .卡.线框颜色 = L.线框颜色
                .卡.底格 = L.底格
                .卡.底格透明 = L.底格透明度
                .卡.底格颜色 = L.底格颜色
                .SetCon()
                .SetT()
                .SetS()
                .SetBD()
            End With
        Next
    End Sub

    Private Sub Table_MouseEnter(sender As Object, e As MouseEventArgs)
        Thead.Opacity = 1
        SCtrl.Opacity = 1
    End Sub

    Private Sub Table_MouseLeave(sender As Object, e As MouseEventArgs)
        Thead.Opacity = 0.01
        SCtrl.Opacity = 0.01
    End Sub
    Private Sub SCtrl_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs)
        Dim L1 As Double = GetLeft(Mbox)
        横坐标 = VisualTreeHelper.GetOffset(Me).X
        父宽度 = VisualTreeHelper.GetParent(Me).GetValue(ActualWidthProperty)
        ' ZX is the room from this control's offset to the parent's right edge, less 2 pixels. For
        ' example, parent 800 and offset 100 give 698.
        ZX = 父宽度 - 横坐标 - 2
        ' Clamps the offset into 0 to ZX - Mbox.Width. With ZX 698 and width 220, an offset of 500
        ' becomes 478. If the row is wider than ZX, the result stays negative.
        L1 = IIf(L1 < 0, 0, IIf(L1 > ZX - Mbox.Width, ZX - Mbox.Width, L1))

        ' A negative offset remains only when the row does not fit. In that case the header
        ' shrinks back to the row's width.
        Thead.Width = IIf(L1 < 0, Mbox.Width, Thead.Width)
        Me.Width = Thead.Width
        SetLeft(SCtrl, 0)
        SetLeft(Mbox, 0)
        ' The offset is passed to listeners, keyed by the first item's 编号, rather than kept in
        ' Canvas.Left.
        RaiseEvent ReWidth(L.首项.编号, Mbox.Width, L1)
    End Sub

    Private Sub SCtrl_DragDelta(sender As Object, e As DragDeltaEventArgs)
        ' Any exception during a drag step is swallowed, and layout stays as it was set up to that
        ' point.
        Try
            横坐标 = VisualTreeHelper.GetOffset(Me).X
            父宽度 = VisualTreeHelper.GetParent(Me).GetValue(ActualWidthProperty)
            ZX = 父宽度 - 横坐标 - 2
            Dim x As Double = e.HorizontalChange
            Dim lx As Double = GetLeft(Mbox)
            SetLeft(SCtrl, lx + x)
            SetLeft(Mbox, lx + x)
            Dim dx As Double = Thead.Width + x
            If lx > 0 Then
                ' Once the row has moved right, the header grows with the drag but is capped at
                ' ZX. It jumps to ZX when the row's right edge passes ZX.
                dx = IIf(dx < ZX, IIf(lx + Mbox.Width > ZX, ZX, dx), ZX)
                Thead.Width = dx
                Me.Width = dx
            Else
                Thead.Width = Mbox.Width
                Me.Width = Thead.Width
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub SCtrl_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Dim L As Point = e.GetPosition(Me)
        Dim x = L.X - GetLeft(Mbox)
        ' The index ignores spacing; for example, x 95 with width 40 gives card 2. Indices past
        ' the last card are ignored by the next line.
        Dim i As Integer = Int(x / Me.L.尺寸.Width)
        If i >= Me.L.音画.Count Then Exit Sub
        Dim c = Me.L.音画(i)
        Dim cm As New 模板.事件内容
        cm.编号 = 0
        cm.信息 = JsonConvert.SerializeObject(c)
        RaiseEvent 返回指令(模板.单元事件.选择拼音, cm)
    End Sub
    Sub 取消多选()
        PL.ForEach(Sub(x) x.取消多选())
    End Sub
End Class
