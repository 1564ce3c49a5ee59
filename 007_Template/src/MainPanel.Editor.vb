' Routes selection and editing requests from the host to the child boxes in MainBox and to the
' DIVUL and DIVBG layers, and relays their events back up as 返回指令 and 返回操作. The string Ptype picks
' the box type each child of MainBox is cast to. Deletions keep three shared stores in step:
' 模组.控件库, Sign and 特殊格. Table edits pass through a delayed 请求 and are applied only when its
' callback reports 可以.
Imports System.Windows.Controls
Imports System.Windows.Input

Imports Newtonsoft

Imports RalnoLio

Partial Public Class MainPanel
    Inherits UserControl

#Region "选择整行"
    ''' <summary>
    ''' Auto, HanYin and Rows pass 编号 on to each child's 选择整行. Baxing, PinYin, SW, Drag and Wrap
    ''' call 取消多选 instead, so in those modes the call clears selection. Div goes only to DIVUL. Any
    ''' other Ptype does nothing. A child that is not of the mode's box type throws
    ''' InvalidCastException, which is traced and stops the loop partway.
    ''' </summary>
    Public Sub 选择整行(ByVal 编号 As Long)
        Try
            Select Case Ptype
                Case "Auto"
                    For Each cb As AutoBox In Me.MainBox.Children
                        cb.选择整行(编号)
                    Next
                Case "Baxing"
                    For Each cb As FixBox In Me.MainBox.Children
                        cb.取消多选()
                    Next
                Case "PinYin"
                    For Each cb As PYBox In Me.MainBox.Children
                        cb.取消多选()
                    Next
                Case "SW"
                    For Each cb As SWBox In Me.MainBox.Children
                        cb.取消多选()
                    Next
                Case "HanYin"
                    For Each cb As HYBox In Me.MainBox.Children
                        cb.选择整行(编号)
                    Next
                Case "Drag"
                    For Each cb As DragBox In Me.MainBox.Children
                        cb.取消多选()
                    Next
                Case "Rows"
                    For Each cb As RowsBox In Me.MainBox.Children
                        cb.选择整行(编号)
                    Next
                Case "Wrap"
                    For Each cb As WrapBox In Me.MainBox.Children
                        cb.取消多选()
                    Next
                Case "Div"
                    Me.DIVUL.选择整行(编号)
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
#End Region

