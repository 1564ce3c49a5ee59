' Tests whether an array holds a given integer by parsing each element; any parse failure returns
' False, even if a later element would match.
Namespace CyvoTo

Public Class InArray
    Public Shared Function 数字(A As Array, B As Integer) As Boolean
        Try


            For i As Integer = 0 To UBound(A)
                If Integer.Parse(A(i)) = B Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
End Namespace
