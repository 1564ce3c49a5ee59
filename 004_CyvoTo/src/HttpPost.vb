Imports System.Collections.Specialized
Imports System.Net
Imports System.Text

Namespace CyvoTo
    ''' <summary>
    ''' Posts to a server and raises ReGet with the reply body. Send and Post run on the calling
    ''' thread (the callers start them on threads of their own), so ReGet is raised on that thread.
    ''' A failed request is traced and raises nothing; errors in a ReGet handler reach the caller.
    ''' </summary>
    Public Class HttpPost
        Public Event ReGet(ByVal s As String)
        Public Property url As String = ""
        ''' <summary>Raw body sent by Post.</summary>
        Public Property Data As String = ""
        Private ReadOnly 表单 As New List(Of KeyValuePair(Of String, String))

        Public Sub New()
        End Sub

        Public Sub New(url As String, 表单 As List(Of KeyValuePair(Of String, String)))
            Me.url = url
            Me.表单 = 表单
        End Sub

        ''' <summary>Posts the fields as an url-encoded UTF-8 form.</summary>
        Public Sub Send()
            Dim nv As New NameValueCollection
            For Each p In 表单
                nv.Add(p.Key, p.Value)
            Next
            Dim r As String
            Try
                Using wc As New WebClient
                    r = Encoding.UTF8.GetString(wc.UploadValues(url, "POST", nv))
                End Using
            Catch ex As Exception
                Trace.WriteLine("HttpPost.Send " & url & ": " & ex.Message)
                Return
            End Try
            RaiseEvent ReGet(r)
        End Sub

        ''' <summary>Posts Data as the UTF-8 body.</summary>
        Public Sub Post()
            Dim r As String
            Try
                Using wc As New WebClient With {.Encoding = Encoding.UTF8}
                    r = wc.UploadString(url, "POST", Data)
                End Using
            Catch ex As Exception
                Trace.WriteLine("HttpPost.Post " & url & ": " & ex.Message)
                Return
            End Try
            RaiseEvent ReGet(r)
        End Sub
    End Class
End Namespace
