Imports RalnoLio
Imports Xunit

Public Class RalnoLioTests
    <Fact>
    Public Sub PathDige_Di_DrawsTheNamedGridAndNothingForAnUnknownName()
        Dim P As New PathDige With {.Bsize = New Windows.Size(100, 100), .Name = "田字格"}
        Assert.Equal("M0,50L100,50M50,0L50,100", P.Di())
        P.Name = "不存在的格"
        Assert.Equal("", P.Di())
    End Sub

    <Fact>
    Public Sub 计数器_CountsEachKeyFromOne()
        Dim C As New RalnoLio.计数器
        Assert.Equal(1, C.添加("a"))
        Assert.Equal(2, C.添加("a"))
        Assert.Equal(1, C.添加("b"))
    End Sub
End Class