#Region "取消多选"
    ''' <summary>
    ''' Every listed mode clears each child box. Afterwards DIVUL is cleared whatever Ptype is,
    ''' including Div and unknown values.
    ''' </summary>
    Public Sub 取消多选()
        Try


            Select Case Ptype
                Case "Auto"
                    For Each cb As AutoBox In Me.MainBox.Children
                        cb.取消多选()
                    Next
                Case "Baxing"
                    For Each cb As FixBox In Me.MainBox.Children
                        cb.取消多选()
                    Next
                Case "PinYin"
                    For Each cb As PYBox In Me.MainBox.Children
                        cb.取消多选()
                    Next
                Case "SW"
                    For Each cb As SWBox In Me.MainBox.Children
                        cb.取消多选()
                    Next
                Case "HanYin"
                    For Each cb As HYBox In Me.MainBox.Children
                        cb.取消多选()
                    Next
                Case "Drag"
                    For Each cb As DragBox In Me.MainBox.Children
                        cb.取消多选()
                    Next
                Case "Rows"
                    For Each cb As RowsBox In Me.MainBox.Children
                        cb.取消多选()
                    Next
                Case "Wrap"
                    For Each cb As WrapBox In Me.MainBox.Children
                        cb.取消多选()
                    Next
            End Select
            ' This is skipped when a cast in the loop above throws, because control jumps to
            ' Catch.
            Me.DIVUL.取消多选()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' DIVUL's 返回指令 is passed upward unchanged.
    ''' </summary>
    Private Sub DIVUL_返回指令(指令 As RalnoLio.模板.单元事件, 内容 As RalnoLio.模板.事件内容) Handles DIVUL.返回指令
        RaiseEvent 返回指令(指令, 内容)
    End Sub

    ''' <summary>
    ''' Both DIVUL.操作 and DIVBG.操作 arrive here, so both layers share one dispatch.
    ''' </summary>
    Private Sub DIVUL_操作(指令 As RalnoLio.模板.操作类型, 控件 As RalnoLio.模板.控件) Handles DIVUL.操作, DIVBG.操作
        Trace.WriteLine("指令============" & 指令.ToString)
        Try
            Select Case 指令
                Case RalnoLio.模板.操作类型.添加图形, RalnoLio.模板.操作类型.增加文本
                    ' 模组 is re-read from DIVUL.M before listeners are told, so the panel's copy
                    ' includes the new control.
                    Me.模组 = Me.DIVUL.M
                    RaiseEvent 返回操作(指令, 控件)
                Case RalnoLio.模板.操作类型.删除
                    ' For text, 控件.数据 carries the 文本 as JSON, and its 编号 is used for removal from
                    ' 控件库 and Sign. Sign is then saved. An index of -1 (not found) skips RemoveAt.
                    If 控件.类型 = RalnoLio.模板.控件类型.文本 Then
                        Dim tt As RalnoLio.模板.文本 = Json.JsonConvert.DeserializeObject(Of RalnoLio.模板.文本)(控件.数据)
                        Dim j As Integer = 模组.控件库.FindIndex(Function(x) x.编号 = tt.编号)
                        If j >= 0 Then
                            Me.模组.控件库.RemoveAt(j)
                        End If
                        Me.Sign.删除(tt.编号)
                        Me.Sign.保存()
                    Else
                        ' For other controls, 控件.编号 is used, and matching 特殊格 entries are cleared
                        ' as well.
                        Dim j As Integer = Me.模组.控件库.FindIndex(Function(x) x.编号 = 控件.编号)
                        清理特格(控件.编号)
                        If j >= 0 Then
                            Me.模组.控件库.RemoveAt(j)
                        End If
                    End If
                    RaiseEvent 返回操作(指令, 控件)
                Case RalnoLio.模板.操作类型.选择
                    RaiseEvent 返回操作(指令, 控件)
                Case RalnoLio.模板.操作类型.优先选择
                    ' 优先选择 is reported as 返回指令 with 事件内容(0), but only outside Div mode. 控件 is
                    ' ignored here.
                    If Ptype <> "Div" Then
                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.优先选择, New RalnoLio.模板.事件内容(0))
                    End If
                Case RalnoLio.模板.操作类型.全局选择上色
                    RaiseEvent 返回操作(指令, 控件)


            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' 普通字 replaces the Sign.Tag label that has the same Id with the freshly converted label. Other
    ''' types remove that label. When no Id matches, Sign.Tag stays as it was. Sign is saved in
    ''' every case, and DIVUL gets 总页数 before the edit.
    ''' </summary>
    Public Sub 修文本(文 As RalnoLio.模板.文本, 目标 As RalnoLio.模板.操作对象)
        Try
            '在Sign里面标记的文本，需要更新信息
            Dim T As RalnoLio.Label = 文.转标签
            Select Case 文.类型
                Case RalnoLio.模板.文本类型.普通字
                    Dim J As Integer = Me.Sign.Tag.FindIndex(Function(x) x.Id = 文.编号)
                    If J >= 0 Then
                        Me.Sign.Tag(J) = T
                    End If
                Case Else
                    Dim J As Integer = Me.Sign.Tag.FindIndex(Function(x) x.Id = 文.编号)
                    If J >= 0 Then
                        Me.Sign.Tag.RemoveAt(J)  '删除标签
                    End If
            End Select
            Me.Sign.保存()
            Me.DIVUL.总页数 = Me.总页数
            Me.DIVUL.修文本(文, 目标)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub 修图片(图 As RalnoLio.模板.图片, 目标 As RalnoLio.模板.操作对象)
        Try
            ' Images are updated in DIVBG first, then in DIVUL.
            Me.DIVBG.修图片(图, 目标)
            Me.DIVUL.修图片(图, 目标)

        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub 修表格(行 As RalnoLio.模板.行, 目标 As RalnoLio.模板.操作对象, Optional 提示 As String = "")
        ' The record holds 行 as JSON in 数据, and 修_数据执行 turns it back into a 行.
        Dim 记录 As New RalnoLio.全局.操作记录
        记录.操作 = "修表格"
        记录.编号 = 行.编号
        记录.数据 = Json.JsonConvert.SerializeObject(行)
        记录.目标 = 目标
        ' The table edit runs after a 100 delay through the request, and only when the callback
        ' reports 可以. Only 行 and 目标 go into the record; 提示 reaches the delayed edit through the handler.
        Dim ww As New RalnoLio.全局.请求
        ww.延时 = 100
        ' Each call builds its own 请求 and handler, so repeated edits each carry their own 提示.
        AddHandler ww.数据执行, Sub(可以 As Boolean, 数据 As String, 行目标 As 模板.操作对象) 修_数据执行(可以, 数据, 行目标, 提示)
        ww.执行(记录)
    End Sub
    Private Sub 修_数据执行(可以 As Boolean, 数据 As String, 目标 As 模板.操作对象, 提示 As String)
        ' When 可以 is False the edit is dropped with no trace.
        If 可以 Then
            Dim tt As RalnoLio.模板.行 = Json.JsonConvert.DeserializeObject(Of RalnoLio.模板.行)(数据)
            执行修表格(tt, 目标, 提示)
        End If
    End Sub
    Private Sub 执行修表格(行 As RalnoLio.模板.行, 目标 As RalnoLio.模板.操作对象, Optional 提示 As String = "")
        Try


            ' DIVUL receives the values read back from 表格 after 赋值, not the parameters. 延迟执行
            ' relies on the same 表格 state.
            Me.表格.赋值(行, 目标, 提示)
            Me.DIVUL.修表格(表格.行, 表格.目标, 表格.提示)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Function 最大页() As Integer
        Try
            ' If DIVUL throws, the result is 1.
            Return Me.DIVUL.最大页()

        Catch ex As Exception
            Return 1
        End Try
    End Function
    ''暂时不用，未验证
    Public Delegate Sub 延迟结束()
    Private Sub 延时_结束()
        Dim tt As New 延迟结束(AddressOf 延迟执行)
        ' Dispatcher.Invoke runs 延迟执行 synchronously on the control's UI thread.
        Me.Dispatcher.Invoke(tt)
    End Sub
    Private Sub 延迟执行()
        Try
            ' Reuses the last values stored in 表格. Exceptions are swallowed without tracing.
            Me.DIVUL.修表格(表格.行, 表格.目标, 表格.提示)
        Catch ex As Exception

        End Try

    End Sub
    Public Sub 修模块(行 As RalnoLio.模板.行, 目标 As RalnoLio.模板.操作对象, Optional 提示 As String = "")
        ' The suffix is appended: "x" becomes "x:主面板", and an empty 提示 becomes ":主面板".
        Me.DIVUL.修模块(行, 目标, 提示 & ":主面板")
    End Sub
    Public Sub 修笔顺(行 As RalnoLio.模板.笔顺, 目标 As RalnoLio.模板.操作对象, Optional 提示 As String = "")
        Me.DIVUL.修笔顺(行, 目标, 提示)
    End Sub
    Public Sub 修矩形(元 As RalnoLio.模板.图元, 目标 As RalnoLio.模板.操作对象)
        Me.DIVUL.修矩形(元, 目标)
    End Sub
    Public Sub 修图形(元 As RalnoLio.模板.图元, 目标 As RalnoLio.模板.操作对象)
        Me.DIVUL.修图形(元, 目标)
    End Sub
    Public Sub 存图形(元 As RalnoLio.模板.图元, 目标 As RalnoLio.模板.操作对象)
        Me.DIVUL.存图形(元, 目标)
    End Sub
    Public Sub 修矢图(元 As RalnoLio.模板.图元, 目标 As RalnoLio.模板.操作对象)
        Me.DIVUL.修矢图(元, 目标)
    End Sub
    Public Sub 特格赋值(T As List(Of 模板.特格))
        ' Always passes -1 and the fixed text "特格赋值" along with the list.
        Me.DIVUL.特格赋值(T, -1, "特格赋值")
    End Sub
    Public Sub 清理特格(编号 As Long)
        ' Walks backward so removals do not shift unvisited items. An entry goes when 分列(x.编号, 1)
        ' equals 编号.
        For I As Integer = Me.特殊格.Count - 1 To 0 Step -1
            Dim x As 模板.特格 = Me.特殊格.Item(I)
            Dim id As New CyvoTo.数据.编号
            Dim 分列值 As Long = id.分列(x.编号, 1)
            If 分列值 = 编号 Then
                Me.特殊格.Remove(x)
            End If
        Next
    End Sub

    Public Sub 清理组特格(编号 As Long)
        ' Removes every entry whose 编号 has the same 组 as the given 编号. It walks backward for the
        ' same reason as 清理特格.
        For I As Integer = Me.特殊格.Count - 1 To 0 Step -1
            Dim x As 模板.特格 = Me.特殊格.Item(I)
            Dim 项编号 As CyvoTo.数据.编号 = New CyvoTo.数据.编号(x.编号)
            If New CyvoTo.数据.编号(编号).组 = 项编号.组 Then
                Me.特殊格.Remove(x)
            End If
        Next
    End Sub

#Region "测试"
    Private Sub NewRennovex_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles NewRennovex.MouseLeftButtonUp
        ' A click with neither LeftCtrl nor LeftShift held clears multi-selection. The right-hand
        ' Ctrl and Shift keys are not checked.
        If Not Keyboard.IsKeyDown(Key.LeftCtrl) AndAlso Not Keyboard.IsKeyDown(Key.LeftShift) Then
            Me.取消多选()
        End If
    End Sub

#End Region





    Public Sub 画板(指令 As RalnoLio.模板.模块指令)
        ' A transparent brush, unlike Nothing, still lets WPF hit-test DIVUL, so it receives mouse
        ' input while 指令 is active.
        Me.DIVUL.背景 = CyvoTo.颜色.透明笔刷
        Me.DIVUL.指令 = 指令
    End Sub

    Public Sub 添加模块(m As String)
        Me.DIVUL.添加模块(m)
        ' 模组 is refreshed from DIVUL.M, as after 添加图形.
        Me.模组 = Me.DIVUL.M
    End Sub

    Private Sub DIVBG_操作(指令 As RalnoLio.模板.操作类型, 控件 As RalnoLio.模板.控件)
        '这个要注意
    End Sub

    Private Sub DIVBG_返回指令(指令 As RalnoLio.模板.单元事件, 内容 As RalnoLio.模板.事件内容) Handles DIVBG.返回指令
        ' DIVBG's 返回指令 is relayed in the same way as DIVUL's.
        RaiseEvent 返回指令(指令, 内容)
    End Sub

    Private Sub MainPanel_PreviewMouseMove(sender As Object, e As MouseEventArgs) Handles Me.PreviewMouseMove

    End Sub

    Private Sub DIVUL_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles DIVUL.MouseLeftButtonUp
        ' Outside Div mode, releasing the button over DIVUL resets 背景 to Nothing, which undoes
        ' 画板's transparent brush. In Div mode the brush stays.
        Select Case Ptype
            Case "Div"
            Case Else
                Me.DIVUL.背景 = Nothing
        End Select
    End Sub
End Class
