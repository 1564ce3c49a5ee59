Imports CyvoTo
Imports MoluControls
Imports RalnoLio
Imports QuaraLor
Imports Newtonsoft.Json.Linq

Public Class Proxy
    '中转程序
    Property File As String = AppDomain.CurrentDomain.BaseDirectory & "support.dll"
    '开始函数
    Sub Id()
        ' A missing file ends the flow at once with the same fallback code used for later
        ' failures, so subscribers get one event either way.
        If Find() = False Then
            RaiseEvent ReProXY("molu")
            Exit Sub
        End If
        Dim d As New MyDes
        ' The handler is attached before ReadStr so that a ReturnStr raised during that call is
        ' not missed.
        AddHandler d.ReturnStr, AddressOf D_ReturnStr
        d.TheKey = "YOUR_DES_KEY"
        d.Fname = File
        d.ReadStr()
    End Sub
    Function Find() As Boolean
        If New Ford().blnFileExist(File) Then Return True Else Return False
    End Function
    Event ReProXY(s As String)
    '反馈
    Private Sub D_ReturnStr(s As String)
        ' Text that fails to deserialize as Data raises the fallback code and is never posted.
        Try
            Dim a = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Data)(s)
            Dim c = a.Con
            Dim p As New HttpPost
            p.url = "https://api.copybook.example/Handler.ashx"
            ' The original text is sent as received, not a re-serialized object.
            p.Data = s
            AddHandler p.ReGet, AddressOf P_ReGet
            p.Post()
        Catch ex As Exception
            RaiseEvent ReProXY("molu")
        End Try

    End Sub
    Private Sub P_ReGet(s As String)
        ' The server's reply goes straight to ReProXY subscribers.
        RaiseEvent ReProXY(s)
    End Sub
End Class
