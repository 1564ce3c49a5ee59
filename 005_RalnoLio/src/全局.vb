' Holds shared state: timestamped operation records used to debounce repeated requests, and
' generated DWB units. A 请求 stores its operation, waits 延时 milliseconds, then acts on whether a
' newer record with the same 编号 and 操作 replaced it meanwhile.
Imports CyvoTo

Public Class 全局
    Public Shared Property id = 0
    Public Class 操作记录
        Property 编号 As Long = 0
        Property 操作 As String = "No"
        Property 时间 As Long = Unix.Ms(0)
        Property 数据 As String = ""
        Property 目标 As 模板.操作对象 = 模板.操作对象.全部
        Property 数值 As Integer = 0
    End Class
    ''' <summary>
    ''' Shared by every 请求; 添加操作 overwrites the last record with the same 编号 and 操作 instead of
    ''' appending.
    ''' </summary>
    Public Shared 操作库 As New List(Of 操作记录)
    Public Class 请求
        '请求时机到了
        Event 可否执行(可以 As Boolean)
        Event 带数执行(可以 As Boolean, 数值 As Integer)
        Event 数据执行(可以 As Boolean, 数据 As String, 目标 As 模板.操作对象)
        Property 延时 As Integer = 100
        Property CZ As 操作记录 = New 操作记录
        Private Sub 添加操作(操作 As 操作记录)
            Dim 位置 = 操作库.FindLastIndex(Function(x) (x.编号 = 操作.编号) And (x.操作 = 操作.操作))
            If 位置 < 0 Then
                操作库.Add(操作)
            Else
                操作库(位置) = 操作
            End If
        End Sub
        Private Function 是否执行(操作 As 操作记录) As Boolean
            Try
                Dim 位置 = 操作库.FindLastIndex(Function(x) (x.编号 = 操作.编号) And (x.操作 = 操作.操作))
                Dim 时间 = 操作库(位置).时间
                ' Example with 延时 100: calls at 0 and 50 ms leave 时间 50 stored; the first wakes
                ' near 100, sees 50 below 100 and is suppressed; the second wakes near 150 and
                ' fires.
                If Unix.Ms(0) - 时间 >= 延时 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ' No matching record gives index -1, so the indexer throws and the request counts
                ' as ready.
                Return True
            End Try
        End Function
        Async Sub 执行() '记录操作，并执行
            Try
                ' Restamping first lets a later call replace this record and suppress this one.
                CZ.时间 = Unix.Ms(0)
                添加操作(CZ)
                Await Task.Delay(延时)
                Dim 触发 = 是否执行(CZ)
                If 触发 Then
                    RaiseEvent 可否执行(触发)
                    RaiseEvent 带数执行(触发, CZ.数值)
                    RaiseEvent 数据执行(触发, CZ.数据, CZ.目标)
                End If
            Catch ex As Exception
                Trace.WriteLine(ex)
            End Try
        End Sub
        ''' <summary>
        ''' This overload keeps the caller's 时间 and raises all three events even when 触发 is False,
        ''' so handlers must check the flag.
        ''' </summary>
        Async Sub 执行(操作 As 操作记录) '记录操作，并执行
            Try
                添加操作(操作)
                Await Task.Delay(延时)
                Dim 触发 = 是否执行(操作)
                RaiseEvent 可否执行(触发)
                RaiseEvent 带数执行(触发, 操作.数值)
                RaiseEvent 数据执行(触发, 操作.数据, 操作.目标)
            Catch ex As Exception
                Trace.WriteLine(ex)
            End Try
        End Sub
    End Class

#Region "可统筹的"
    ''' <summary>
    ''' 已生成DWB的，所有
    ''' </summary>
    Public Shared 单元库 As New List(Of DWB)
#End Region

    '取消多选
    Public Shared Sub 取消多选()
        单元库.ToList().ForEach(Sub(x)
                           ' The loop runs over a copy, so removing Nothing entries from 单元库 is
                           ' allowed; one unit's exception is swallowed and the rest continue.
                           Try
                               If IsNothing(x) Then
                                   单元库.Remove(x)
                               Else
                                   x.非选择态()
                               End If
                           Catch ex As Exception
                           End Try
                       End Sub)
        Trace.WriteLine("单元库的数量:" & 单元库.Count)
    End Sub

    Public Shared Sub 添加单元(D As DWB)
        ' Overwrites the last entry with the same D.M.编号, so re-adding replaces it.
        Dim 位置 = 单元库.FindLastIndex(Function(x) x.M.编号 = D.M.编号)
        If 位置 < 0 Then
            单元库.Add(D)
        Else
            单元库(位置) = D
        End If
    End Sub

End Class
