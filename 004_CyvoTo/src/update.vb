Imports System.Net

Namespace CyvoTo
Public Class update
    Public Event ReVersion(ByVal b As Boolean)
    Dim WithEvents myWebclient As New WebClient
    Dim RunNums As Integer = 0
    Dim RunTimes As Boolean = False
    Dim FileNums As Integer = 0
    Dim MainFileName As String
    Dim SoftBuy As Boolean = False
    Dim NowBtnId As Integer = 0
    Dim SoftName As String = ""
    Dim Website As String = ""
    Dim SoftMain As String = ""
    Dim version As Integer = 0

    Dim SBarr As Array

    ''' <summary>
    ''' A non-empty sn gets a trailing slash so it forms a folder segment of the update URL; the
    ''' cache policy forces a fresh copy on every poll.
    ''' </summary>
    Sub New(ByVal wb As String, ByVal sm As String, ByVal sn As String, ByVal vr As Integer)
        myWebclient.CachePolicy = New System.Net.Cache.RequestCachePolicy(Net.Cache.RequestCacheLevel.NoCacheNoStore)
        Website = wb
        SoftMain = sm
        SoftName = sn
        version = vr

        If SoftName = "" Then
        Else
            SoftName = SoftName & "/"
        End If
    End Sub
    ''' <summary>
    ''' Never returns: after each attempt it sleeps 5000 ms, reads the text before the first "|" as
    ''' the published version and raises ReVersion(True) when it exceeds version, e.g. "12|..." with
    ''' version 10. A failed fetch or parse skips that round silently.
    ''' </summary>
    Public Sub GetNewVersion()
        Do
            Dim str As String
            str = "http://www.molusoft.example/softdown/" & SoftName & "update.html"
            Try
                Dim h As New GetHtml
                Dim txt As String = h.GetHTML(str, "utf-8")
                SBarr = Split(txt, "|")
                If CInt(SBarr(0)) > version Then
                    RaiseEvent ReVersion(True)
                Else
                    RaiseEvent ReVersion(False)
                End If
            Catch ex As Exception
            End Try
            Threading.Thread.Sleep(5000)
        Loop
    End Sub

End Class
End Namespace
