Imports System.Net
Imports System.ComponentModel
Namespace CyvoTo
Public Class 下载
    ''' <summary>
    ''' Raised for progress with the percentage 0-100 and once more with 1000 when the file is done,
    ''' so handlers tell completion apart by the value.
    ''' </summary>
    Public Event 已完成(文件 As String, 数据 As Double)
    Public Property 本地 As String = AppDomain.CurrentDomain.BaseDirectory
    Public Property 网络 As String = ""
    Dim myWebclient As New WebClient
    Sub New()
        AddHandler myWebclient.DownloadProgressChanged, AddressOf myWebclient_DownloadProgressChanged
        AddHandler myWebclient.DownloadFileCompleted, AddressOf myWebclient_DownloadFileCompleted
    End Sub
    Public Sub 开始()
        ' 本地 is the destination file path and 网络 the source URL; both must be set before this
        ' call.
        myWebclient.DownloadFileAsync(New Uri(网络), 本地)
    End Sub

    Private Sub myWebclient_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        Dim bfVal As Integer = e.ProgressPercentage
        RaiseEvent 已完成(本地, bfVal)
    End Sub
    Private Sub myWebclient_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        ' A failed or cancelled download raises nothing, so the 1000 signal never arrives.
        If e.Error IsNot Nothing OrElse e.Cancelled Then Return
        RaiseEvent 已完成(本地, 1000)
    End Sub
End Class

End Namespace
