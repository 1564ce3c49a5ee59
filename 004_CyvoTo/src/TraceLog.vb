' Carries one log line and writes it to a daily file. The constructor points LogFile at
' LogPath\yyyyMMdd.Log under the application's "日志" folder, replacing the Trace.Log default. Run
' passes LogFile and LogStr to a new WR and calls Append, so LogStr must be set before Run.
Imports CyvoTo

Namespace CyvoTo
Public Class TraceLog
    Private _LogPath As String = AppDomain.CurrentDomain.BaseDirectory & "日志"
    Private _LogFile As String = AppDomain.CurrentDomain.BaseDirectory & "日志\Trace.Log"
    Private _LogStr As String = ""
    Private MyFord As New Ford(_LogPath)
    Public Property LogPath As String
        Get
            Return _LogPath
        End Get
        Set(value As String)
            _LogPath = value
        End Set
    End Property
    Public Property LogFile As String
        Get
            Return _LogFile
        End Get
        Set(value As String)
            _LogFile = value
        End Set
    End Property
    Public Property LogStr As String
        Get
            Return _LogStr
        End Get
        Set(value As String)
            _LogStr = value
        End Set
    End Property
    Public Sub New()
        ' LogFile is fixed here, so changing LogPath after construction does not move the file.
        LogFile = LogPath & "\" & Format(Now, "yyyyMMdd") & ".Log"
    End Sub
    Public Sub Run()
        Dim MyWR As New WR
        With MyWR
            .FileName = LogFile
            .FileValue = LogStr
            .Append()
        End With
    End Sub
End Class
End Namespace
