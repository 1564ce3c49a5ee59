''' <summary>
''' Holds two small helpers: a row/column pair that prints as "row,column" and gives its cell count,
''' and a page list that keeps one entry per 编号 and reports the highest 页码.
''' </summary>
Public Class 基础
    Public Class 行列
        ''' <summary>
        ''' X is the column and Y the row, so New(3, 2) gives 行 2 and 列 3, Tostring "2,3" and 总数 6.
        ''' </summary>
        Public Sub New(X, Y)
            行 = Y
            列 = X
        End Sub
        Public Property 行 As Integer = 1
        Public Property 列 As Integer = 1

        Public Function Tostring() As String
            Return 行 & "," & 列
        End Function
        Public Function 总数() As Integer
            Return 行 * 列
        End Function

    End Class

    Public Class 页码
        Property 页库 As New List(Of 页)
        Public Function 最大页(Y As 页) As Integer
            Dim r As Integer = 0
            Try
                ' An entry with the same 编号 is replaced in place, otherwise Y is appended, so this
                ' path never adds a duplicate 编号.
                Dim idx As Integer = 页库.FindIndex(Function(x) x.编号 = Y.编号)
                If idx >= 0 Then
                    页库(idx) = Y
                Else
                    页库.Add(Y)
                End If
                r = 页库.Max(Function(x) x.页码)
            Catch ex As Exception

            End Try
            Return r
        End Function
        Public Function 最大页() As Integer
            Dim r As Integer = 0
            Try
                ' Max throws on an empty list, and the catch then returns 0.
                r = 页库.Max(Function(x) x.页码)
            Catch ex As Exception

            End Try
            Return r
        End Function
    End Class

End Class
