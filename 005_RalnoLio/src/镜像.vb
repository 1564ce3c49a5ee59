''' <summary>
''' Holds horizontal and vertical mirror flags; ToString joins them as, for example, "True,False".
''' </summary>
Public Class 镜像
    Public Property 水平 As Boolean = False
    Public Property 垂直 As Boolean = False
    Public Sub New(ByVal X As Boolean, ByVal Y As Boolean)
        水平 = X
        垂直 = Y
    End Sub
    Public Overrides Function ToString() As String
        Return 水平.ToString & "," & 垂直.ToString
    End Function
End Class
