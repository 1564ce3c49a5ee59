Namespace CyvoTo
''' <summary>
''' The older name of HttpPost (Verify.cs): posts the form and raises ReGet with the reply.
''' </summary>
Public Class Chat
    Inherits HttpPost
    Public Sub New(url As String, 表单 As List(Of KeyValuePair(Of String, String)))
        MyBase.New(url, 表单)
    End Sub
    Public Sub sendMsg()
        Send()
    End Sub
End Class
End Namespace
