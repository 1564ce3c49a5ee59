' Stand-in for the update server of update.exe (002_upDate); it is not the real server.
' Serves over HTTP on 127.0.0.1 the files of one folder at /<path> and, at /Upfile.txt, the update list built from them:
' a JSON array of {"Name":"/sub/file","Check":"<md5>"}, the form upDate.mJson.Ge reads.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json

Public Class UpdateServer
    Implements IDisposable
    Private ReadOnly Folder As String
    Private ReadOnly Listener As New HttpListener
    ''' <summary>Base address, ending in "/".</summary>
    Public ReadOnly Property Url As String

    Public Sub New(ByVal folder As String)
        Me.Folder = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar)
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Url = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        Listener.Prefixes.Add(Url)
        Listener.Start()
        Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Private Sub Serve()
        Do
            Dim c As HttpListenerContext
            Try
                c = Listener.GetContext()
            Catch ex As Exception ' listener closed
                Exit Do
            End Try
            Dim name As String = Uri.UnescapeDataString(c.Request.Url.AbsolutePath)
            Dim body As Byte() = Nothing
            If name = "/Upfile.txt" Then
                body = Encoding.UTF8.GetBytes(List())
            Else
                Dim f As String = Path.GetFullPath(Folder & name.Replace("/"c, Path.DirectorySeparatorChar))
                If f.StartsWith(Folder & Path.DirectorySeparatorChar) AndAlso File.Exists(f) Then body = File.ReadAllBytes(f)
            End If
            If body Is Nothing Then
                c.Response.StatusCode = 404
            Else
                c.Response.ContentLength64 = body.Length
                c.Response.OutputStream.Write(body, 0, body.Length)
            End If
            c.Response.Close()
        Loop
    End Sub

    Private Function List() As String
        Dim items As New List(Of Object)
        For Each f In Directory.GetFiles(Folder, "*", SearchOption.AllDirectories)
            Using md As MD5 = MD5.Create(), s As FileStream = File.OpenRead(f)
                items.Add(New With {.Name = f.Substring(Folder.Length).Replace(Path.DirectorySeparatorChar, "/"c),
                                    .Check = BitConverter.ToString(md.ComputeHash(s)).Replace("-", "").ToLower()})
            End Using
        Next
        Return JsonConvert.SerializeObject(items)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Close()
    End Sub
End Class
