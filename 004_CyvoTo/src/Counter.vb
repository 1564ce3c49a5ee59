' Counts quick repeated calls. Push and 双击 share the counter i and the timestamp 始时: a gap over 时长
' ms, or i already at Max, resets i to 0, and otherwise i increases. Push reports every count
' through ReNums, while 双击 raises 编号事件 only at count 1. 滚轮 polls 始时 every 间隔 ms, so those calls
' drive the states it reports.
Imports System.Threading

Namespace CyvoTo

Public Class 计数器

    Public Property 名称 As String = ""
    '启动下一次计时的最小时长,间隔时间应该小于时长
    Public Property 间隔 As Integer = 300
    '开始计时的最短时长
    Public Property 时长 As Long = 500
    '提前退出计时最多点击次数
    Public Property Max As Integer = 2

    Public Property Id As Integer = 0
    Public Property 编号 As Integer = 0

    '按照点击次数事件
    Public Event ReNums(ByVal n As Integer)
    '全部点击次数后,可以自动关闭多少秒
    Public Event 运行结束(b As Boolean)
    Public Event 返回滚轮(T As 滚轮状态)
    Public Event 编号事件(id As Integer, 编号 As Integer)

    '当前事件顺序
    Private i As Integer = 0
    '初始时间,用于记录第一次计时的时间和运行等待,即每个周期开始时间
    Private 始时 As Long = Unix.Ms(0)
    Property 运行中 As Boolean = True

    Public Sub 初始()
        始时 = Unix.Ms(0)
    End Sub


    Public Sub Push()
        Dim ms As Long = Unix.Ms(0)
        ' With the defaults, calls 400 ms apart count 0, 1, 2 and then wrap to 0 because Max is 2;
        ' a 600 ms gap restarts the count at 0.
        If (ms - 始时) > 时长 Then
            i = 0
        ElseIf i >= Max Then
            i = 0
        Else
            i += 1
        End If
        RaiseEvent ReNums(i)
        始时 = ms
    End Sub

    Sub 几次()
        ' The loop uses the field i as its counter, so i is left at Max+1, and it sleeps Max+1
        ' times, which is 900 ms with the defaults.
        For i = 0 To Max
            Thread.Sleep(间隔)
        Next
        RaiseEvent 运行结束(True)
    End Sub

    Public Sub 双击()
        Dim ms As Long = Unix.Ms(0)
        If (ms - 始时) > 时长 Then
            i = 0
        ElseIf i >= Max Then
            i = 0
        Else
            i += 1
        End If

        ' Count 1 means the second call within 时长 of the one before, so this fires once for each
        ' quick pair.
        If i = 1 Then
            RaiseEvent 编号事件(Id, 编号)
        End If

        始时 = ms
    End Sub

    Dim _滚轮 As 滚轮状态 = 滚轮状态.静止

    ''' <summary>
    ''' Never returns, so run it on its own thread. It reports 滚动 while the last Push, 双击 or 初始 is
    ''' under 时长 ms old, then 结束滚轮 once, then 静止.
    ''' </summary>
    Sub 滚轮()
        Dim ms As Long = Unix.Ms(0)
        Trace.WriteLine(名称 & 运行中)
        While True
            If (ms - 始时) < 时长 Then
                _滚轮 = 滚轮状态.滚动
            ElseIf _滚轮 = 滚轮状态.滚动 Then
                _滚轮 = 滚轮状态.结束滚轮
            End If
            RaiseEvent 返回滚轮(_滚轮)
            If _滚轮 = 滚轮状态.结束滚轮 Then
                _滚轮 = 滚轮状态.静止
            End If
            Thread.Sleep(间隔)
            ms = Unix.Ms(0)
        End While

    End Sub

End Class

End Namespace
