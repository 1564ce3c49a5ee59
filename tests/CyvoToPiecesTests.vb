Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports CyvoTo
Imports Xunit

Public Class CyvoToPiecesTests
    Private Shared Function 空闲端口() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    Private Shared Function 表单(ParamArray kv As String()) As List(Of KeyValuePair(Of String, String))
        Dim l As New List(Of KeyValuePair(Of String, String))
        For i = 0 To kv.Length - 1 Step 2
            l.Add(New KeyValuePair(Of String, String)(kv(i), kv(i + 1)))
        Next
        Return l
    End Function

    <Fact>
    Public Sub HttpPost_Send_PostsTheFormAndRaisesTheReply()
        Dim url = "http://127.0.0.1:" & 空闲端口() & "/"
        Using l As New HttpListener
            l.Prefixes.Add(url)
            l.Start()
            Dim 收到 As String = Nothing, 方法 As String = Nothing
            Dim 服务 = Threading.Tasks.Task.Run(Sub()
                                                  Dim c = l.GetContext()
                                                  方法 = c.Request.HttpMethod
                                                  Using r As New StreamReader(c.Request.InputStream)
                                                      收到 = Uri.UnescapeDataString(r.ReadToEnd().Replace("+", " "))
                                                  End Using
                                                  Dim b = System.Text.Encoding.UTF8.GetBytes("{""Han"":""永""}")
                                                  c.Response.OutputStream.Write(b, 0, b.Length)
                                                  c.Response.Close()
                                              End Sub)
            Dim p As New HttpPost(url, 表单("Action", "Hanzi", "char", "永", "Path", "1"))
            Dim 回复 As String = Nothing
            AddHandler p.ReGet, Sub(s) 回复 = s
            p.Send()
            Assert.True(服务.Wait(10000))
            Assert.Equal("POST", 方法)
            Assert.Equal("Action=Hanzi&char=永&Path=1", 收到)
            Assert.Equal("{""Han"":""永""}", 回复)
        End Using
    End Sub

    <Fact>
    Public Sub HttpPost_Send_RaisesNothingWhenNoServerAnswers()
        Dim p As New HttpPost("http://127.0.0.1:" & 空闲端口() & "/", 表单("Action", "Version"))
        Dim 次数 = 0
        AddHandler p.ReGet, Sub(s) 次数 += 1
        p.Send()
        Assert.Equal(0, 次数)
    End Sub

    <Fact>
    Public Sub SqlHelper_CreatesTheSchemaThenInsertsAndReadsZi()
        Dim 目录 = Path.Combine(Path.GetTempPath(), "rennovex-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(目录)
        Try
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Lib", "rennovex.sql"), Path.Combine(目录, "rennovex.sql"))
            Dim db As New SqlHelper(New DbClass With {.Type = 3, .DbName = "rennovex", .DbPath = 目录})
            Assert.True(File.Exists(Path.Combine(目录, "rennovex")))
            Assert.Equal(1, db.ExecuteNonLite("insert into Zi(Zi,Yin,Bu) values('好','hǎo|hào','女')", CommandType.Text))
            db.ExecuteNonLite("insert into Zi(Zi,Yin) values('穷','qióng')", CommandType.Text)
            Dim dt = db.ExecuteLite("select Yin,Bu,Gou from Zi where Zi='好'", CommandType.Text)
            Assert.Equal(1, dt.Rows.Count)
            Assert.Equal("hǎo|hào", dt.Rows(0).Item(0))
            Assert.Equal("女", dt.Rows(0)("Bu"))
            Assert.Equal("", dt.Rows(0)("Gou"))
            Assert.Equal(0, db.ExecuteLite("select Zi from Zi where Zi='无'", CommandType.Text).Rows.Count)
        Finally
            Microsoft.Data.Sqlite.SqliteConnection.ClearAllPools()
            Directory.Delete(目录, True)
        End Try
    End Sub

    <Fact>
    Public Sub 打印休眠_生成印刷_SavesEachPageAsTiffThenCloses()
        Dim P As New 打印休眠 With {.任务 = 打印休眠.任务类型.生成印刷, .总页 = 1, .翻页间隔 = 0, .保存间隔 = 0}
        Dim 步 As New List(Of 打印休眠.操作状态)
        AddHandler P.返回任务, Sub(页, d, r) 步.Add(r)
        P.运行()
        Assert.Equal("翻页,存TIFF,翻页,存TIFF,完成", String.Join(",", 步))
    End Sub

    <Fact>
    Public Sub 三次_贝塞尔点采集_CalledTwice_GivesOnlyThatCallsPoints()
        Dim 曲线 As New 贝塞尔.三次({New System.Windows.Point(0, 0), New System.Windows.Point(0, 10), New System.Windows.Point(10, 10), New System.Windows.Point(10, 0)})
        Dim 个数 As New List(Of Integer)
        AddHandler 曲线.返回点集, Sub(集) 个数.Add(集.Count)
        曲线.贝塞尔点采集()
        曲线.贝塞尔点采集()
        Assert.Equal(个数(0), 个数(1))
    End Sub

    <Fact>
    Public Sub 下载_OfAMissingFile_DoesNotReportItDone()
        Dim url = "http://127.0.0.1:" & 空闲端口() & "/"
        Using l As New HttpListener
            l.Prefixes.Add(url)
            l.Start()
            Dim 服务 = Threading.Tasks.Task.Run(Sub()
                                                  Dim c = l.GetContext()
                                                  c.Response.StatusCode = 404
                                                  c.Response.Close()
                                              End Sub)
            Dim d As New 下载 With {.网络 = url & "1.png", .本地 = Path.GetTempFileName()}
            Dim 完成 As New Threading.ManualResetEventSlim
            AddHandler d.已完成, Sub(f, n)
                                  If n = 1000 Then 完成.Set()
                              End Sub
            d.开始()
            Assert.True(服务.Wait(10000))
            Assert.False(完成.Wait(3000))
        End Using
    End Sub
End Class
