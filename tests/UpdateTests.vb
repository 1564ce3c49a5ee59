Imports System.IO
Imports System.Threading
Imports Stubs
Imports Xunit

' The update job of update.exe (002_upDate), run as MainWindow runs it, against the stand-in update server.
Public Class UpdateTests
    Implements IDisposable
    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "UpdateTests_" & Guid.NewGuid().ToString("N"))

    ' Starts a run on a thread of its own, as MainWindow does; returns the ReAct value, or Nothing if none came.
    Private Shared Function RunUp(up As upDate.UpDate, start As ThreadStart) As String
        Dim done As New ManualResetEventSlim
        Dim act As String = Nothing
        AddHandler up.ReAct, Sub(a)
                                 act = a
                                 done.Set()
                             End Sub
        Call New Thread(start).Start()
        done.Wait(30000)
        Return act
    End Function

    ' The path UpDate writes a listed name to.
    Private Shared Function OnDisk(target As String, name As String) As String
        Return target & "\" & name.Replace("/", "\")
    End Function

    <Fact>
    Public Sub DownloadsTheChangedFilesOfTheListAndSaysOver()
        Dim served = Path.Combine(Root, "served")
        Directory.CreateDirectory(Path.Combine(served, "sub"))
        File.WriteAllText(Path.Combine(served, "a.txt"), "一")
        File.WriteAllText(Path.Combine(served, "sub", "b.txt"), "二")
        File.WriteAllText(Path.Combine(served, "c.txt"), "三")
        Dim target = Path.Combine(Root, "app") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(target)
        File.WriteAllText(OnDisk(target, "/c.txt"), "三") ' already up to date
        Using server As New UpdateServer(served)
            Dim up As New upDate.UpDate With {.SoftMain = "易字帖.exe", .Website = server.Url.TrimEnd("/"c), .BulidPath = target}
            Dim g As New upDate.GetHtml(server.Url & "Upfile.txt")
            AddHandler g.ReServer, Sub(s)
                                       up.Files = upDate.Ford.DownF(upDate.mJson.Ge(s), target)
                                       up.Run()
                                   End Sub
            Assert.Equal("Over", RunUp(up, AddressOf g.GetUt))
            Assert.Equal({"/a.txt", "/sub/b.txt"}, up.Files.OrderBy(Function(f) f))
        End Using
        Assert.Equal("一", File.ReadAllText(OnDisk(target, "/a.txt")))
        Assert.Equal("二", File.ReadAllText(OnDisk(target, "/sub/b.txt")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
    End Sub
End Class
