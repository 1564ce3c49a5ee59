' Implements a resizable, draggable grid panel whose layout and appearance live in one 行 object.
' Each setter and event handler edits that object, hands it to Body, and then calls one of Body's
' refresh methods. The panel's size drives the grid. On load and on every size change, the width
' and height, minus a 框距 margin on each side, are divided by the cell size to get columns and
' rows. The corner handle SCtrl resizes the panel, and a left-button drag elsewhere moves it
' through Margin. A right click on Body builds a menu for the border width and for moving the card
' to another page through reCard.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports CyvoTo
Imports 模板

Partial Public Class DragTable
    Inherits UserControl
    ''' <summary>
    ''' 是否为临时表格，也就是为课程表/考试表进行的设定表格，为True时并不计入模板中，真正预览时再以相对位置布局计入模板中
    ''' </summary>
    Public Property IsP As Boolean = False


    ''' <summary>
    ''' 可拖拽表格的显示样式Att值，可以为{Bihua，ZGDcalendar，ZGDClock}
    ''' </summary>
    Public Property Sty As String = "Bihua"

    ''' <summary>
    ''' 包括所有格子设定的
    ''' </summary>
    Public Property 行 As New 行() With {.首行 = True, .锁定 = "0", .可调 = "-1"}
    ''' <summary>
    ''' 四边框距表格外边缘的距离,边缘有一个宽度为此值的空白区，该空白区为非可使用区、非可操作区，只有内部Table包含的可活动区域才可以
    ''' </summary>
    Public Property 框距 As Double = 5

    ''' <summary>
    ''' Raised with the shown card after its page number has been changed from the context menu.
    ''' </summary>
    Public Event reCard(C As Card)
    ''' <summary>
    ''' Hands the current 行 to Body and asks it to redraw with SetC.
    ''' </summary>
    Public Sub ModiFont()
        Body.L = 行
        Body.SetC("")
    End Sub
    ''' <summary>
    ''' Cell size used as the divisor in every column and row count; setting it does not refresh
    ''' Body by itself.
    ''' </summary>
    Public Property Csize() As Size
        Get
            Return 行.尺寸
        End Get
        Set(value As Size)
            行.尺寸 = value
        End Set
    End Property
    Dim SttCs As New Size(50, 50)


    Dim _Dige As String = "米字格"
    ''' <summary>
    ''' Keeps the raw text, also stores its DLineS.FromData form in 行, then redraws through SetDI.
    ''' </summary>
    Public Property Dige() As String
        Get
            Return _Dige
        End Get
        Set(value As String)
            _Dige = value
            行.底格 = DLineS.FromData(value)
            Body.L = 行
            Body.SetDI()
        End Set
    End Property
    ''' <summary>
    ''' One brush colours the Thead border and both the grid and frame colours held in 行.
    ''' </summary>
    Public Property BColor() As Media.Brush
        Get
            Return Thead.BorderBrush
        End Get
        Set(value As Media.Brush)
            Thead.BorderBrush = value
            行.底格颜色 = value
            行.线框颜色 = value
            Body.L = 行
            Body.SetBD("")
        End Set
    End Property

    Public Property Tcolor() As Media.Brush
        Get
            Return 行.文字颜色
        End Get
        Set(value As Media.Brush)
            行.文字颜色 = value
            Body.L = 行
            Body.SetT("")
        End Set
    End Property

    Dim _Shiti As 实心字样 = 实心字样.实心字
    Public Property Shiti As Boolean
        Get
            Return 行.字样
        End Get
        Set(value As Boolean)
            行.字样 = IIf(value, 实心字样.实心字, 实心字样.空心字)
            Body.L = 行
            Body.SetT("")
        End Set
    End Property

    Dim _Visibility As Visibility = Visibility.Visible
    ''' <summary>
    ''' Only stores the value; the control's own Visibility is not changed here.
    ''' </summary>
    Public Property Show As Visibility
        Get
            Return _Visibility
        End Get
        Set(value As Visibility)
            _Visibility = value
        End Set
    End Property

    Dim Parr As Array
    Dim Col As Integer = 5
    Dim Ch As String = ""

    ''' <summary>
    ''' An error is only traced, and 行 may be left partly updated.
    ''' </summary>
    Public Sub ShowAll(C As Card)
        ' Copies the text, the card itself as the first 音画 entry, its extras and its page into 行,
        ' then refreshes with SetC, SetT and SetBD.
        Try
            行.内容 = C.汉字
            行.音画(0) = C
            行.附加 = 行附加(C.附加)
            行.页码 = C.页码

            Body.SetC("")
            Body.SetT("")
            Body.SetBD("")
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Recomputes the grid from the inner Table's actual size. For example, an area 260 wide with
    ''' cells 50 wide gives Int((260 - 2*5)/50) = 5 columns. The counts are not clamped here; Loaded
    ''' and the mouse handlers raise them to at least 1.
    ''' </summary>
    Private Sub ChangeSize()
        Try
            Dim W As Double = Table.ActualWidth
            Dim H As Double = Table.ActualHeight
            ' Thead is sized to cover the same area as Table.
            Thead.Width = W
            Thead.Height = H
            行.列数 = Int((W - 框距 * 2) / 行.尺寸.Width)
            行.行数 = Int((H - 框距 * 2) / 行.尺寸.Height)
            Body.L = 行
            Body.AddLen(False, "")

            Body.SetC("")
        Catch ex As Exception
            ' Any failure while laying out collapses the panel to 32 by 32, the smallest size a
            ' drag leaves.
            Width = 32
            Height = 32
        End Try

    End Sub
    Private Sub DragTable_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        ChangeSize()
    End Sub
    ''' <summary>
    ''' The handle's left and top plus 28 become the panel's width and height, so moving the handle
    ''' resizes the panel; each applied step also shifts the handle back 5 pixels.
    ''' </summary>
    Private Sub SCtrl_DragDelta(sender As Object, e As DragDeltaEventArgs)
        Try
            ' A drag that would make the panel smaller than 32 is ignored.
            Dim X As Double = e.HorizontalChange
            Dim Y As Double = e.VerticalChange
            ' With the handle at left 10, a change of -2 gives 10 - 2 - 5 + 28 = 31, which is
            ' below 32, so the step is skipped.
            If Canvas.GetLeft(SCtrl) + X - 5 + 28 < 32 Then Exit Sub
            If Canvas.GetTop(SCtrl) + Y - 5 + 28 < 32 Then Exit Sub
            Canvas.SetLeft(SCtrl, Canvas.GetLeft(SCtrl) + X - 5)
            Canvas.SetTop(SCtrl, Canvas.GetTop(SCtrl) + Y - 5)
            Width = Canvas.GetLeft(SCtrl) + 28
            Height = Canvas.GetTop(SCtrl) + 28
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' 建议行列数
    ''' </summary>
    Private Sub DragTable_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Derives the counts from the declared Width and Height, forces at least one column and
        ' one row, then snaps the size to whole cells. For example, 3 columns of 50 give Width
        ' 3*50 + 2*5 = 160. Sty "Bihua" selects 笔画 content; any other value selects 文本.
        Try
            Dim W As Double = Width
            Dim H As Double = Height
            Thead.Width = W
            Thead.Height = H
            行.列数 = Int((W - 框距 * 2) / 行.尺寸.Width)
            行.行数 = Int((H - 框距 * 2) / 行.尺寸.Height)
            If 行.列数 < 1 Then 行.列数 = 1
            If 行.行数 < 1 Then 行.行数 = 1
            行.元素 = IIf(Sty = "Bihua", 内容类型.笔画, 内容类型.文本)
            Width = 行.列数 * 行.尺寸.Width + 框距 * 2
            Height = 行.行数 * 行.尺寸.Height + 框距 * 2
            ' The handle sits 28 pixels in from the bottom-right corner, matching the +28 used
            ' while dragging.
            Canvas.SetLeft(SCtrl, Width - 28)
            Canvas.SetTop(SCtrl, Height - 28)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub SCtrl_MouseUp(sender As Object, e As MouseButtonEventArgs)
    End Sub

    ''' <summary>
    ''' On release the panel snaps to whole cells. The handle position 列数*width - 18 equals Width -
    ''' 28 as long as 框距 is 5.
    ''' </summary>
    Private Sub SCtrl_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs)
        If 行.列数 < 1 Then 行.列数 = 1
        If 行.行数 < 1 Then 行.行数 = 1
        Width = 行.列数 * 行.尺寸.Width + 框距 * 2
        Height = 行.行数 * 行.尺寸.Height + 框距 * 2
        Canvas.SetLeft(SCtrl, 行.列数 * 行.尺寸.Width - 18)
        Canvas.SetTop(SCtrl, 行.行数 * 行.尺寸.Height - 18)
    End Sub
    ''' <summary>
    ''' Places the handle the same way as on release, without resizing the panel.
    ''' </summary>
    Private Sub SetSCCtrl()
        Canvas.SetLeft(SCtrl, 行.列数 * 行.尺寸.Width - 18)
        Canvas.SetTop(SCtrl, 行.行数 * 行.尺寸.Height - 18)
    End Sub
    ''' <summary>
    ''' Focuses the panel, shows the shadow and the handle, and resnaps the size to whole cells
    ''' after Body.AddLen.
    ''' </summary>
    Private Sub Table_MouseEnter(sender As Object, e As MouseEventArgs)
        Me.Focus()
        Bsha.BlurRadius = 15
        Bsha.Opacity = 1
        If 行.列数 < 1 Then 行.列数 = 1
        If 行.行数 < 1 Then 行.行数 = 1

        Body.AddLen(False, "")
        Width = 行.列数 * 行.尺寸.Width + 框距 * 2
        Height = 行.行数 * 行.尺寸.Height + 框距 * 2
        SCtrl.Opacity = 1
    End Sub

    ''' <summary>
    ''' Fades the shadow and the handle to 0.01 opacity rather than hiding them.
    ''' </summary>
    Private Sub Table_MouseLeave(sender As Object, e As MouseEventArgs)
        Bsha.BlurRadius = 0
        Bsha.Opacity = 0.01
        SCtrl.Opacity = 0.01
    End Sub

    Dim OldPoint As Point

    ''' <summary>
    ''' Pointer positions within 32 pixels of the right edge are left to the resize handle.
    ''' Otherwise a left-button drag shifts Margin by the distance from OldPoint.
    ''' </summary>
    Private Sub DragTable_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        If e.GetPosition(Me).X > Width - 32 Then Exit Sub
        If e.LeftButton = MouseButtonState.Pressed Then
            Margin = New Thickness(Margin.Left + e.GetPosition(Me).X - OldPoint.X, Margin.Top + e.GetPosition(Me).Y - OldPoint.Y, 0, 0)
        End If
    End Sub


    ''' <summary>
    ''' Records the grab point relative to the panel, for use by the move in DragTable_MouseMove.
    ''' </summary>
    Private Sub DragTable_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        OldPoint = e.GetPosition(Me)
    End Sub
    ''' <summary>
    ''' Builds a new menu on every right click over Body and replaces ContextMenu; the three border
    ''' items set ThBorder to 1, 2 and 0.
    ''' </summary>
    Private Sub Addmenu()
        Dim Cmenu As New ContextMenu

        Dim mi1 As New MenuItem()
        mi1.Icon = ToCN("F100")
        mi1.Header = "移动到上一页"
        AddHandler mi1.Click, AddressOf MPrev_Click
        Cmenu.Items.Add(mi1)

        Dim mi2 As New MenuItem()
        AddHandler mi2.Click, AddressOf MNext_Click
        mi2.Icon = ToCN("F101")
        mi2.Header = "移动到下一页"
        Cmenu.Items.Add(mi2)

        Dim mi3 As New MenuItem
        AddHandler mi3.Click, AddressOf L1_Click
        mi3.Icon = ToCN("F247")
        mi3.Header = "---细边框---"
        Cmenu.Items.Add(mi3)

        Dim mi4 As New MenuItem
        AddHandler mi4.Click, AddressOf L2_Click
        mi4.Icon = ToCN("F247")
        mi4.Header = "---粗边框---"
        Cmenu.Items.Add(mi4)

        Dim mi5 As New MenuItem
        AddHandler mi5.Click, AddressOf L0_Click
        mi5.Icon = ToCN("F247")
        mi5.Header = "---无边框---"
        Cmenu.Items.Add(mi5)

        ContextMenu = Cmenu
    End Sub
    ''' <summary>
    ''' Treats the value as a percentage for Thead, so 40 gives opacity 0.4; the same value is
    ''' stored as both the grid and the frame transparency.
    ''' </summary>
    Public Property Dop As Integer
        Get
            Return 行.底格透明度
        End Get
        Set(value As Integer)
            Thead.Opacity = value / 100
            行.底格透明度 = value
            行.线框透明度 = value
            Body.L = 行
            Body.SetBD("")
        End Set
    End Property
    Public Property Wop As Integer
        Get
            Return 行.文字透明度
        End Get
        Set(value As Integer)
            行.文字透明度 = value
            Body.L = 行
            Body.SetT("")
        End Set
    End Property

    Private Sub L0_Click()
        ThBorder = New Thickness(0)
    End Sub
    Private Sub L1_Click()
        ThBorder = New Thickness(1)
    End Sub

    Private Sub L2_Click()
        ThBorder = New Thickness(2)
    End Sub
    ''' <summary>
    ''' On page 0 or below, only a message is shown. Otherwise both 行 and the card it holds at 音画(0)
    ''' move back one page, the panel is hidden, and reCard carries the card.
    ''' </summary>
    Private Sub MPrev_Click()
        Dim B As New CyvoTo.Buzi

        If 行.页码 <= 0 Then
            MsgBox("当前为第一页，无法继续操作，请放弃")
        Else
            行.页码 -= 1
            Dim C As Card = 行.音画(0)
            C.页码 -= 1
            Visibility = Visibility.Hidden
            RaiseEvent reCard(C)
        End If
    End Sub

    ''' <summary>
    ''' Does the same as MPrev_Click in the other direction, with no bound checked on the page
    ''' number.
    ''' </summary>
    Private Sub MNext_Click()
        行.页码 += 1
        Dim C As Card = 行.音画(0)
        C.页码 += 1
        Visibility = Visibility.Hidden
        RaiseEvent reCard(C)
    End Sub

    ''' <summary>
    ''' Reads the first two hex digits as the high byte and the rest as the low byte. Unicode here
    ''' is little-endian UTF-16, so the low byte is stored first in b(0), and the two bytes form one
    ''' character used as a menu icon.
    ''' </summary>
    Private Function ToCN(srcText As String) As String
        Dim ResultText As String = srcText
        Dim b(1) As Byte
        b(1) = Byte.Parse(Int32.Parse(ResultText.Substring(0, 2), System.Globalization.NumberStyles.HexNumber).ToString())
        b(0) = Byte.Parse(Int32.Parse(ResultText.Substring(2), System.Globalization.NumberStyles.HexNumber).ToString())
        Return System.Text.Encoding.Unicode.GetString(b)
    End Function

    Private Sub DragTable_MouseEnter(sender As Object, e As MouseEventArgs) Handles Me.MouseEnter
        Me.Focus()
        SetSCCtrl()
    End Sub

    Public Event ReBuzi(B As Buzi)

    ''' <summary>
    ''' Only a right-button release rebuilds the context menu.
    ''' </summary>
    Private Sub Tbody_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles Body.MouseUp
        Select Case e.ChangedButton
            Case MouseButton.Right
                Addmenu()
        End Select
    End Sub

    Dim _ThBorder As Thickness = New Thickness(2)
    ''' <summary>
    ''' Stores the thickness and applies it to Thead's border; the starting value is 2.
    ''' </summary>
    Public Property ThBorder() As Thickness
        Get
            Return _ThBorder
        End Get
        Set(value As Thickness)
            _ThBorder = value
            Thead.BorderThickness = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to Body's method of the same name.
    ''' </summary>
    Public Sub 取消多选()
        Body.取消多选()
    End Sub
End Class
