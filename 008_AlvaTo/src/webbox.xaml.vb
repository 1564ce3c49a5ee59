Partial Public Class WebBox

End Class
