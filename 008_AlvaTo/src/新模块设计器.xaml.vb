Partial Public Class 新模块设计器
End Class
