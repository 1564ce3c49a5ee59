' Keeps a running count for each string key.
Imports CyvoTo

Public Class 计数器
    Public Class 列表
        Property Key As String = ""
        Property 数 As Integer = 0
    End Class
    Dim 计列 As New List(Of 列表)
    '计数从 1 开始
    Function 添加(标记 As String) As Integer
        ' Lookup is linear; a new key starts at 1, so adding "a" twice returns 1 then 2.
        Dim 目标 = 计列.Find(Function(x) x.Key = 标记)
        If 目标 IsNot Nothing Then
            目标.数 += 1
        Else
            目标 = New 列表 With {.Key = 标记, .数 = 1}
            计列.Add(目标)
        End If
        Return 目标.数
    End Function
End Class
