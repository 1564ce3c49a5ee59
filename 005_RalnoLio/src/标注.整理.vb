Partial Public Class 标注
    ''' <summary>
    ''' Keeps a text of the page as a tag, once: a text already among the tags is not added again.
    ''' </summary>
    Public Sub 整理(内容 As String)
        If Tag.Exists(Function(x) x.Content = 内容) Then Return
        追加(New Label With {.Content = 内容})
    End Sub
End Class
