Imports System.Net
Imports Newtonsoft.Json

'取更新清单，取不到时报空串
Public Class GetHtml
    Private ReadOnly Url As String
    Public Event ReServer(ByVal s As String)
    Public Sub New(ByVal u As String)
        Url = u
    End Sub
    Public Sub GetUt()
        Dim s As String = ""
        Try
            Using w As New WebClient With {.Encoding = Text.Encoding.UTF8}
                w.CachePolicy = New Cache.RequestCachePolicy(Cache.RequestCacheLevel.NoCacheNoStore)
                s = w.DownloadString(Url)
            End Using
        Catch ex As WebException
            Tlog.WriteLine(ex.ToString)
        End Try
        RaiseEvent ReServer(s)
    End Sub
End Class

'更新清单的一项：文件名（以 / 起头）与 MD5 校验值
Public Class MFLI
    Public Property Name As String = ""
    Public Property Check As String = ""
End Class

Public Class mJson
    '更新清单 JSON：[{"Name":"/sub/a.dll","Check":"<md5>"}, ...]
    Public Shared Function Ge(ByVal s As String) As List(Of MFLI)
        Try
            Return If(JsonConvert.DeserializeObject(Of List(Of MFLI))(s), New List(Of MFLI))
        Catch ex As JsonException
            Tlog.WriteLine(ex.ToString)
            Return New List(Of MFLI)
        End Try
    End Function
End Class
