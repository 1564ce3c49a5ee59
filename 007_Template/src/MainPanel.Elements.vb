' Pushes page turns, opacity and text-offset changes to the layout boxes in MainBox, chosen by the
' string Ptype, and then reloads the two layers DIVBG and DIVUL from the shared 模组. A page turn
' ends in LoadDiv, which sends a LoadDiv record through a 全局.请求 on a new worker thread. When that
' request reports it may run, LoadSub is marshalled back to the UI thread, writes the sign picture
' and texts into 模组.控件库 as JSON, and reloads both layers. The other methods forward layer edits
' (delete, rename, z-order, lock, hide) to DIVUL and, for most of them, DIVBG.
Imports System.Diagnostics
Imports System.Threading
Imports System.Windows
Imports System.Windows.Automation.Peers
Imports System.Windows.Controls
Imports Microsoft.VisualBasic.CompilerServices
Imports FenmetraControls
Imports RalnoLio
Imports Newtonsoft.Json

Partial Public Class MainPanel
    Inherits Global.System.Windows.Controls.UserControl

#Region "处理链接"

    ''' <summary>
    ''' p is zero-based and 当前页 is one-based, so p = 0 gives 当前页 = 1. Baxing, PinYin, HanYin and SW
    ''' boxes receive p itself, while Auto, Drag, Rows and Wrap boxes receive 当前页. Each case casts
    ''' every child to one box type, so a child of another type throws InvalidCastException. The
    ''' Catch only traces it, and LoadDiv is then skipped.
    ''' </summary>
    Public Sub ModiCon(p As Integer)
        Try
            当前页 = p + 1 '实际页码从1开始
            Select Case Ptype
                Case "Auto"
                    For Each C As AutoBox In MainBox.Children
                        C.行.页码 = 当前页
                        ' Only the screen path sets 该页 back to 1 and 模式 to 2 before SetTxt;
                        ' ModiConPrint leaves both as they are.
                        C.行.扩展.该页 = 1
                        C.行.扩展.总页.当前 = 当前页
                        C.行.扩展.模式 = 2
                        C.SetTxt()
                    Next
                Case "Baxing"
                    For Each C As FixBox In MainBox.Children
                        C.字数每页 = sNum
                        C.Pnum = p
                    Next
                Case "PinYin"
                    For Each C As PYBox In MainBox.Children
                        C.PNum = p
                    Next
                Case "HanYin"
                    For Each C As HYBox In MainBox.Children
                        C.Pnum = p
                        C.SetCon()
                    Next
                Case "Drag"
                    For Each C As DragBox In MainBox.Children
                        C.页码 = p + 1
                        C.SetCli()
                    Next
                Case "Rows"
                    For Each C As RowsBox In MainBox.Children
                        C.Pnum = 当前页
                        C.SetEli()
                    Next
                Case "Wrap"
                    For Each C As WrapBox In MainBox.Children
                        C.L.扩展.总页.当前 = 当前页
                        C.SetPage()
                    Next
                Case "SW"
                    For Each C As SWBox In MainBox.Children
                        C.Pnum = p
                        C.SetPage()
                    Next
            End Select
            ' Runs for any Ptype, including values that match no case, so the layers are reloaded
            ' even when no box changed.
            LoadDiv("ModiCon")
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same steps as ModiCon, but Auto, HanYin and Rows boxes redraw with True. Auto
    ''' rows keep their 该页 and 模式, and the LoadDiv label differs.
    ''' </summary>
    Public Sub ModiConPrint(p As Integer)
        Try
            当前页 = p + 1 '实际页码从1开始
            Select Case Ptype
                Case "Auto"
                    For Each C As AutoBox In MainBox.Children
                        C.行.页码 = 当前页
                        C.行.扩展.总页.当前 = 当前页
                        C.SetTxt(True)
                    Next
                Case "Baxing"
                    For Each C As FixBox In MainBox.Children
                        C.字数每页 = sNum
                        C.Pnum = p
                    Next
                Case "PinYin"
                    For Each C As PYBox In MainBox.Children
                        C.PNum = p
                    Next
                Case "HanYin"
                    For Each C As HYBox In MainBox.Children
                        C.Pnum = p
                        C.SetCon(True)
                    Next
                Case "Rows"
                    For Each C As RowsBox In MainBox.Children
                        C.Pnum = 当前页
                        C.SetEli(True)
                    Next
                Case "Drag"
                    For Each C As DragBox In MainBox.Children
                        C.页码 = 当前页
                        C.SetCli()
                    Next
                Case "Wrap"
                    For Each C As WrapBox In MainBox.Children
                        C.L.扩展.总页.当前 = 当前页
                        C.SetPage()
                    Next
                Case "SW"
                    For Each C As SWBox In MainBox.Children
                        C.Pnum = p
                        C.SetPage()
                    Next
            End Select
            LoadDiv("ModiConPrint")
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub ModiObj()
        Try
            ' Only Drag and PinYin boxes get the two opacities, the Auto page is redrawn in place.
            ' The vector area below is repainted for every Ptype.
            Select Case Ptype
                Case "Auto"
                    ' The Auto page is rebuilt by ModiMain instead of taking opacities box by box.
                    ModiMain()
                Case "Drag"
                    For Each C As DragBox In MainBox.Children
                        C.Dop = 底格透明
                        C.Wop = 文字透明
                    Next
                Case "PinYin"
                    For Each C As PYBox In MainBox.Children
                        C.Dop = 底格透明
                        C.Wop = 文字透明
                    Next
                Case "HanYin"

                Case "Rows"

                Case "Wrap"

                Case "Baxing"

                Case "SW"
                    For Each C As SWBox In MainBox.Children
                    Next
            End Select
            矢量区.透明度 = 底格透明
            矢量区.笔刷 = DgColor
            矢量区.重绘()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns at once; the load itself happens later in LoadSub. 提示 travels as cz.数据, comes back
    ''' as LoadSub's 数据, and prefixes its trace labels.
    ''' </summary>
    Public Sub LoadDiv(Optional 提示 As String = "")
        Dim cz As New 全局.操作记录
        cz.操作 = "LoadDiv"
        cz.编号 = 10010101
        cz.数据 = 提示
        Dim q As New 全局.请求
        q.CZ = cz
        AddHandler q.数据执行, AddressOf LD_可否执行
        ' Each call starts its own thread, so the order in which several quick calls reach LoadSub
        ' is not fixed by this code.
        Dim TD As New Thread(AddressOf q.执行)
        TD.Start()
    End Sub
    Private Sub LD_可否执行(ByVal 可以 As Boolean, 数据 As String, 目标 As 模板.操作对象)
        If 可以 Then
            ' Dispatcher.Invoke blocks the worker until LoadSub finishes on the UI thread, where
            ' the WPF layers may be touched. When 可以 is False, nothing is loaded.
            Dispatcher.Invoke(New RunHandler(AddressOf LoadSub), 数据, 目标)
        End If
    End Sub
    Private Sub LoadSub(提示 As String, 目标 As 模板.操作对象)
        Try
            Dim tls = Sign.转文本库
            Dim IMG = Sign.转图片库
            ' A Div page clears the text list, so the ForEach below adds no SignTxt entries, and
            ' the picture step is skipped.
            If Ptype = "Div" Then '这个页面没有图片和文本构件
                tls.Clear()
            Else
                ' The picture entry is written only while IMG.可见 is False. A new entry gets Z序 =
                ' current count, placing it above the existing entries.
                If IMG.可见 = False Then
                    Dim i = 模组.控件库.FindIndex(Function(L) L.编号 = IMG.编号)
                    If i < 0 Then
                        模组.控件库.Add(New 模板.控件 With {.类型 = 模板.控件类型.SignImg, .编号 = IMG.编号, .数据 = JsonConvert.SerializeObject(IMG), .Z序 = 模组.控件库.Count})
                    Else
                        模组.控件库(i).数据 = JsonConvert.SerializeObject(IMG)
                        ' A logo switched on again (ScrollBox.ModiLogo hid its entry when it was switched off).
                        模组.控件库(i).隐藏 = False
                    End If
                End If
            End If
            ' Each text is upserted by 编号. An existing entry gets fresh JSON but keeps its 类型, Z序,
            ' 锁定 and 隐藏.
            tls.ForEach(Sub(L As 模板.文本)
                            Dim i = 模组.控件库.FindIndex(Function(T) T.编号 = L.编号)
                            If i < 0 Then
                                模组.控件库.Add(New 模板.控件 With {.类型 = 模板.控件类型.SignTxt, .编号 = L.编号, .数据 = JsonConvert.SerializeObject(L), .Z序 = 模组.控件库.Count})
                            Else
                                模组.控件库(i).数据 = JsonConvert.SerializeObject(L)
                            End If

                        End Sub)

            DIVUL.版本 = 版本

            DIVUL.名称 = 名称
            DIVBG.名称 = 名称
            ' The layers reload only when this panel's 名称 matches 模组.名称; otherwise 控件库 is updated
            ' but nothing is redrawn. DIVBG loads before DIVUL.
            If 名称 = 模组.名称 Then
                DIVBG.M = 模组
                DIVBG.当前页 = 当前页
                DIVBG.总页数 = 总页数
                DIVBG.加载控件(提示 & ">>>LoadDivBG")


                DIVUL.M = 模组
                DIVUL.当前页 = 当前页
                DIVUL.总页数 = 总页数
                ' Only the upper layer takes 特殊格.
                DIVUL.参.特殊格 = 特殊格
                DIVUL.加载控件(提示 & ">>>LoadDiv")
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The background layer is fully reloaded, while DIVUL only refreshes the entry 编号. 特殊 defaults
    ''' to True, so 特格赋值 runs unless the caller passes False.
    ''' </summary>
    Public Sub ModiDiv(编号 As Long, Optional 特殊 As Boolean = True)
        Try
            If 名称 = 模组.名称 Then
                DIVBG.M = 模组
                DIVBG.当前页 = 当前页
                DIVBG.总页数 = 总页数
                DIVBG.加载控件("背景加载")
                DIVUL.版本 = 版本
                DIVUL.M = 模组
                DIVUL.当前页 = 当前页
                DIVUL.总页数 = 总页数
                DIVUL.刷新控件(编号)
                If 特殊 Then DIVUL.特格赋值(特殊格, 编号, "ModiDiv")
            End If

        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A picker's card for card I of the list: it takes that place (placed by 字序, as
    ''' 替换.更新卡片 does) and the cells that show card I are drawn again. Any other I (a cell
    ''' past the text) changes nothing.
    ''' </summary>
    Public Sub 更新卡片(I As Long, C As CyvoTo.Card)
        If I < 0 OrElse I >= CardLi.LI.Count Then Return
        C.编号 = I
        C.字序 = I
        CyvoTo.替换.更新卡片(CardLi.LI, C)
        Set_Card(C, Dbconn.读取状态.初始化)
    End Sub
    Public Sub 删除标注(L As RalnoLio.Label)
        Try
            ' The delete is matched by 编号, composed from fixed 页, 组 and 行 values with the label's
            ' Id as 列. The empty 模板.文本 only fills 数据. Only DIVUL is told; 模组.控件库 is left unchanged
            ' here.
            Dim g As Long = New CyvoTo.数据.编号 With {.页 = 99, .组 = 99, .行 = 999, .列 = L.Id}.合成
            Dim M As New 模板.文本
            Dim C As New 模板.控件 With {.类型 = 模板.控件类型.SignTxt, .编号 = g, .数据 = JsonConvert.SerializeObject(M), .Z序 = 模组.控件库.Count}
            DIVUL.控件更新(模板.操作类型.删除, C)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' C serves only for its 编号; the stored entry's 类型 decides the path. If 控件库 has no such entry
    ''' yet, nothing happens, so the caller adds it first.
    ''' </summary>
    Public Sub 追加控件(C As 模板.控件, Optional 提示 As String = "")
        Try
            If 提示 <> "" Then Trace.WriteLine(提示)
            Dim i = 模组.控件库.FindIndex(Function(L) L.编号 = C.编号)
            If i >= 0 Then
                Select Case 模组.控件库(i).类型
                    Case 模板.控件类型.SignImg

                        ' A picture reloads both layers, but only when the names match.
                        If 名称 = 模组.名称 Then
                            DIVBG.M = 模组
                            DIVBG.加载控件("背景追加")
                            DIVUL.M = 模组
                            DIVUL.加载控件(提示 & ">>>追加图片")

                        End If
                    Case 模板.控件类型.SignTxt

                        ' A text reloads only DIVUL, and does so without the name check.
                        DIVUL.M = 模组
                        DIVUL.加载控件(提示 & ">>>追加文本")
                End Select
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub 删除控件()
        Try
            DIVBG.删除控件()
            DIVUL.删除控件()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' This overload has no Catch, so exceptions from either layer reach the caller; a failure in
    ''' DIVBG skips DIVUL.
    ''' </summary>
    Public Sub 删除控件(编号 As Long, 类型 As 模板.控件类型)

        DIVBG.删除控件(编号, 类型)
        DIVUL.删除控件(编号, 类型)
    End Sub
    Public Sub 改名(编号 As String, 名称 As String)
        DIVBG.改名(编号, 名称)
        DIVUL.改名(编号, 名称)

    End Sub

    ''' <summary>
    ''' Z-order moves are applied to the upper layer only.
    ''' </summary>
    Public Sub 置顶(编号 As Long)
        DIVUL.置顶(编号)

    End Sub
    Public Sub 置底(编号 As Long)

        DIVUL.置底(编号)

    End Sub

    Public Sub 上移(编号 As Long)
        DIVUL.上移(编号)

    End Sub
    Public Sub 下移(编号 As Long)

        DIVUL.下移(编号)

    End Sub

    Public Sub 控件锁定(编号 As Long, Optional 锁定 As Boolean = False)
        ' The layer list's lock is kept in 模组's entry, which both layers' 锁定控件 apply now (a background picture lies in DIVBG) and LoadSub at each page turn.
        Dim i = 模组.控件库.FindIndex(Function(L) L.编号 = 编号)
        If i >= 0 Then 模组.控件库(i).锁定 = 锁定
        DIVUL.锁定控件(编号)
        DIVBG.锁定控件(编号)
    End Sub

    ''' <summary>
    ''' Unlike 控件锁定, no 模组 entry is changed here; only the two layers hide the control.
    ''' </summary>
    Public Sub 控件隐藏(编号 As Long, Optional 锁定 As Boolean = False)
        DIVUL.隐藏控件(编号)
        DIVBG.隐藏控件(编号)
    End Sub

    Public Sub 坐标微调(v As CyvoTo.数据.坐标.方向)

    End Sub
    Public Sub 微调返回()
        ' Asks DIVUL to push its current properties after a nudge.
        DIVUL.更新属性()
    End Sub
    Public Sub 控件下移()
        Trace.WriteLine("下移")
    End Sub
    Public Sub 控件上移()
        Trace.WriteLine("上移")
    End Sub
    Private Sub 控件更新(指令 As 模板.操作类型, C As 模板.控件)
        Try
            ' DIVUL is updated first; an exception there skips DIVBG.
            DIVUL.控件更新(指令, C)
            DIVBG.控件更新(指令, C)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>The picture setter's 桌布透视 (0 to 100) and AddObj's 背景透明: the opacity, in percent like the
    ''' other 透明 values, of the panel's 背景色 behind each layout box, kept in 背景透明 for the next build; 0 gives
    ''' no background, so the mouse reaches a picture under the grid between the cells.</summary>
    Public Sub ModiBGOP(Value As Integer)
        Try
            背景透明 = Value
            Dim 笔 = If(Value = 0, Nothing, CyvoTo.颜色.笔刷(Value, 背景色))
            For Each C As Control In MainBox.Children
                ' A FixBox stays at (0,0) and moves its grid (Mbox) to the table offset: its backing goes on the grid.
                If TypeOf C Is FixBox Then CType(C, FixBox).背衬 = 笔 Else C.Background = 笔
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the point from the stored Thickness. 文字坐标 stores Left = X and Top = Y, so this
    ''' reapplies the last offset.
    ''' </summary>
    Public Sub ModiWeiyi()
        Try
            文字坐标(New Point(Weiyi.Left, Weiyi.Top))
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' For p = (10, 5), Weiyi becomes Thickness(10, 5, -10, -5), so ModiWeiyi reads back (10, 5).
    ''' </summary>
    Public Sub 文字坐标(p As Point)
        Try
            ' Kept as Weiyi too, so ModiMain's redraw keeps the offset.
            Weiyi = New Thickness(p.X, p.Y, -p.X, -p.Y)
            Select Case Ptype
                ' Auto boxes keep the offset in 整移 and apply it through ModiXy without an
                ' argument.
                Case "Auto"
                    For Each C As AutoBox In MainBox.Children
                        C.整移 = p
                        C.ModiXy()
                    Next

                ' Baxing and Rows boxes both store p in 整移 and receive it as the ModiXy argument.
                Case "Baxing"
                    For Each C As FixBox In MainBox.Children
                        C.整移 = p

                        C.ModiXy(p)
                    Next
                Case "Rows"

                    For Each C As RowsBox In MainBox.Children
                        C.整移 = p

                        C.ModiXY(p)
                    Next
                Case "Wrap"

                Case "HanYin"
                    ' HanYin boxes only receive p; their 整移 is not set. Wrap and all other Ptype
                    ' values leave the boxes as they are, though Weiyi is still updated.
                    For Each C As HYBox In MainBox.Children
                        C.ModiXY(p)
                    Next
                Case Else

            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
#End Region
End Class
