Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports CyvoTo
Imports Newtonsoft.Json

''' <summary>
''' A text element of the page (控件类型 文本): the 文本框 of 文 with a drag layer over it. It is placed at
''' 文.坐标 and sized 文.尺寸; a drag moves it, the frame's handles resize it, its buttons (delete, lock,
''' z-order, properties) and a right click hand its data out through 控件更新.
''' </summary>
Public Class ED_Text
    Inherits 文本框

    Public Property 参 As New 模板.行
    Public Event 控件更新(指令 As 模板.操作类型, C As 模板.控件)
    Private WithEvents DG As New ED_Drag

    Public Sub New()
        CType(Content, Grid).Children.Add(DG)
    End Sub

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

    ''' <summary>Builds the text (the 序号-th piece of its page text) and lays it out.</summary>
    Public Sub 加载(提示 As String, 序号 As Integer)
        Me.序号 = 序号
        赋值()
        更新(提示)
    End Sub

    ''' <summary>Resizes the element while it is drawn out; 拖动 shows the drag layer around it.</summary>
    Public Sub 绘制(S As Size, 拖动 As Boolean)
        文.尺寸 = S
        赋值()
        If 拖动 Then
            DG.Dv.尺寸 = New Size(S.Width, S.Height)
            DG.ShowMe()
        End If
        更新("绘制")
    End Sub

    ''' <summary>Builds the text of 文 anew, then places and sizes the element from 文.</summary>
    Public Sub 赋值()
        输入()
        Canvas.SetLeft(Me, 文.坐标.X)
        Canvas.SetTop(Me, 文.坐标.Y)
        If 文.尺寸.Width > 0 Then Width = 文.尺寸.Width
        If 文.尺寸.Height > 0 Then Height = 文.尺寸.Height
        Visibility = If(文.可见, Visibility.Visible, Visibility.Collapsed)
    End Sub

    Private Function 控件() As 模板.控件
        Return New 模板.控件 With {.编号 = 文.编号, .类型 = 模板.控件类型.文本, .数据 = JsonConvert.SerializeObject(文)}
    End Function

    Private Sub DG_返回位移(P As Point) Handles DG.返回位移
        文.坐标 = New Point(Canvas.GetLeft(Me) + P.X, Canvas.GetTop(Me) + P.Y)
        赋值()
        RaiseEvent 控件更新(模板.操作类型.坐标, 控件())
    End Sub

    Private Sub DG_ReDv(V As ED_Drag.Dvalue, 提示 As String) Handles DG.ReDv
        绘制(V.尺寸, False)
        RaiseEvent 控件更新(模板.操作类型.属性, 控件())
    End Sub

    Private Sub DG_指令(C As 模板.操作类型) Handles DG.指令
        Select Case C
            Case 模板.操作类型.锁定
                If DG.Dv.锁定 Then 发出指令(模板.单元事件.显示提示, New 模板.事件内容 With {.编号 = 0, .信息 = "当前元素已锁定,无法进行鼠标操作"})
                Dim u = New 模板.控件 With {.锁定 = DG.Dv.锁定, .编号 = 文.编号, .数据 = ""}
                发出指令(模板.单元事件.锁定控件, New 模板.事件内容(u.编号) With {.信息 = JsonConvert.SerializeObject(u)})
            Case 模板.操作类型.拖动
            Case Else
                RaiseEvent 控件更新(C, 控件())
        End Select
    End Sub

    Private Sub ED_Text_MouseEnter(sender As Object, e As MouseEventArgs) Handles Me.MouseEnter
        DG.Dv.尺寸 = RenderSize
        DG.ShowMe()
    End Sub

    Private Sub ED_Text_MouseLeave(sender As Object, e As MouseEventArgs) Handles Me.MouseLeave
        DG.HideMe()
    End Sub

    Private Sub ED_Text_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseRightButtonDown
        RaiseEvent 控件更新(模板.操作类型.属性, 控件())
    End Sub
End Class
