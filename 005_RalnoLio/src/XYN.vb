''' <summary>
''' A count of cells across (Xnum) and down (Ynum).
''' </summary>
Public Class XYN
    Public Property Xnum As Integer
    Public Property Ynum As Integer
    Public Sub New(Xnum As Integer, Ynum As Integer)
        Me.Xnum = Xnum
        Me.Ynum = Ynum
    End Sub
End Class
