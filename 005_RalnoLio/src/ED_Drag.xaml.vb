' A selection and drag/resize overlay for one item on a small canvas. It reports geometry and user
' intents to its host through events rather than moving itself. The 选择 setter, 选择框 clicks and the
' host call ShowMe/HideMe, which choose between a plain selection box (选值 未选) and the full editing
' layer. setDZ switches the handles for the current DragZoom type, and SetRect lays them out
' around 拖动层. Corner, edge and drag handlers write Dv.尺寸, publish a spacing-adjusted copy through
' ReDv, and raise 指令 with a 模板.操作类型 for each hover, click and drag.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports CyvoTo.替换
Public Class ED_Drag
    '纯个人UI代码，不考虑其他使用。其坐标作为小画布的拖动及缩放单元使用。

    Public Property 选择 As 模板.选择态
        Get
            Return _选择
        End Get
        Set(value As 模板.选择态)
            _选择 = value
            ShowMe()
        End Set
    End Property
    Private _选择 As New 模板.选择态

    ''' <summary>
    ''' 控制指令
    ''' </summary>
    Public Property 指令串 As String
        Get
            Return _指令串
        End Get
        Set(value As String)
            _指令串 = value
            Try
                ' The comma-separated parts decide the buttons. One part gives a single left
                ' button spanning both grid columns, two parts give a left/right pair, and three
                ' or more hide both. An empty string still yields one empty part, though ShowMe
                ' then collapses 指令区.
                Dim n = Split(value, ",")
                Select Case UBound(n)
                    Case 0
                        左按钮.Visibility = Visibility.Visible
                        左按钮.Content = n(0)
                        Grid.SetColumnSpan(左按钮, 2)
                        右按钮.Visibility = Visibility.Collapsed
                    Case 1
                        左按钮.Visibility = Visibility.Visible
                        Grid.SetColumnSpan(左按钮, 1)
                        右按钮.Visibility = Visibility.Visible
                        左按钮.Content = n(0)
                        右按钮.Content = n(1)
                    Case Else
                        左按钮.Visibility = Visibility.Collapsed
                        右按钮.Visibility = Visibility.Collapsed
                End Select

            Catch ex As Exception

            End Try
        End Set
    End Property
    Private _指令串 As String = ""

    ''' <summary>
    ''' 输出的测量信息
    ''' </summary>
    Public Property Dv As New ED_Drag.Dvalue

    ''' <summary>
    ''' 左边的那个提示小黑板已经露出，这影响定位
    ''' </summary>
    Public Property 左侧露出 As Boolean = False
    ''' <summary>
    ''' Measurement record owned by this control. Dv is its live copy, while ReDvSub sends listeners
    ''' a fresh reduced copy. The defaults are 100×100 and spacing 5.
    ''' </summary>
    Public Class Dvalue
        Public Property 尺寸 As Size = New Size(100, 100)
        Public Property 角度 As Double = 0
        Public Property 间距 As Double = 5
        Public Property 行距 As Double = 0
        Public Property 等比 As Boolean = False
        Public Property 类型 As DragZoom = DragZoom.拖动缩放
        Public Property 锁定 As Boolean = False
    End Class

    Public Property 提示 As String
        Get
            Return _提示
        End Get
        Set(value As String)
            _提示 = value
        End Set
    End Property
    Private _提示 As String = ""

    Public Property 整拖 As Boolean
        Get
            Return _整拖
        End Get
        Set(value As Boolean)
            _整拖 = value
        End Set
    End Property
    Private _整拖 As Boolean = True
    ''' <summary>
    ''' Carries a derived Dvalue (see ReDvSub) plus a text tag naming the handler that produced it.
    ''' </summary>
    Public Event ReDv(V As Dvalue, 提示 As String)
    ''' <summary>
    ''' Raised with the raw drag delta. The host must move the item, since 拖动层_DragDelta never
    ''' repositions the layer itself.
    ''' </summary>
    Public Event 返回位移(P As Point)
    Public Event 指令(C As 模板.操作类型)
    ''' <summary>
    ''' 穿透 现无用 锁定分层专用
    ''' </summary>
    Property 穿透 As Boolean
        Get
            ' A null background lets WPF hit testing pass through Mbox, while a transparent brush
            ' catches clicks, so True here means pass-through.
            If Mbox.Background Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If value = False Then
                Mbox.Background = New SolidColorBrush(Colors.Transparent)
            Else
                Mbox.Background = Nothing
            End If

        End Set
    End Property
    Public Property 显示 As Boolean
        Get
            Return _显示
        End Get
        Set(value As Boolean)
            _显示 = value
        End Set
    End Property

    Private _显示 As Boolean = False


#Region "缩放点事件与方法"

    ''' <summary>
    ''' Bottom-right corner handle: the handle's canvas position plus its 14-pixel size defines the
    ''' layer's width and height.
    ''' </summary>
    Private Sub SizeC_DragDelta(sender As Object, e As Primitives.DragDeltaEventArgs)
        ' Each resize handler stops when locked and only asks the host to show the lock state.
        If Dv.锁定 Then
            RaiseEvent 指令(模板.操作类型.锁定)
            Return
        End If
        Try
            ' Below 32 the width or height is clamped on the layer and in Dv.尺寸. The change is
            ' reported and this drag step is dropped.
            If 拖动层.Width < 32 Then
                拖动层.Width = 32
                Dv.尺寸 = New Size(32, Dv.尺寸.Height)
                ReDvSub("SizeC_DragDelta::拖动层.Width < 32")
                Return
            End If
            If 拖动层.Height < 32 Then
                拖动层.Height = 32
                Dv.尺寸 = New Size(Dv.尺寸.Width, 32)
                ReDvSub("SizeC_DragDelta::拖动层.Height < 32")
                Return
            End If
            Dim NewX As Double = e.HorizontalChange
            Dim NewY As Double = e.VerticalChange
            ' This leaves both deltas at the smaller of the two, e.g. X=5, Y=3 gives 3,3 and X=-2,
            ' Y=4 gives -2,-2, so the drag stays diagonal.
            If Dv.等比 Then
                If NewX > NewY Then NewX = NewY
                If NewY > NewX Then NewY = NewX
            End If
            ' Example: the handle at left 86 moved by +10 goes to 96, so the layer width becomes
            ' 110.
            Canvas.SetLeft(SizeC, Canvas.GetLeft(SizeC) + NewX)
            Canvas.SetTop(SizeC, Canvas.GetTop(SizeC) + NewY)

            拖动层.Width = Canvas.GetLeft(SizeC) + 14
            拖动层.Height = Canvas.GetTop(SizeC) + 14
            ' SetRect below recomputes all handle positions from the layer's canvas offset, so
            ' these placements hold only until it runs.
            Canvas.SetLeft(WidthC, 拖动层.Width - 3)
            Canvas.SetTop(WidthC, 拖动层.Height / 2 - 4)
            Canvas.SetLeft(HeightC, 拖动层.Width / 2 - 4)
            Canvas.SetTop(HeightC, 拖动层.Height - 3)
            Dv.尺寸 = New Size(拖动层.Width, 拖动层.Height)
            ReDvSub("SizeC_DragDelta>>> Dv.尺寸" & Dv.尺寸.ToString)
            SetRect()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Right-edge handle: only the width changes, and the corner handle's left edge is the
    ''' reference for the new width.
    ''' </summary>
    Private Sub WidthC_DragDelta(sender As Object, e As Primitives.DragDeltaEventArgs)
        If Dv.锁定 Then
            RaiseEvent 指令(模板.操作类型.锁定)
            Return
        End If
        Try
            ' The lower bound is checked on Dv rather than on the layer, and this drag step is
            ' skipped after clamping.
            If Dv.尺寸.Width < 32 Then
                Dv.尺寸 = New Size(32, Dv.尺寸.Height)
                ReDvSub("WidthC_DragDelta::Dv.尺寸.Width < 32")
                Return
            End If

            Dim p As New System.Windows.Point(e.HorizontalChange, 0)
            Canvas.SetLeft(SizeC, Canvas.GetLeft(SizeC) + p.X)
            拖动层.Width = Canvas.GetLeft(SizeC) + 14
            Canvas.SetLeft(WidthC, 拖动层.Width - 3)
            Canvas.SetLeft(HeightC, 拖动层.Width / 2 - 4)

            Dv.尺寸 = New Size(拖动层.Width, 拖动层.Height)
            ReDvSub("WidthC_DragDelta")
            SetRect()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Bottom-edge handle: unlike the width handler, it updates Dv first and copies the height to
    ''' the layer. It does not call SetRect.
    ''' </summary>
    Private Sub HeightC_DragDelta(sender As Object, e As Primitives.DragDeltaEventArgs)
        If Dv.锁定 Then
            RaiseEvent 指令(模板.操作类型.锁定)
            Return
        End If

        Try
            ' When below 32 the height is clamped and the rest of the method still runs, so the
            ' layer and handles follow the clamped size.
            If Dv.尺寸.Height < 32 Then
                Dv.尺寸 = New Size(Dv.尺寸.Width, 32)
            Else
                Dim p As New System.Windows.Point(0, e.VerticalChange)
                Dv.尺寸 = New Size(Dv.尺寸.Width, Dv.尺寸.Height + p.Y)
                Canvas.SetTop(HeightC, Canvas.GetTop(HeightC) + p.Y)
            End If

            拖动层.Height = Dv.尺寸.Height
            ' These offsets are from the canvas origin, not from the layer's Top.
            Canvas.SetTop(SizeC, 拖动层.Height - 14.0)
            Canvas.SetTop(WidthC, 拖动层.Height / 2 - 4)
            ReDvSub("HeightC_DragDelta")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies a DragZoom mode by switching handle visibility, hit testing and cursor, then records
    ''' it in Dv.类型. It mostly turns elements on, so ShowMe and HideMe provide the collapsed
    ''' baseline.
    ''' </summary>
    Private Sub setDZ(t As DragZoom)
        ' Items in the 待选 state keep their current handles untouched and Dv.类型 is not updated.
        If 选择.选态 = 模板.选择态.态.待选 Then Return
        Select Case t
            ' 不显示 hides the overlay through HideMe, but the type is still stored below.
            Case DragZoom.不显示
                HideMe()
            Case DragZoom.仅拖动
                拖动层.IsHitTestVisible = True
                Cbox.Visibility = Visibility.Collapsed
            Case DragZoom.仅缩放
                SizeC.Visibility = Visibility.Visible
                WidthC.Visibility = Visibility.Visible
                HeightC.Visibility = Visibility.Visible
                拖动层.Cursor = Input.Cursors.Hand
                Cbox.Visibility = Visibility.Collapsed
            Case DragZoom.仅删除
                拖动层.Cursor = Input.Cursors.Hand
                拖动层.Visibility = IIf(选择.选态 = 模板.选择态.态.待选, Visibility.Collapsed, Visibility.Visible)
                拖动层.IsHitTestVisible = False
                SizeC.Visibility = Visibility.Collapsed
                WidthC.Visibility = Visibility.Collapsed
                HeightC.Visibility = Visibility.Collapsed
            Case DragZoom.拖动缩放
                拖动层.IsHitTestVisible = True
                SizeC.Visibility = IIf(选择.选态 = 模板.选择态.态.待选, Visibility.Collapsed, Visibility.Visible)
                WidthC.Visibility = IIf(选择.选态 = 模板.选择态.态.待选, Visibility.Collapsed, Visibility.Visible)
                HeightC.Visibility = IIf(选择.选态 = 模板.选择态.态.待选, Visibility.Collapsed, Visibility.Visible)
            Case DragZoom.等比缩放
                拖动层.IsHitTestVisible = True
                SizeC.Visibility = IIf(选择.选态 = 模板.选择态.态.待选, Visibility.Collapsed, Visibility.Visible)
            Case DragZoom.锁定分层
                拖动层.IsHitTestVisible = True
                SizeC.Visibility = IIf(选择.选态 = 模板.选择态.态.待选, Visibility.Collapsed, Visibility.Visible)
                WidthC.Visibility = IIf(选择.选态 = 模板.选择态.态.待选, Visibility.Collapsed, Visibility.Visible)
                HeightC.Visibility = IIf(选择.选态 = 模板.选择态.态.待选, Visibility.Collapsed, Visibility.Visible)
        End Select
        Dv.类型 = t
    End Sub

    ''' <summary>
    ''' On load it styles the delete button and applies the stored mode and layout. It then hides
    ''' the overlay, so a visible state needs a later ShowMe.
    ''' </summary>
    Private Sub ED_DWB_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        DelBtn.Style = TryCast(DelBtn.FindResource("MButton_Transparency"), Style)
        setDZ(Dv.类型)
        SetRect()
        HideMe()
    End Sub

    Private Sub ED_DWB_MouseLeave(sender As Object, e As Input.MouseEventArgs) Handles Me.MouseLeave
    End Sub

    ''' <summary>
    ''' Hides the whole control only when the item is not in the 未选 state. For 未选 the control stays
    ''' and only its selection box is shown.
    ''' </summary>
    Public Sub HideMe()
        If 选择.选值 <> 模板.选择态.值.未选 Then
            拖动层.Visibility = Visibility.Collapsed
            SizeC.Visibility = Visibility.Collapsed
            WidthC.Visibility = Visibility.Collapsed
            HeightC.Visibility = Visibility.Collapsed
            Cbox.Visibility = Visibility.Collapsed
            指令区.Visibility = Visibility.Collapsed
            Me.Visibility = Visibility.Collapsed
            显示 = False
            选择区.Visibility = Visibility.Collapsed
        Else
            选择区.Visibility = Visibility.Visible
        End If

    End Sub

    ''' <summary>
    ''' Two layouts. 未选 shows just an inset selection box. Otherwise it shows the sized drag layer
    ''' with its mode handles, delete strip and optional command area.
    ''' </summary>
    Public Sub ShowMe()
        Try
            ' The selection box is inset 8 pixels on every side, e.g. 尺寸 100×100 gives an 84×84
            ' box at (8,8).
            If 选择.选值 = 模板.选择态.值.未选 Then
                选择区.Width = Dv.尺寸.Width - 16
                选择区.Height = Dv.尺寸.Height - 16
                Canvas.SetLeft(选择区, 8)
                Canvas.SetTop(选择区, 8)

                Cbox.Visibility = Visibility.Collapsed
                拖动层.Visibility = Visibility.Collapsed
                SizeC.Visibility = Visibility.Collapsed
                WidthC.Visibility = Visibility.Collapsed
                HeightC.Visibility = Visibility.Collapsed
                选择区.Visibility = Visibility.Visible
            Else
                ' The delete strip stays hidden for 待选 items and for the 无操作 type.
                Cbox.Visibility = IIf(选择.选态 = 模板.选择态.态.待选, Visibility.Collapsed, IIf(Dv.类型 = DragZoom.无操作, Visibility.Collapsed, Visibility.Visible))
                setDZ(Dv.类型)
                拖动层.Visibility = Visibility.Visible
                拖动层.Width = Dv.尺寸.Width
                拖动层.Height = Dv.尺寸.Height

                拖动层.BorderBrush = CyvoTo.颜色.笔刷("#0144cef6")
                指令区.Width = Dv.尺寸.Width
                指令区.Height = Dv.尺寸.Height
                If 指令串 <> "" Then
                    指令区.Visibility = Visibility.Visible
                    Panel.SetZIndex(Cbox, 3) ' a 指令串 tile's delete strip lies above 拖动层 and 指令区, which would take its clicks
                Else
                    指令区.Visibility = Visibility.Collapsed
                End If
                选择区.Visibility = Visibility.Collapsed
            End If
            SetRect()
            显示 = True
            Visibility = Visibility.Visible
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' On any mouse release only Dv is raised to the 32-pixel minimum. The layer keeps its size,
    ''' and SetRect re-aligns the handles to it.
    ''' </summary>
    Private Sub ED_DWB_PreviewMouseUp(sender As Object, e As Input.MouseButtonEventArgs) Handles Me.PreviewMouseUp
        If Dv.尺寸.Width < 32 Then
            Dv.尺寸 = New Size(32, Dv.尺寸.Height)

        End If
        If Dv.尺寸.Height < 32 Then
            Dv.尺寸 = New Size(Dv.尺寸.Width, 32)

        End If
        SetRect()
    End Sub

    ''' <summary>
    ''' Places the three resize handles relative to the layer's canvas position and size, and the
    ''' Cbox strip relative to its width.
    ''' </summary>
    Sub SetRect(Optional M As Double = 5)
        Canvas.SetTop(SizeC, Canvas.GetTop(拖动层) + 拖动层.Height - 14.0)
        Canvas.SetLeft(SizeC, Canvas.GetLeft(拖动层) + 拖动层.Width - 14.0)

        Canvas.SetTop(HeightC, Canvas.GetTop(拖动层) + 拖动层.Height - 8.0)
        Canvas.SetTop(WidthC, Canvas.GetTop(拖动层) + 拖动层.Height / 2 - 8.0)
        Canvas.SetLeft(HeightC, Canvas.GetLeft(拖动层) + 拖动层.Width / 2 - 8.0)
        Canvas.SetLeft(WidthC, Canvas.GetLeft(拖动层) + 拖动层.Width - 8.0)

        ' In 锁定分层 mode the strip sits at the left edge, or 23 pixels outside it unless 左侧露出.
        ' Otherwise it sits at the right edge, e.g. width 100 gives left 75, or 100 when 左侧露出.
        Canvas.SetLeft(Cbox, IIf(Dv.类型 = DragZoom.锁定分层, IIf(左侧露出, 0, -23), 拖动层.Width - IIf(左侧露出, 0, 25)))
        Canvas.SetTop(Cbox, IIf(Dv.类型 = DragZoom.锁定分层, 0, 1))
        ' The tall bordered strip is for 锁定分层 mode; other modes get a 26-pixel borderless bar.
        Cbox.Height = IIf(Dv.类型 = DragZoom.锁定分层, 142, 26)
        Cbox.BorderThickness = IIf(Dv.类型 = DragZoom.锁定分层, New Thickness(1), New Thickness(0))
    End Sub
