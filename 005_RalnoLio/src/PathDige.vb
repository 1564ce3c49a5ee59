' Returns a path string for the grid named in Name by dispatching to a matching builder; Bsize
' holds the size, set by the sized constructor, while the parameterless constructor hooks Np's ReP
' event to an empty handler.
Imports CyvoTo

Partial Public Class PathDige
    Public Property Bsize As New System.Windows.Size(100, 100) '默认大小
    Public Property Name As String = "黄金格"
    Private Np As New SvgPath
    Public Sub New()
        AddHandler Np.ReP, AddressOf Np_ReP
    End Sub
    Private Sub Np_ReP(p As String)

    End Sub
    Public Sub New(B As System.Windows.Size)
        Bsize = B
    End Sub
    Public Function Di() As String
        ' Two names share BulidMi; the two grid names without a builder and any unknown name
        ' return an empty string.
        Select Case Name
            Case "黄金格"
                Return BulidHuang()
            Case "八卦格"
                Return BulidBagua()
            Case "回字格"
                Return BulidHui()
            Case "米字格", "米格"
                Return BulidMi()
            Case "田字格"
                Return BulidTian()
            Case "方格"
                Return ""
            Case "线格"
                Return ""
            Case Else
                Return ""
        End Select
    End Function
End Class
