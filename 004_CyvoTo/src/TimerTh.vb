' Sleep waits sInt milliseconds once and then raises StopSleep. Run loops forever, raising OneTime
' every sInt milliseconds while IsRun is True, so it never returns and must run on its own thread.
Namespace CyvoTo
Public Class TimerTh
    Private sInt As Integer = 100
    Public Event StopSleep As StopSleepEventHandler
    Public Event OneTime As OneTimeEventHandler
    Public Sub New()

    End Sub
    Public Sub New(int As Integer)

    End Sub
    Public Sub Sleep()
        Threading.Thread.Sleep(sInt)
        RaiseEvent StopSleep(True)
    End Sub
    Private _isRun As Boolean = False
    Public Property IsRun() As Boolean
        Get
            Return _isRun
        End Get
        Set(ByVal value As Boolean)
            _isRun = value
        End Set
    End Property
    Public Sub Run()
        While True
            ' IsRun only gates the event; the loop keeps running after IsRun turns False.
            Threading.Thread.Sleep(sInt)
            If _isRun Then
                RaiseEvent OneTime(True)
            End If
        End While
    End Sub
    Delegate Sub StopSleepEventHandler(ByVal b As Boolean)
    Delegate Sub OneTimeEventHandler(ByVal b As Boolean)
End Class
End Namespace
