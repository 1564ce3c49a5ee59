Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Newtonsoft.Json

''' <summary>
''' A module on the page: its elements drawn on an inner page (Div_Ul), 参.列数 × 参.行数 pixels. Copy 序号
''' of a module repeated over 参.行列 sits 序号 Mod 列 places right and 序号 \ 列 places down, 间距 and 行距
''' apart.
''' </summary>
Public Class ED_MOK
    Inherits UserControl

    Public Property M As New 模块
    Public Property 序号 As Integer = 0
    Public Event 返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
    Public Event 控件更新(指令 As 模板.操作类型, C As 模板.控件)

    Private ReadOnly 页 As New Div_Ul
    Private WithEvents DG As New ED_Drag
    Private ReadOnly 盒 As New Grid

    Public Sub New()
        盒.Children.Add(页)
        盒.Children.Add(DG)
        Content = 盒
        DG.提示 = "EDMOK"
        AddHandler 页.返回指令, Sub(指令, 内容) RaiseEvent 返回指令(指令, 内容)
    End Sub

    Public ReadOnly Property 行 As 模板.行
        Get
            Return M.参
        End Get
    End Property

    Public Property 类型 As DragZoom
        Get
            Return DG.Dv.类型
        End Get
        Set(value As DragZoom)
            DG.Dv.类型 = value
        End Set
    End Property

    ''' <summary>The frame's lock: a locked element can no longer be dragged or sized (Div_Ul.锁定控件 sets it from its entry).</summary>
    Public Property 锁定 As Boolean
        Get
            Return DG.Dv.锁定
        End Get
        Set(value As Boolean)
            DG.Dv.锁定 = value
            DG.锁定()
        End Set
    End Property

    ''' <summary>Draws the module's elements anew and places this copy.</summary>
    Public Sub 刷新控件(编号 As Long)
        Width = M.参.列数
        Height = M.参.行数
        页.参 = M.参
        页.当前页 = M.参.扩展.总页.当前
        页.总页数 = M.参.扩展.总页.总页
        页.M = New 模板
        页.M.控件库.AddRange(M.控件库)
        页.加载控件("ED_MOK " & 编号)
        Dim 列 As Integer = Math.Max(M.参.行列.列, 1)
        Canvas.SetLeft(Me, M.参.坐标.X + (序号 Mod 列) * (Width + M.参.间距))
        Canvas.SetTop(Me, M.参.坐标.Y + (序号 \ 列) * (Height + M.参.行距))
    End Sub

    Private Function 控件() As 模板.控件
        Return New 模板.控件 With {.编号 = M.编号, .类型 = 模板.控件类型.模组, .数据 = JsonConvert.SerializeObject(M)}
    End Function

    Private Sub DG_返回位移(P As Point) Handles DG.返回位移
        M.参.坐标 = New Point(M.参.坐标.X + P.X, M.参.坐标.Y + P.Y)
        M.坐标 = M.参.坐标
        刷新控件(M.编号)
        RaiseEvent 控件更新(模板.操作类型.坐标, 控件())
    End Sub

    Private Sub DG_ReDv(V As ED_Drag.Dvalue, 提示 As String) Handles DG.ReDv
        M.参.列数 = V.尺寸.Width
        M.参.行数 = V.尺寸.Height
        Width = M.参.列数
        Height = M.参.行数
        RaiseEvent 控件更新(模板.操作类型.属性, 控件())
    End Sub

    Private Sub DG_指令(C As 模板.操作类型) Handles DG.指令
        Select Case C
            Case 模板.操作类型.锁定
                If DG.Dv.锁定 Then RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容 With {.编号 = 0, .信息 = "当前元素已锁定,无法进行鼠标操作"})
                Dim u = New 模板.控件 With {.锁定 = DG.Dv.锁定, .编号 = M.编号, .数据 = ""}
                RaiseEvent 返回指令(模板.单元事件.锁定控件, New 模板.事件内容(u.编号) With {.信息 = JsonConvert.SerializeObject(u)})
            Case 模板.操作类型.拖动
            Case Else
                RaiseEvent 控件更新(C, 控件())
        End Select
    End Sub

    Private Sub ED_MOK_MouseEnter(sender As Object, e As MouseEventArgs) Handles Me.MouseEnter
        DG.Dv.尺寸 = RenderSize
        DG.ShowMe()
    End Sub

    Private Sub ED_MOK_MouseLeave(sender As Object, e As MouseEventArgs) Handles Me.MouseLeave
        DG.HideMe()
    End Sub

    Private Sub ED_MOK_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseRightButtonDown
        RaiseEvent 控件更新(模板.操作类型.属性, 控件())
    End Sub
End Class
