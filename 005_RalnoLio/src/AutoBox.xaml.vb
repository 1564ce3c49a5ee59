' Places a table row on a canvas and handles dragging it, filling its cells and passing its
' commands to the host. It hosts one Li_Pbox built from 行, sizes MainGrid to it, and centres
' itself in 父尺寸 when 行 has no coordinate. Commands reach the host through 返回指令, either from the
' cells or as 返回属性, which sends the whole 行 as JSON. The DG frame moves the box, writes the new
' position back into 行.坐标, and appears on hover unless 锁定 is set.
Imports CyvoTo
Imports CyvoTo.ClassFuns
Imports Newtonsoft.Json
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports 模板

Public Class AutoBox
    Public Property 底格强刷 As Boolean = False

    Public Property 版本 As CyvoTo.软件版本 = 0
    Public Property 分页 As New 分页
    Public Event ReEve(b As Boolean)
    Public Event RePnum(b As Integer)
    Public Event ReWorkArea(W As Thickness)
    Public Event ReObj(k As String, o As Object)
    Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)

    Private SttCs As New Size(0, 0)
    ''' <summary>
    ''' The only row control. SetLi, 新赋值 and SetTxt point its L back at 行 before they work, so edits
    ''' to 行 reach LI only through those calls.
    ''' </summary>
    Private LI As New Li_Pbox

    Public Property 行 As New 行 With {.编号 = 199999000, .首行 = True, .重复 = 重复类型.顺序, .可调 = "0,1,2,3,4,5,6,7,8,9,10"}

    Public Property 整移 As New Point(0, 0)
    Public Property Weiyi As New Thickness(0, 0, 0, 0)
    Public Property 父尺寸 As Size = 打印纸.A4().纵向

