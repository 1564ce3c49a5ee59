''' <summary>
''' Fetches a named style text, preferring a cached file in the Style folder keyed by a 16-character
''' MD5 of Name. getTe checks for that file: if it exists, it is read on a worker thread. Otherwise
''' the style is requested by HTTP POST to Para.Server on a worker thread, and the reply is saved
''' for next time. Either way the text arrives through the ReSty event, raised on a worker thread,
''' so UI handlers must marshal to their dispatcher. Typ, Name and Pid must be set before getTe is
''' called.
''' </summary>
Public Class GetStyle

    Public Sub New()

    End Sub

    Private FordFn As New CyvoTo.Ford

    Public Property Cid As Integer = 1
    Public Property Pid As String = ""
    Public Property Typ As String = ""
    Public Property Name As String = ""
    Public Event ReSta(s As String)
    Public Event ReSty(p As String)

    Public Sub getTe()
        Dim sPath = AppDomain.CurrentDomain.BaseDirectory & "Style\" & New CyvoTo.Md5().MD5Y(Name, 16) & ".Sty"
        If Not FordFn.blnFileExist(sPath) Then
            GetSty(Typ, Name, Pid)
        Else
            Dim tRead = New CyvoTo.MyDes("", sPath)
            AddHandler tRead.ReturnStr, AddressOf Sst_ReadSty
            Dim t = New Threading.Thread(AddressOf tRead.ReadSty)
            t.Start()
        End If
    End Sub

    Private Sub Sst_ReadSty(s As String)
        RaiseEvent ReSty(s)
    End Sub

    Private Sub GetSty(a As String, n As String, s As String)
        Try
            Dim args As New List(Of KeyValuePair(Of String, String))
            args.Add(New KeyValuePair(Of String, String)("Action", "Style"))
            args.Add(New KeyValuePair(Of String, String)("Typ", a))
            args.Add(New KeyValuePair(Of String, String)("name", n))
            ' Pid is sent under the key "style".
            args.Add(New KeyValuePair(Of String, String)("style", s))
            Dim tPost = New CyvoTo.HttpPost(Para.Server, args)
            AddHandler tPost.ReGet, AddressOf Te_ReGet
            Dim ty = New Threading.Thread(AddressOf tPost.Send)
            ty.Start()

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub Te_ReGet(str As String)
        Try
            RaiseEvent ReSty(str)
            saveSty(str)
        Catch ex As Exception
            CyvoTo.Tlog.WriteLine("GetStyle>>Te_ReGet>>" & ex.Message.ToString)
        End Try
    End Sub

    Private Sub saveSty(s As String)
        Dim sFile = AppDomain.CurrentDomain.BaseDirectory & "Style\" & New CyvoTo.Md5().MD5Y(Name, 16).ToUpper & ".Sty"
        Dim wStyle = New CyvoTo.MyDes(s, sFile)
        Dim tSave = New Threading.Thread(AddressOf wStyle.WriteStr)
        tSave.Start()
    End Sub
End Class
