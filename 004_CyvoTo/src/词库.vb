Namespace CyvoTo
    Public Class 词库
        ''' <summary>A dictionary word and its explanation, as Dbconn.InsertCi stores them in Ci(Ci, shi).</summary>
        Public Class 词条
            Public Property ci As String = ""
            Public Property explanation As String = ""
        End Class
    End Class
End Namespace