#Region "底格"
    Public Sub SetLi()
        Try
            LI.版本 = 软件版本.非机构版
            LI.双击 = AddressOf DWB_PreviewMouseDoubleClick
            LI.L = 行

            LI.AddLen(False, "")
            MainGrid.Width = LI.Width
            MainGrid.Height = LI.Height
            MainGrid.Background = 行.整体背色

            ' A zero coordinate counts as unplaced and is centred. For example, a parent 800 wide
            ' and a grid 400 wide give a left of 200. A box placed exactly at X=0 is also centred.
            Canvas.SetLeft(Me, IIf(行.坐标.X = 0, (父尺寸.Width - MainGrid.Width) / 2, 行.坐标.X))
            Canvas.SetTop(Me, IIf(行.坐标.Y = 0, (父尺寸.Height - MainGrid.Height) / 2, 行.坐标.Y))
            Trace.WriteLine("父尺寸===" & 父尺寸.ToString & ">>>>MainGrid===" & MainGrid.Width & "," & MainGrid.Height)
            返回属性()
        Catch ex As Exception
            ' Errors are shown, not rethrown, so the caller carries on with whatever LI already
            ' holds.
            MsgBox(ex.Message.ToString)
        End Try
    End Sub
    Public Sub SetEli()
        LI.L.特殊格 = 行.特殊格
        LI.SetC("")
    End Sub

    ''' <summary>
    ''' Rebuilds LI at the new cell size and resizes the grid, but does not re-centre the box.
    ''' </summary>
    Public Sub CellSize(V As Size)
        LI.L.尺寸 = V
        LI.SetS(False)
        MainGrid.Width = LI.Width
        MainGrid.Height = LI.Height
    End Sub

    Private Sub InitRows(ByVal rowCount As Integer, ByVal g As Grid)
        For a As Integer = 0 To rowCount - 1
            Dim row As New RowDefinition()
            row.Height = New GridLength()
            g.RowDefinitions.Add(row)
        Next
    End Sub
    Private Sub InitColumns(ByVal colCount As Integer, ByVal g As Grid)
        For a As Integer = 0 To colCount - 1
            Dim column As New ColumnDefinition()
            column.Width = New GridLength()
            g.ColumnDefinitions.Add(column)
        Next
    End Sub
#End Region
#Region "传值"
    Public Sub 新赋值(位置 As Object)
        LI.L = 行
        LI.单元赋值(位置)
    End Sub

    Public Sub SetTxt(Optional 打印 As Boolean = False)
        LI.L = 行
        ' Printing clears the special cells only when 版本 is not 非机构版.
        If 打印 AndAlso 版本 <> CyvoTo.软件版本.非机构版 Then
            LI.L.特殊格.Clear()
        End If
        LI.SetC("")
        ' The page is filled: the host may now save it (as GridBox reports its page).
        RaiseEvent RePnum(行.页码)
    End Sub
    Public Sub Set_Card(h As CyvoTo.Card)
        LI.单元格赋值(h)
    End Sub

    Private Sub DoE_ReEv(b As Boolean)
        If b Then
            RaiseEvent ReEve(b)
        End If
    End Sub

    Public Sub ModiXy()
        ' A negative right and bottom shift the content without resizing it. For example, 整移 (5,3)
        ' gives a margin of 5,3,-5,-3.
        LI.L.位移 = New Thickness(整移.X, 整移.Y, -整移.X, -整移.Y)
        LI.SetWY()
    End Sub
#End Region

#Region " 拖动、指令"
    Private Sub DWB_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        ' The cell's command as every row box raises it (Li_Pbox.单元指令), under this box's own 版本.
        Li_Pbox.单元指令(sender, 版本, Sub(z, n) RaiseEvent 返回指令(z, n))
    End Sub
    Private Sub DWB_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)

    End Sub
    ''' <summary>
    ''' For 取消多选 the incoming content is replaced with this box's 编号 and serialized 行; every other
    ''' command passes through unchanged.
    ''' </summary>
    Private Sub 接收指令(指令 As 单元事件, 编号 As 事件内容)
        Select Case 指令
            Case 单元事件.取消多选
                Dim con As New 事件内容
                con.编号 = 行.编号
                con.信息 = JsonConvert.SerializeObject(行)
                RaiseEvent 返回指令(指令, con)
            Case Else
                RaiseEvent 返回指令(指令, 编号)
        End Select

    End Sub
    Public Sub 选择整行(编号 As Long)
        LI.选择整行(编号)
    End Sub
    Public Sub 选择整列(编号 As Long)
        LI.选择整列(编号, True)
    End Sub
    Public Sub 取消多选()
        LI.取消多选()
    End Sub
#End Region


    Private Sub AutoBox_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        ' Every size change reports the box itself under the key "Auto".
        RaiseEvent ReObj("Auto", Me)
    End Sub

    Private Sub AutoBox_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        AddHandler LI.返回指令, AddressOf 接收指令
        MainGrid.Children.Add(LI)

        DG.Dv.类型 = DragZoom.仅拖动
        ' The box's cells keep the mouse: its frame, drawn over them on hover, takes none.
        DG.IsHitTestVisible = False
    End Sub

    Private Sub DG_ReDv(V As ED_Drag.Dvalue, 提示 As String) Handles DG.ReDv

    End Sub
    Private Sub DG_返回位移(P As Point) Handles DG.返回位移
        ' The drag delta goes through 转坐标 with the row's 角度 before it is added to the canvas
        ' position.
        P = 数据.坐标.转坐标(P, 行.角度)
        Canvas.SetLeft(Me, Canvas.GetLeft(Me) + P.X)
        Canvas.SetTop(Me, Canvas.GetTop(Me) + P.Y)
        行.坐标 = New Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))
        ' 左侧露出 is set when X is 35 or less.
        DG.左侧露出 = IIf(行.坐标.X > 35, False, True)
    End Sub
    Private Sub DG_指令(C As 操作类型) Handles DG.指令
        Select Case C
            Case (操作类型.属性)
                返回属性()
        End Select
    End Sub
    Property 锁定 As Boolean
        Get
            Return DG.Dv.锁定
        End Get
        Set(value As Boolean)
            DG.Dv.锁定 = value
            ' The value is stored on DG.Dv, then DG.锁定 applies it.
            DG.锁定()
        End Set
    End Property
    Private Sub 显示拖动(Optional 提示 As String = "")
        ' A locked box shows no frame on hover.
        If 锁定 Then
            DG.HideMe()
        Else
            重绘拖动区()
            DG.ShowMe()
        End If

    End Sub
    Private Sub 隐藏拖动()
        DG.HideMe()
    End Sub
    ''' <summary>
    ''' The frame is 20 larger than the grid less the spacing, offset by -10 to centre it. For
    ''' example, with 左右上下, a 300x100 grid, 间距 4 and 行距 6 give a 316x114 frame at (-8,-7). Other
    ''' layouts swap 间距 and 行距.
    ''' </summary>
    Private Sub 重绘拖动区()
        Select Case 行.排列
            Case 流式排列.左右上下, 流式排列.右左上下
                DG.Dv.尺寸 = New Size(Math.Abs((MainGrid.Width)) + 20 - 行.间距, Math.Abs((MainGrid.Height)) + 20 - 行.行距)
                Canvas.SetLeft(DG, -10 + 行.间距 / 2)
                Canvas.SetTop(DG, 行.行距 / 2 - 10)
            Case Else
                DG.Dv.尺寸 = New Size(Math.Abs((MainGrid.Width)) + 20 - 行.行距, Math.Abs((MainGrid.Height)) + 20 - 行.间距)
                Canvas.SetLeft(DG, -10 + 行.行距 / 2)
                Canvas.SetTop(DG, 行.间距 / 2 - 10)
        End Select

    End Sub
    Private Sub AutoBox_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        重绘拖动区()
    End Sub
    Private Sub AutoBox_MouseEnter(sender As Object, e As MouseEventArgs) Handles Me.MouseEnter
        显示拖动()
    End Sub
    Private Sub AutoBox_MouseLeave(sender As Object, e As MouseEventArgs) Handles Me.MouseLeave
        隐藏拖动()
    End Sub
    Private Sub AutoBox_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseLeftButtonUp
        ' Only left Ctrl suppresses the property report.
        If Keyboard.IsKeyDown(Key.LeftCtrl) Then Exit Sub
        返回属性()
    End Sub
    Private Sub 返回属性()
        Dim con As New 事件内容(0)
        con.信息 = JsonConvert.SerializeObject(行)
        ' 表格位移 carries the full serialized 行, including the current 坐标.
        RaiseEvent 返回指令(单元事件.表格位移, con)
    End Sub

End Class
