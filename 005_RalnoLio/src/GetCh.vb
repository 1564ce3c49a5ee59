' Fetches stroke data for each character of a text from a remote server and reports it through
' events, caching each character's result as a file under SplitLib and a whole-text style result
' under Style in the application folder. Every request is a list of form fields sent through
' HttpPost, whose ReGet callback turns the JSON reply into a Hanzi and raises ReCh. Ch and mn
' reset the shared counter id, and each callback increments it, so progress shows as n out of
' HanA's length and a final status appears once n reaches that length. Replies and cache reads can
' complete on worker threads started here, so event handlers may run off the caller's thread.
Imports System.IO
Imports System.Security.Cryptography
Imports CyvoTo
Imports Newtonsoft.Json

Public Class GetCh
    Public Event ReCh(ByVal zi As Hanzi)
    Public Event ReCA(ByVal CA As Card)
    Public Event ReSta(ByVal s As String)
    ''' <summary>
    ''' Progress counter shared by the completion callbacks; Interlocked.Increment keeps completions
    ''' that arrive at the same time from losing counts.
    ''' </summary>
    Private id As Integer = 0
    Private FordFn As New Ford
    Private _Cid As Integer = 1
    Private _Typ As String = "GetCh"
    Private _HanA As String = "爱情像个坟墓"
    Private _Card As New Card
    ''' <summary>
    ''' Server address, stored encrypted and decrypted from hexadecimal once per instance.
    ''' </summary>
    Private Server As String = New MyDes().decrypt("208b9cb93a04a3acff459787f20c171aefc697daa0c66a2a4a0602ab9fb7047cf9f8c4c36042aa3fbf53e71a7fb0ee68", MyDes.编码类型.十六进制)
    ''' <summary>
    ''' Sent as the Path field of character requests and as the style field of style requests; run
    ''' keeps looping while it stays above zero.
    ''' </summary>
    Public Property Cid() As Integer
        Get
            Return _Cid
        End Get
        Set(ByVal value As Integer)
            _Cid = value
        End Set
    End Property
    Public Property Typ() As String
        Get
            Return _Typ
        End Get
        Set(ByVal value As String)
            _Typ = value
        End Set
    End Property
    Public Property HanA() As String
        Get
            Return _HanA
        End Get
        Set(ByVal value As String)
            _HanA = value
        End Set
    End Property
    Public Property Card() As Card
        Get
            Return _Card
        End Get
        Set(ByVal value As Card)
            _Card = value
        End Set
    End Property
    Sub New()

    End Sub
    ''' <summary>
    ''' Blocks the calling thread, polling Cid and sending one request with an empty character each
    ''' time Cid differs from the last value seen, then waiting 2.5 seconds; it returns only when
    ''' Cid is zero or below. Because last starts at id, the first pass sends a request unless Cid
    ''' equals id.
    ''' </summary>
    Public Sub run()
        Dim last As Integer = id
        While Cid > 0
            If Cid <> last Then
                GetOne("")
                last = Cid
                Threading.Thread.Sleep(2500)
            End If
        End While
    End Sub

    ''' <summary>
    ''' Requests every character of HanA without looking at the file cache, one request thread per
    ''' character, spaced 3 seconds apart; post_ReGet handles each reply and also writes it to the
    ''' cache.
    ''' </summary>
    Public Sub Ch()
        id = 0
        For i As Integer = 1 To HanA.Length
            Dim Z As String = Mid(HanA, i, 1)
            RaiseEvent ReSta("正在对汉字<" & Z & ">进行笔画拆解")
            GetOne(Z)
            Threading.Thread.Sleep(3000)
        Next
    End Sub
    ''' <summary>
    ''' Cache-first variant of Ch: for each character it reads SplitLib\&lt;char&gt;.Han on a
    ''' background thread when the file exists, finishing in St_ReCh, and otherwise posts a request
    ''' whose reply goes through post_ReGet and is saved. Both paths advance the same counter. For a
    ''' four-character text with three cached, three reads and one request each increment id, and
    ''' the fourth increment raises the end message.
    ''' </summary>
    Public Sub mn()
        Try
            id = 0
            For i As Integer = 1 To HanA.Length
                Dim Z As String = Mid(HanA, i, 1)
                Dim stt As String = AppDomain.CurrentDomain.BaseDirectory & "SplitLib\" & Z & ".Han"
                If FordFn.blnFileExist(stt) = False Then
                    Threading.Thread.Sleep(500)
                    RaiseEvent ReSta("正在对汉字<" & Z & ">进行笔画拆解")
                    Dim post As New List(Of KeyValuePair(Of String, String))
                    post.Add(New KeyValuePair(Of String, String)("Action", "Hanzi"))
                    post.Add(New KeyValuePair(Of String, String)("Typ", Typ))
                    post.Add(New KeyValuePair(Of String, String)("char", Z))
                    post.Add(New KeyValuePair(Of String, String)("Path", Cid))
                    Dim ps As New HttpPost(Server, post)
                    AddHandler ps.ReGet, AddressOf post_ReGet
                    ps.Send()
                Else
                    Threading.Thread.Sleep(100)
                    RaiseEvent ReSta("正在对汉字<" & Z & ">进行笔画读取")
                    Dim st As New MyDes("", stt)
                    AddHandler st.ReCh, AddressOf St_ReCh
                    Dim tm As New Threading.Thread(AddressOf st.ReadCh)
                    tm.Start()
                End If
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Asks the server for only the first character of HanA and raises ReCh with the reply, without
    ''' touching the counter, the status or the cache; an empty HanA sends an empty char field.
    ''' </summary>
    Public Sub LiteCh()
        Try
            Dim Z As String = Mid(HanA, 1, 1)
            Dim post As New List(Of KeyValuePair(Of String, String))
            post.Add(New KeyValuePair(Of String, String)("Action", "Hanzi"))
            post.Add(New KeyValuePair(Of String, String)("Typ", Typ))
            post.Add(New KeyValuePair(Of String, String)("char", Z))
            post.Add(New KeyValuePair(Of String, String)("Path", Cid))
            Dim ps As New HttpPost(Server, post)
            AddHandler ps.ReGet, AddressOf Lite_ReGet
            ps.Send()
        Catch ex As Exception
            Tlog.Msg(ex, "易字帖")
        End Try

    End Sub
    Private Sub Lite_ReGet(ByVal str As String)
        Dim ch As Hanzi = JsonConvert.DeserializeObject(Of Hanzi)(str)
        RaiseEvent ReCh(ch)
    End Sub
    ''' <summary>
    ''' Same request for the character held in Card; Lite_ReCA copies the returned stroke path into
    ''' the card's 矢量 member and raises ReCA with the Card instance this class holds.
    ''' </summary>
    Public Sub LiteCA()
        Try
            Dim Z As String = Card.汉字
            Dim post As New List(Of KeyValuePair(Of String, String))
            post.Add(New KeyValuePair(Of String, String)("Action", "Hanzi"))
            post.Add(New KeyValuePair(Of String, String)("Typ", Typ))
            post.Add(New KeyValuePair(Of String, String)("char", Z))
            post.Add(New KeyValuePair(Of String, String)("Path", Cid))
            Dim ps As New HttpPost(Server, post)
            AddHandler ps.ReGet, AddressOf Lite_ReCA
            ps.Send()
        Catch ex As Exception
            Tlog.Msg(ex, "易字帖")
        End Try
    End Sub
    Private Sub Lite_ReCA(ByVal str As String)
        Dim ch As Hanzi = JsonConvert.DeserializeObject(Of Hanzi)(str)
        Card.矢量 = ch.Path
        RaiseEvent ReCA(Card)
    End Sub
    ''' <summary>
    ''' Completion of a cached read; it reports progress like post_ReGet but does not save, since
    ''' the data came from the file.
    ''' </summary>
    Private Sub St_ReCh(ByVal Ch As Hanzi)
        Dim n As Integer = Threading.Interlocked.Increment(id)
        RaiseEvent ReSta("汉字<" & Ch.Han & ">笔画读取完成，完成总进度：" & n & "/" & HanA.Length)
        RaiseEvent ReCh(Ch)
        If n >= HanA.Length Then
            RaiseEvent ReSta("笔画拆解全部结束")
        End If
    End Sub
    Private Sub GetOne(ByVal h As String)
        Try
            Dim post As New List(Of KeyValuePair(Of String, String))
            post.Add(New KeyValuePair(Of String, String)("Action", "Hanzi"))
            post.Add(New KeyValuePair(Of String, String)("Typ", Typ))
            post.Add(New KeyValuePair(Of String, String)("char", h))
            post.Add(New KeyValuePair(Of String, String)("Path", Cid))
            Dim ps As New HttpPost(Server, post)
            AddHandler ps.ReGet, AddressOf post_ReGet
            Dim ps_D As New Threading.Thread(AddressOf ps.Send)
            ps_D.Start()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The counter is incremented before parsing, so a reply that fails to deserialize still counts
    ''' toward progress, and only its raw text is traced.
    ''' </summary>
    Private Sub post_ReGet(ByVal str As String)
        Try
            Dim n As Integer = Threading.Interlocked.Increment(id)
            Dim ch As Hanzi = JsonConvert.DeserializeObject(Of Hanzi)(str)
            RaiseEvent ReSta("汉字<" & ch.Han & ">笔画拆解完成，完成总进度：" & n & "/" & HanA.Length)
            RaiseEvent ReCh(ch)
            saveCh(ch)
            If n >= HanA.Length Then
                RaiseEvent ReSta("笔画拆解全部结束")
            End If
        Catch ex As Exception
            Trace.WriteLine("Str=" & str)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the stroke path on its own thread to a file named after the reply's Han, which is the
    ''' same name mn checks before requesting.
    ''' </summary>
    Private Sub saveCh(ByVal ch As Hanzi)
        Dim stt As String = AppDomain.CurrentDomain.BaseDirectory & "SplitLib\" & ch.Han & ".Han"
        Dim st As New MyDes(ch.Path, stt)
        Dim tm As New Threading.Thread(AddressOf st.WriteStr)
        tm.Start()
    End Sub
    ''' <summary>
    ''' The style result is cached per whole text under a name made by MD5Y(HanA, 16). If that file
    ''' is missing, it requests the style with Typ, HanA and Cid; otherwise it starts a read whose
    ''' completion goes to Sst_ReCh.
    ''' </summary>
    Public Sub getTe()
        Dim _Md5 As New CyvoTo.Md5
        Dim Sta As String = AppDomain.CurrentDomain.BaseDirectory & "Style\" & _Md5.MD5Y(HanA, 16) & ".Sty"
        If FordFn.blnFileExist(Sta) = False Then
            GetSty(Typ, HanA, Cid)
        Else
            Dim st As New MyDes("", Sta)
            AddHandler st.ReCh, AddressOf Sst_ReCh
            Dim tm As New Threading.Thread(AddressOf st.ReadCh)
            tm.Start()
        End If
    End Sub
    Private Sub Sst_ReCh()

    End Sub
    ''' <summary>
    ''' Parameters map to form fields a to Typ, n to name and s to style; Te_ReGet stores the reply
    ''' text without parsing it.
    ''' </summary>
    Private Sub GetSty(ByVal a As String, ByVal n As String, ByVal s As String)
        Try
            Dim post As New List(Of KeyValuePair(Of String, String))
            post.Add(New KeyValuePair(Of String, String)("Action", "Style"))
            post.Add(New KeyValuePair(Of String, String)("Typ", a))
            post.Add(New KeyValuePair(Of String, String)("name", n))
            post.Add(New KeyValuePair(Of String, String)("style", s))
            Dim ps As New HttpPost(Server, post)
            AddHandler ps.ReGet, AddressOf Te_ReGet
            Dim ps_D As New Threading.Thread(AddressOf ps.Send)
            ps_D.Start()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub Te_ReGet(ByVal str As String)
        Try
            saveSty(str)
        Catch ex As Exception
            Trace.WriteLine("Str=" & str)
        End Try
    End Sub
    ''' <summary>
    ''' Recomputes the same name as getTe so the next call finds the file; if HanA changes between
    ''' request and reply, the result is saved under the new text's name.
    ''' </summary>
    Private Sub saveSty(ByVal s As String)
        Dim _Md5 As New CyvoTo.Md5
        Dim Sta As String = AppDomain.CurrentDomain.BaseDirectory & "Style\" & _Md5.MD5Y(HanA, 16) & ".Sty"
        Dim st As New MyDes(s, Sta)
        Dim tm As New Threading.Thread(AddressOf st.WriteStr)
        tm.Start()
    End Sub
End Class
