' Hosts a content element D inside a drag frame DG and forwards text, cell and command-string
' properties to them. Hovering shows DG sized around D, and leaving hides it. A drag resizes the
' cell model M, with 32 pixels as the smallest side. Clicks, double-clicks and frame commands are
' raised again as 指令 with the cell's number.
Imports System.Windows
Imports System.Windows.Input
Imports CyvoTo.JS
Public Partial Class ED_DWB
    Public Property 操作 As DragZoom = DragZoom.拖动缩放
    Public Property 提示 As String
        Get
            Return D.提示
        End Get
        Set(value As String)
            D.提示 = value
        End Set
    End Property
    Public Property 编号 As Long = 0
    Public Event ReDv(id As Integer, T As String, v As ED_Drag.Dvalue)
    Public Event 指令(C As 模板.操作类型, I As Long)
    Public Property M As 模板.单元
        Get
            Return D.M
        End Get
        Set(value As 模板.单元)
            D.M = value
        End Set
    End Property
    ''' <summary>
    ''' Kept here as well as pushed to DG, so the getter does not read the frame.
    ''' </summary>
    Private _穿透 As Boolean = False
    Public Property 穿透() As Boolean
        Get
            Return _穿透
        End Get
        Set(ByVal value As Boolean)
            _穿透 = value
            DG.穿透 = value
        End Set
    End Property

    Public Sub SetSize()
        D.SetSize(False)
    End Sub
    Public Property 指令串 As String
        Get
            Return DG.指令串
        End Get
        Set(value As String)
            DG.指令串 = value
        End Set
    End Property
    Public Sub SetCon()
        D.SetCon("")
    End Sub
    Public Sub SetBD()
        D.SetBD()
    End Sub
    ''' <summary>
    ''' A drag to 20×50 sets M.尺寸 to 32×50. ReDv then passes V on unchanged, so it still holds
    ''' 20×50.
    ''' </summary>
    Private Sub ED_Drag_ReDv(V As ED_Drag.Dvalue, 提示 As String)
        M.尺寸 = V.尺寸
        If V.尺寸.Width < 32 Then M.尺寸 = New Size(32, M.尺寸.Height)
        If V.尺寸.Height < 32 Then M.尺寸 = New Size(M.尺寸.Width, 32)
        D.SetSize(False)
        RaiseEvent ReDv(M.Id, "DY", V)
    End Sub

    Private Sub Grid_MouseEnter(sender As Object, e As MouseEventArgs)
        DGShow()
    End Sub

    Public Sub DGShow()
        ' ActualWidth and ActualHeight are zero until D is laid out. The frame is drawn 10 pixels
        ' wider and taller than D.
        DG.Dv.尺寸 = New Size(D.ActualWidth + 10, D.ActualHeight + 10)
        DG.Dv.角度 = M.角度
        DG.Dv.类型 = 操作
        DG.ShowMe()
    End Sub
    ''' <summary>The frame's commands (a 指令串 button's 有底字 …) go out with the cell's 编号.</summary>
    Private Sub DG_指令(C As 模板.操作类型) Handles DG.指令
        RaiseEvent 指令(C, M.编号)
    End Sub
    Private Sub D_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        RaiseEvent 指令(模板.操作类型.双击, M.编号)
    End Sub
    Private Sub D_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        RaiseEvent 指令(模板.操作类型.单击, M.编号)
    End Sub

    Private Sub ED_DWB_MouseLeave(sender As Object, e As MouseEventArgs) Handles Me.MouseLeave
        隐藏拖动()
    End Sub
    Public Sub 隐藏拖动()
        DG.HideMe()
    End Sub
End Class
