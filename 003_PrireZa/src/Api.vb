' Asks the server for a user id on a background thread and raises ReUid with the deserialized
' User.
Imports CyvoTo
Imports Newtonsoft.Json
Imports System.Threading

Public Class Api
    Public Event ReUid(ByVal U As User)

    Public Property Cid As String

    Public Sub GetUid()
        Dim P As New List(Of KeyValuePair(Of String, String))
        P.Add(New KeyValuePair(Of String, String)("Action", "userId"))

        P.Add(New KeyValuePair(Of String, String)("Cid", Cid))
        Dim post As New HttpPost(Com.Server, P)
        AddHandler post.ReGet, AddressOf post_ReGet
        Dim t As New Thread(New ThreadStart(AddressOf post.Send))
        t.Start()
    End Sub

    Private Sub post_ReGet(s As String)
        Dim u As User = JsonConvert.DeserializeObject(Of User)(s)
        ' A reply whose Succ is "False" sends the same request again, so ReUid fires only for
        ' other replies.
        If u.Succ = "False" Then
            Call GetUid()
        Else
            RaiseEvent ReUid(u)
        End If
    End Sub

End Class
