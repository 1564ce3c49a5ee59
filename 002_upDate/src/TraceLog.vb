' Appends timestamped lines to a per-day log file under the application folder, each write on its
' own thread so callers never wait.
Imports System.Threading
Public Class TraceLog
    Public Property LogPath As String = AppDomain.CurrentDomain.BaseDirectory & "日志"
    Public Property LogFile As String = AppDomain.CurrentDomain.BaseDirectory & "日志\Trace.Log"
    Public Property LogStr As String = ""
    Private MyFord As Ford
    Public Sub New()
        MyFord = New Ford(LogPath)
        ' Replaces the default Trace.Log name, so each day writes to a file named by its date.
        LogFile = LogPath & "\" & Format(Now, "yyyyMMdd") & ".Log"
    End Sub
    Public Sub Run()
        Dim w As New WR
        w.FileName = LogFile
        w.FileValue = LogStr
        w.Append()
    End Sub
End Class
Public Class Tlog
    Public Shared Sub WriteLine(S As String)
        Dim t As New TraceLog
        t.LogStr = Now & vbTab & S

        ' With a new thread per line, lines logged close together may land in either order.
        Dim ot As New Thread(AddressOf t.Run)
        ot.Start()
    End Sub
    Public Shared Sub Msg(M As String, L As String)
        MsgBox(M)
        WriteLine(L)
    End Sub
    Public Shared Sub Msg(e As Exception, Optional msgFrom As String = "易字帖")
        MsgBox(e.Message & vbCrLf & "更多详情请查看日志文件", , msgFrom)
        WriteLine(e.ToString)
    End Sub
End Class
