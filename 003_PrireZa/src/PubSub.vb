' Timestamps a message and writes it through TraceLog on a pool thread.
Imports CyvoTo

Module PubSub
    Public Sub Wlog(s As String)
        Dim t = New TraceLog With {.LogStr = Now() & vbTab & s}
        Threading.ThreadPool.QueueUserWorkItem(Sub() t.Run())
    End Sub
End Module
