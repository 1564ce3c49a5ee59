Partial Public Class 文本框

End Class
