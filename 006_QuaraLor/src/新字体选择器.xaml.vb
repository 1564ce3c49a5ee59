Partial Public Class 新字体选择器

End Class
