' Fetches a style string keyed by Name and hands it to subscribers through the ReSty event. getTe
' first looks for a cache file under the Style folder of the application base directory. If the
' file is found, MyDes.ReadSty runs on a new thread and its ReturnStr result is forwarded. If not,
' GetSty posts Action, Typ, name and style fields to Com.Server on a new thread. Te_ReGet raises
' the reply and then passes it to saveSty, which writes it to the same cache path.
Imports System.Threading
Imports CyvoTo
Imports System.Diagnostics

Public Class GetStyle

    Public Delegate Sub ReStaEventHandler(ByVal s As String)
    Public Event ReSta As ReStaEventHandler
    Public Delegate Sub ReStyEventHandler(ByVal p As String)
    Public Event ReSty As ReStyEventHandler
    Private FordFn As New Ford
    Property Cid() As Integer = 1
    Property Pid() As String = ""
    Property Typ() As String = ""
    Property Name() As String = ""

    Sub getTe()
        ' The cache file name comes from Name alone, so requests that differ only in Typ or Pid
        ' share one file.
        Dim f As String = AppDomain.CurrentDomain.BaseDirectory() & "Style\" & New Md5().MD5Y(Name, 16) & ".Sty"
        If FordFn.blnFileExist(f) = False Then
            GetSty(Typ, Name, Pid)
            Exit Sub
        End If
        Dim Dy As New MyDes("", f)
        ' The handler is attached before the thread starts, so a fast read cannot finish with
        ' nobody listening.
        AddHandler Dy.ReturnStr, AddressOf Sst_ReadSty
        Dim thr3 As New Thread(AddressOf Dy.ReadSty)
        thr3.Start()
    End Sub

    Private Sub Sst_ReadSty(s As String)
        RaiseEvent ReSty(s)
    End Sub

    Private Sub GetSty(a As String, n As String, s As String)
        Dim m As New System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, String))
        m.Add(New System.Collections.Generic.KeyValuePair(Of String, String)("Action", "Style"))
        m.Add(New System.Collections.Generic.KeyValuePair(Of String, String)("Typ", a))
        m.Add(New System.Collections.Generic.KeyValuePair(Of String, String)("name", n))
        m.Add(New System.Collections.Generic.KeyValuePair(Of String, String)("style", s))
        Dim h As New HttpPost(Com.Server, m)
        AddHandler h.ReGet, AddressOf Te_ReGet
        Dim thr3 As New Thread(AddressOf h.Send)
        thr3.Start()
    End Sub

    Private Sub Te_ReGet(str As String)
        Try
            RaiseEvent ReSty(str)
            ' Subscribers get the reply before it is cached; if a ReSty handler throws, saveSty is
            ' skipped and only the string is traced.
            saveSty(str)
        Catch ex As Exception
            Trace.WriteLine("Str=" & str)
        End Try
    End Sub

    Private Sub saveSty(s As String)
        ' This must build the same path as getTe so the next call finds the cache.
        Dim f As String = AppDomain.CurrentDomain.BaseDirectory() & "Style\" & New Md5().MD5Y(Name, 16) & ".Sty"
        Dim Dy As New MyDes(s, f)
        Dim thr3 As New Thread(AddressOf Dy.WriteStr)
        thr3.Start()
    End Sub

End Class
