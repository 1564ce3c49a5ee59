' A WPF canvas element wraps one drawn item (元) and keeps its stored position in step with where
' it sits on the Canvas, reporting changes to the host through two events. A mouse release,
' commands from DG and drag offsets each read Canvas.Left and Canvas.Top back into 元.坐标, then
' raise 控件更新 with 元 serialized to JSON. Lock, selection and drag mode are not stored here; they
' pass straight through to DG.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports CyvoTo
Imports FenmetraCustom
Imports Newtonsoft.Json

Public Class ED_SVG
    Public Event 返回指令(ByVal 指令 As 模板.单元事件, ByVal 内容 As 模板.事件内容)
    '控件实例
    Public Event 控件更新(ByVal 指令 As 模板.操作类型, ByVal C As 模板.控件)
    Property 版本 As 软件版本 = 软件版本.人形
    Private 基本 As New 模板.基本
    Property 拖动 As Boolean = True
    Property 元 As New 模板.图元
    ''' <summary>
    ''' Field initializers run in order, so K takes 元's 编号 and JSON as they are at construction. The
    ''' 坐标 case refreshes both before each raise.
    ''' </summary>
    Private K As New 模板.控件 With {.类型 = 模板.控件类型.图形, .编号 = 元.编号, .数据 = JsonConvert.SerializeObject(元)}
    Property 锁定 As Boolean
        Get
            Return DG.Dv.锁定
        End Get
        Set(ByVal c As Boolean)
            DG.Dv.锁定 = c
            DG.锁定()
        End Set
    End Property
    Property 选择 As 模板.选择态
        Get
            Return DG.选择
        End Get
        Set(v As 模板.选择态)
            DG.选择 = v
        End Set
    End Property
    Property 类型 As DragZoom
        Get
            Return DG.Dv.类型
        End Get
        Set(ByVal c As DragZoom)
            DG.Dv.类型 = c
        End Set
    End Property
    Private Sub ED_BSP_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseLeftButtonUp
        ' With nothing selected, a release leaves the position alone and raises nothing.
        If 选择.选态 = 模板.选态.无 Then
            Exit Sub
        End If
        元.坐标 = New Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))
        修坐标()
    End Sub
    Public Sub 修坐标()
        If 元.为模 Then 元.边界.值 = 属性.边界值(Me, 元.坐标, 元.尺寸, 10, "")
        Dim 事件 = New 模板.事件内容(元.编号)
        基本.标记 = "图元"
        基本.坐标 = 元.坐标
        基本.边界 = 元.边界
        事件.信息 = JsonConvert.SerializeObject(基本)
        ' 返回指令 carries only the 基本 record (label, position, boundary), while 控件更新 below carries
        ' the whole serialized 元.
        RaiseEvent 返回指令(模板.单元事件.返回行列, 事件)
        Dim C = New 模板.控件 With {.类型 = 模板.控件类型.图形, .编号 = 元.编号, .数据 = JsonConvert.SerializeObject(元)}
        RaiseEvent 控件更新(模板.操作类型.属性, C)
    End Sub
    Private Sub DG_ReDv(V As ED_Drag.Dvalue, 提示 As String)
    End Sub
    '拖动事件处理
    Private Sub DG_指令(ByVal C As 模板.操作类型) Handles DG.指令
        Select Case C
            Case 模板.操作类型.锁定
                ' The hint is raised only on locking, but the lock message with an empty 数据 is
                ' sent on both lock and unlock.
                If (DG.Dv.锁定 = True) Then
                    RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容 With {.编号 = 0, .信息 = "当前元素已锁定,无法进行鼠标操作"})
                End If
                Dim C2 = New 模板.控件 With {.锁定 = DG.Dv.锁定, .编号 = 元.编号, .数据 = ""}
                Dim 事件 = New 模板.事件内容(C2.编号)
                事件.信息 = JsonConvert.SerializeObject(C2)
                RaiseEvent 返回指令(模板.单元事件.锁定控件, 事件)
            Case 模板.操作类型.坐标
                元.坐标 = New Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))
                If 元.为模 Then 元.边界.值 = 属性.边界值(Me, 元.坐标, 元.尺寸, 10, "")
                K.编号 = 元.编号
                K.数据 = JsonConvert.SerializeObject(元)
                RaiseEvent 控件更新(C, K)
            Case Else
                Dim C2 = New 模板.控件 With {.类型 = 模板.控件类型.图元, .编号 = 元.编号, .数据 = JsonConvert.SerializeObject(元)}
                RaiseEvent 控件更新(C, C2)
        End Select
    End Sub
    Private Sub DG_返回位移(ByVal P As Point)
        ' 元 is serialized before the offset is applied, so the copy keeps the position from before
        ' the move.
        If Keyboard.IsKeyDown(Key.LeftAlt) Or Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.LeftShift) Then
            Dim C2 = New 模板.控件 With {.类型 = 模板.控件类型.图元, .编号 = 元.编号, .数据 = JsonConvert.SerializeObject(元)}
            RaiseEvent 控件更新(模板.操作类型.复制, C2)
        End If
        P = 数据.坐标.转坐标(P, CSng(元.角度))
        ' Left Shift limits the move to X and Right Shift to Y. With P=(5,3) and Left Shift held,
        ' the element moves 5 to the right only.
        If Keyboard.IsKeyDown(Key.LeftShift) Then
            Canvas.SetLeft(Me, Canvas.GetLeft(Me) + P.X)
        ElseIf Keyboard.IsKeyDown(Key.RightShift) Then
            Canvas.SetTop(Me, Canvas.GetTop(Me) + P.Y)
        Else
            Canvas.SetLeft(Me, Canvas.GetLeft(Me) + P.X)
            Canvas.SetTop(Me, Canvas.GetTop(Me) + P.Y)
        End If
        元.坐标 = New Point(Canvas.GetLeft(Me), Canvas.GetTop(Me))
        ' This is True when X is 35 or less: X=35 gives True and X=36 gives False.
        DG.左侧露出 = IIf(元.坐标.X > 35, False, True)
    End Sub
End Class
