Partial Public Class DragBox

End Class