#End Region

    ''' <summary>
    ''' The hover handlers on the three handles and on the layer share one rule. When locked, the
    ''' layer's read-only flag is cleared and 添加 is raised. When unlocked, 整拖 sets that flag and 拖动
    ''' is raised.
    ''' </summary>
    Private Sub HeightC_MouseEnter(sender As Object, e As Input.MouseEventArgs)
        If Dv.锁定 Then
            FenmetraControls.ControlAttachProperty.SetReadOnly(拖动层, False)
            RaiseEvent 指令(模板.操作类型.添加)
        Else
            FenmetraControls.ControlAttachProperty.SetReadOnly(拖动层, 整拖)
            RaiseEvent 指令(模板.操作类型.拖动)
        End If

    End Sub

    ''' <summary>
    ''' Every leave handler reports 无, so the host can clear any hover-driven state.
    ''' </summary>
    Private Sub HeightC_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        RaiseEvent 指令(模板.操作类型.无)

    End Sub


    ''' <summary>
    ''' Releasing any handle asks the host to show properties through 属性.
    ''' </summary>
    Private Sub HeightC_PreviewMouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs)
        RaiseEvent 指令(模板.操作类型.属性)

    End Sub

    Private Sub WidthC_MouseEnter(sender As Object, e As Input.MouseEventArgs)
        If Dv.锁定 Then
            FenmetraControls.ControlAttachProperty.SetReadOnly(拖动层, False)
            RaiseEvent 指令(模板.操作类型.添加)
        Else
            FenmetraControls.ControlAttachProperty.SetReadOnly(拖动层, 整拖)
            RaiseEvent 指令(模板.操作类型.拖动)
        End If
    End Sub

    Private Sub WidthC_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        RaiseEvent 指令(模板.操作类型.无)

    End Sub

    Private Sub WidthC_PreviewMouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs)
        RaiseEvent 指令(模板.操作类型.属性)
    End Sub

    Private Sub SizeC_PreviewMouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs)
        RaiseEvent 指令(模板.操作类型.属性)

    End Sub

    Private Sub SizeC_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        RaiseEvent 指令(模板.操作类型.无)
    End Sub

    Private Sub SizeC_MouseEnter(sender As Object, e As Input.MouseEventArgs)
        If Dv.锁定 Then
            FenmetraControls.ControlAttachProperty.SetReadOnly(拖动层, False)
            RaiseEvent 指令(模板.操作类型.添加)
        Else
            FenmetraControls.ControlAttachProperty.SetReadOnly(拖动层, 整拖)
            RaiseEvent 指令(模板.操作类型.拖动)
        End If
    End Sub


    ''' <summary>
    ''' Builds a new record instead of sending Dv, so listeners never hold the live object. Only
    ''' size, angle, spacing and lock are copied, and the other fields keep their defaults.
    ''' </summary>
    Private Sub ReDvSub(Optional 提示 As String = "")
        Try
            Dim s As New ED_Drag.Dvalue

            ' The spacing is removed from both sides and the line gap added back, rounded to whole
            ' numbers: 100×100 with 间距 5 and 行距 0 gives 90×90.
            s.尺寸 = New Size(CInt(Dv.尺寸.Width - Dv.间距 * 2), CInt(Dv.尺寸.Height - Dv.间距 * 2 + Dv.行距))
            s.角度 = Dv.角度
            s.间距 = Dv.间距
            s.锁定 = Dv.锁定
            RaiseEvent ReDv(s, 提示)

        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent 指令(模板.操作类型.删除)
    End Sub

    ''' <summary>
    ''' Dragging the body reports movement and intent only. When locked it raises 添加 and drops the
    ''' delta.
    ''' </summary>
    Private Sub 拖动层_DragDelta(sender As Object, e As Primitives.DragDeltaEventArgs) Handles 拖动层.DragDelta
        If Dv.锁定 Then
            FenmetraControls.ControlAttachProperty.SetReadOnly(拖动层, False)
            RaiseEvent 指令(模板.操作类型.添加)
            Return
        End If

        FenmetraControls.ControlAttachProperty.SetReadOnly(拖动层, 整拖)
        RaiseEvent 指令(模板.操作类型.拖动)
        拖动层.Cursor = Input.Cursors.ScrollAll
        Dim DX = e.HorizontalChange
        Dim DY = e.VerticalChange

        ' Repeats the strip placement from SetRect so the delete strip follows the current width
        ' during the drag.
        Canvas.SetLeft(Cbox, IIf(Dv.类型 = DragZoom.锁定分层, IIf(左侧露出, 0, -23), 拖动层.Width - IIf(左侧露出, 0, 25)))
        RaiseEvent 返回位移(New System.Windows.Point(DX, DY))
    End Sub

    Private Sub 拖动层_PreviewMouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs)
        ' The tag "EDMOK" in 提示 suppresses the properties request on release.
        If 提示 <> "EDMOK" Then RaiseEvent 指令(模板.操作类型.属性)

    End Sub

    Private Sub 拖动层_PreviewMouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)

    End Sub

    Private Sub SizeC_PreviewMouseLeftButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        RaiseEvent 指令(模板.操作类型.属性)
    End Sub

    ''' <summary>
    ''' Any move with the left button held re-asserts the drag intent, even without a DragDelta.
    ''' </summary>
    Private Sub 拖动层_PreviewMouseMove(sender As Object, e As Input.MouseEventArgs)
        If e.LeftButton = Input.MouseButtonState.Pressed Then
            RaiseEvent 指令(模板.操作类型.拖动)
        End If
    End Sub

    ''' <summary>
    ''' When locked, the cursor shows a "No" sign and the host is told 添加 instead of 拖动.
    ''' </summary>
    Private Sub 拖动层_MouseEnter(sender As Object, e As Input.MouseEventArgs)

        If Dv.锁定 Then
            拖动层.Cursor = Input.Cursors.No
            FenmetraControls.ControlAttachProperty.SetReadOnly(拖动层, False)
            RaiseEvent 指令(模板.操作类型.添加)
            Return
        End If

        拖动层.Cursor = Input.Cursors.ScrollAll
        FenmetraControls.ControlAttachProperty.SetReadOnly(拖动层, 整拖)
        RaiseEvent 指令(模板.操作类型.拖动)

    End Sub

    Private Sub 拖动层_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        RaiseEvent 指令(模板.操作类型.无)
    End Sub

    ''' <summary>
    ''' Toggles Dv.锁定 and tells the host which way it went, then refreshes the lock button.
    ''' </summary>
    Private Sub LockBtn_Click(sender As Object, e As RoutedEventArgs)

        If Dv.锁定 Then
            Dv.锁定 = False
            RaiseEvent 指令(模板.操作类型.解锁)
        Else
            Dv.锁定 = True
            RaiseEvent 指令(模板.操作类型.锁定)
        End If
        锁定()

    End Sub

    ''' <summary>
    ''' Public so the host can refresh the lock button after changing Dv.锁定 directly. Each state
    ''' gets its own glyph and colour.
    ''' </summary>
    Public Sub 锁定()
        If Not Dv.锁定 Then
            LockBtn.MIcon = 图标输入("F30F")
            LockBtn.Foreground = CyvoTo.颜色.黑色笔刷
        Else
            LockBtn.MIcon = 图标输入("F310")
            LockBtn.Foreground = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.杏黄)
        End If
    End Sub

    Private Sub TopBtn_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent 指令(模板.操作类型.置顶)
    End Sub

    Private Sub UpBtn_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent 指令(模板.操作类型.上层)
    End Sub

    Private Sub DownBtn_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent 指令(模板.操作类型.下层)
    End Sub

    Private Sub BotBtn_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent 指令(模板.操作类型.置底)
    End Sub

    ''' <summary>
    ''' Toggles between 未选 and 已选, and any other value becomes 未选. The control is then redrawn.
    ''' </summary>
    Private Sub 选择框_Click(sender As Object, e As RoutedEventArgs)
        If 选择.选值 = 模板.选择态.值.未选 Then
            选择.选值 = 模板.选择态.值.已选
        Else
            选择.选值 = 模板.选择态.值.未选
        End If
        ShowMe()
    End Sub

    ''' <summary>
    ''' Entering and leaving the strip report 进入 and 移出, so the host can tell the strip apart from
    ''' the body.
    ''' </summary>
    Private Sub Cbox_MouseEnter(sender As Object, e As Input.MouseEventArgs) Handles Cbox.MouseEnter
        RaiseEvent 指令(模板.操作类型.进入)
    End Sub

    Private Sub Cbox_MouseLeave(sender As Object, e As Input.MouseEventArgs) Handles Cbox.MouseLeave
        RaiseEvent 指令(模板.操作类型.移出)
    End Sub

    Private Sub 拖动层_PreviewMouseRightButtonUp(sender As Object, e As Input.MouseButtonEventArgs)
        RaiseEvent 指令(模板.操作类型.属性)
    End Sub

    Private Sub 拖动层_PreviewMouseLeftButtonDown(sender As Object, e As Input.MouseButtonEventArgs)

    End Sub

    ''' <summary>
    ''' Maps the button caption set through 指令串 to a command. A caption not listed here raises
    ''' nothing.
    ''' </summary>
    Private Sub 左按钮_Click(sender As Object, e As RoutedEventArgs)

        Select Case 左按钮.Content
            Case "全笔势", "使用该笔势"
                RaiseEvent 指令(模板.操作类型.有底字)
            Case "使用此散点数据"
                RaiseEvent 指令(模板.操作类型.有底字)
            Case "使用此解析数据"
                RaiseEvent 指令(模板.操作类型.有底字)
            Case "使用该手写字"
                RaiseEvent 指令(模板.操作类型.手写字)
            Case "全解析"
                RaiseEvent 指令(模板.操作类型.有底字)
        End Select
    End Sub

    ''' <summary>
    ''' Same caption-to-command mapping for the right button. Unlisted captions are ignored.
    ''' </summary>
    Private Sub 右按钮_Click(sender As Object, e As RoutedEventArgs)
        Select Case 右按钮.Content
            Case "仅解析", "使用此解析数据"
                RaiseEvent 指令(模板.操作类型.仅解析)
            Case "使用此散点数据"
                RaiseEvent 指令(模板.操作类型.仅散点)
            Case "使用此解析数据"
                RaiseEvent 指令(模板.操作类型.有底字)
            Case "仅笔势"
                RaiseEvent 指令(模板.操作类型.仅笔势)
        End Select

    End Sub
End Class
