Namespace CyvoTo
Public Class Unix

    Public Shared Function bo(ByVal t As String) As Integer
        ' The epoch 1970-01-01 is read as UTC and converted to local clock time, so subtracting it
        ' from a parsed local time gives Unix seconds; t must be text that CDate accepts.
        Dim strt As DateTime = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1))
        Return CType((CDate(t) - strt).TotalSeconds, Integer)
    End Function

    ''' <summary>
    ''' Returns Unix seconds for the current moment shifted by t days, truncated by Int, e.g. t = 1
    ''' gives now plus 86400.
    ''' </summary>
    Public Shared Function bo(ByVal t As Integer) As Long
        Dim strt As DateTime = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1))
        Dim strt2 As DateTime = Now.AddDays(t)
        Return CLng(Int((strt2 - strt).TotalSeconds))
    End Function
    Public Shared Function Unix(ByVal t As Integer) As Long
        Return bo(t)
    End Function
    ''' <summary>
    ''' Works like the Integer overload of bo, but returns milliseconds.
    ''' </summary>
    Public Shared Function Ms(Optional ByVal t As Integer = 0) As Long
        Dim strt As DateTime = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1))
        Dim strt2 As DateTime = Now.AddDays(t)
        Return CLng(Int((strt2 - strt).TotalMilliseconds))
    End Function
    ''' <summary>
    ''' Adds timestamp seconds to 1970-01-01 with no time zone conversion, so 86400 gives 1970-01-02
    ''' 00:00:00.
    ''' </summary>
    Public Shared Function NewDate(ByVal timestamp As Integer) As Date
        Dim ss As New Date(1970, 1, 1, 0, 0, 0)
        Dim newTick As Long = ss.Ticks + CLng(timestamp) * TimeSpan.TicksPerSecond
        Dim newDate2 As New Date(newTick)
        Return newDate2
    End Function
    Public Shared Function NowToStr() As String
        Dim strt As String = Format(Now, "yyyyMMddhhmmss")
        Return strt
    End Function
    ''' <summary>
    ''' Treats the argument as milliseconds, so 86400000 becomes "1970-01-02 00:00:00".
    ''' </summary>
    Public Shared Function 毫秒转时间(ByVal timestamp_s As Long) As String
        Dim TimeStr As String = DateAdd("s", timestamp_s / 1000, "01/01/1970 00:00:00").ToString("yyyy-MM-dd HH:mm:ss")
        Return TimeStr
    End Function

End Class
End Namespace
