Namespace CyvoTo
''' <summary>
''' Fetches a web page as text.
''' </summary>
Public Class GetHtml
    ''' <summary>The body of url, decoded with the named encoding (e.g. "utf-8").</summary>
    Public Function GetHTML(url As String, 编码 As String) As String
        Using c As New Net.WebClient
            c.Encoding = System.Text.Encoding.GetEncoding(编码)
            Return c.DownloadString(url)
        End Using
    End Function
End Class
End Namespace
