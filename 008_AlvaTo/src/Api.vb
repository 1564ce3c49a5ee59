Imports CyvoTo
Imports System.Data.OleDb
Imports QuaraLor
Imports Newtonsoft.Json
''' <summary>
''' Api sends each request on its own background thread through HttpPost, and reports results only
''' through events. ReUid and ReLock handlers therefore run on that worker thread, not on the
''' caller's thread. Cid must be set before GetUid, Online or GetLock is called.
''' </summary>
Public Class Api
    ''' <summary>
    ''' 填充授权
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ReUid(ByVal U As User)
    ''' <summary>
    ''' 返回结果
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ReStr(ByVal s As String)
    ''' <summary>
    ''' 授权状态
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ReLock(ByVal R As Boolean)
    Public Property Cid As String
    Public Property Start As Long = 0
    Public Property Test As String = ""
    Public Property SY As String = "0"
    ''' <summary>
    ''' SerUrl returns the fixed agent endpoint when the Sid setting under Base converts to 1. For
    ''' any other value it returns Para.Server.
    ''' </summary>
    Private Function SerUrl() As String
        Dim I As Integer = 替换.转数字(Setting.Read("Base", "Sid", ""))
        Dim Str As String = Para.Server
        If I = 1 Then
            Str = "https://agent.example/api.ashx"
        Else
            Str = Str
        End If
        Return Str
    End Function
    ''' <summary>
    ''' Posts the UID221028 action with Cid, SY, Test and a millisecond timestamp, then returns at
    ''' once. The reply arrives later in post_ReGet. An exception while building or starting the
    ''' request is only traced, so no event is raised.
    ''' </summary>
    Public Sub GetUid()
        Try
            Dim MlT As New List(Of KeyValuePair(Of String, String))
            MlT.Add(New KeyValuePair(Of String, String)("Action", "UID221028"))
            MlT.Add(New KeyValuePair(Of String, String)("Cid", Cid))
            MlT.Add(New KeyValuePair(Of String, String)("S", SY))
            MlT.Add(New KeyValuePair(Of String, String)("T", Test))
            MlT.Add(New KeyValuePair(Of String, String)("Tmp", Unix.Ms))
            Trace.WriteLine(JsonConvert.SerializeObject(MlT))
            Dim Mp As New HttpPost(Para.Server, MlT)
            AddHandler Mp.ReGet, AddressOf post_ReGet
            Dim Rth As New Threading.Thread(AddressOf Mp.Send)
            Rth.Start()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub
    Public Sub Online()
        Try
            Dim MlT As New List(Of KeyValuePair(Of String, String))
            MlT.Add(New KeyValuePair(Of String, String)("Action", "Online"))
            MlT.Add(New KeyValuePair(Of String, String)("Cid", Cid))
            ' Start is a Long, so it is converted to its decimal text before it is sent.
            MlT.Add(New KeyValuePair(Of String, String)("S", Start))
            Dim Mp As New HttpPost(Para.Server, MlT)
            AddHandler Mp.ReGet, AddressOf Online_ReGet
            Dim Rth As New Threading.Thread(AddressOf Mp.Send)
            Rth.Start()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub Online_ReGet(r As String)
        Trace.WriteLine(r)
    End Sub

    ''' <summary>
    ''' When Cid is empty this returns without raising ReLock, so a listener waiting for a lock
    ''' state hears nothing.
    ''' </summary>
    Public Sub GetLock()
        If Cid = "" Then
            Exit Sub
        End If
        Try
            Dim MlT As New List(Of KeyValuePair(Of String, String))
            MlT.Add(New KeyValuePair(Of String, String)("Action", "Lock"))
            MlT.Add(New KeyValuePair(Of String, String)("Lid", Cid))
            MlT.Add(New KeyValuePair(Of String, String)("Tmp", Unix.Ms))
            Dim Mp As New HttpPost(Para.Server, MlT)
            AddHandler Mp.ReGet, AddressOf post_ReLock
            Dim Rth As New Threading.Thread(AddressOf Mp.Send)
            Rth.Start()
        Catch ex As Exception
            ' A failure before the thread starts is reported as unlocked, the same as a rejected
            ' reply.
            RaiseEvent ReLock(False)
        End Try

    End Sub
    ''' <summary>
    ''' The reply should be an integer, which is compared with Unix.Unix(0). For example, a reply of
    ''' 100 against a current value of 200 raises ReLock(False), and a reply of 300 raises
    ''' ReLock(True). Non-numeric or out-of-range text falls into the catch and also raises False.
    ''' </summary>
    Private Sub post_ReLock(ByVal s As String)
        Try
            Dim i As Integer = Int(s)
            Dim p1 As Integer = Unix.Unix(0)
            If i < p1 Then
                RaiseEvent ReLock(False)
            Else
                RaiseEvent ReLock(True)
            End If
        Catch ex As Exception
            RaiseEvent ReLock(False)
        End Try
    End Sub

    ''' <summary>
    ''' The reply is decrypted with MyDes using argument 0 and then deserialized into a User. ReUid
    ''' is raised unless Succ is exactly the text "False". Decryption or JSON failures are written
    ''' to Tlog, and no event is raised.
    ''' </summary>
    Private Sub post_ReGet(ByVal r As String)
        Try
            r = New MyDes().decrypt(r, 0)
            Trace.WriteLine(r)
            Dim tx As User = JsonConvert.DeserializeObject(Of User)(r)
            If tx.Succ <> "False" Then
                RaiseEvent ReUid(tx)
            End If

        Catch ex As Exception
            Tlog.WriteLine("网络故障:" & ex.ToString)
        End Try
    End Sub

End Class
