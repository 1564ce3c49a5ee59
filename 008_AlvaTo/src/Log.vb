''' <summary>
''' Appends a timestamped, tab-separated message through TraceLog on a new thread for each call.
''' </summary>
Public Class Log

    Public Shared Sub write(ByVal s As String)
        Dim L As New CyvoTo.TraceLog
        L.LogStr = Now & vbTab & s
        Dim t As New Threading.Thread(AddressOf L.Run)
        t.Start()
    End Sub

End Class
