Imports Xunit

''' <summary>008 AlvaTo: the grid-cell path strings of Dige (no WPF type is reached).</summary>
Public Class AlvaToTests
    <Fact>
    Public Sub 田字格是两条中线()
        Dim D As New AlvaTo.Dige(New System.Windows.Size(100, 100)) With {.Type = "T"}
        Assert.Equal("M0,50L100,50M50,0L50,100", D.Di())
    End Sub

    <Fact>
    Public Sub 米字格的对角虚线从角开始并交替落笔提笔()
        Dim D As New AlvaTo.Dige(New System.Windows.Size(12, 12)) With {.Type = "M"}
        Dim P = D.Di()
        Assert.StartsWith("M0,0L", P)
        Assert.EndsWith("M0,6L12,6M6,0L6,12", P)
        Assert.Contains("M0,12L", P)
    End Sub

    <Fact>
    Public Sub 未知格型没有路径()
        Assert.Equal("", New AlvaTo.Dige With {.Type = "Q"}.Di())
    End Sub
End Class
