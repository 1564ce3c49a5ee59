''' <summary>
''' Holds a numbering record whose 页码 is derived as 起始 plus 页数; the defaults give 0 + 1 = 1.
''' </summary>
Public Class 页

    Property 编号 As Long = 0
    Property 起始 As Integer = 0
    Property 页数 As Integer = 1
    ReadOnly Property 页码 As Integer
        Get
            Return 起始 + 页数
        End Get
    End Property

End Class
