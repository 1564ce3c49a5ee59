''' <summary>
''' Declares an empty class with no fields, events or methods of its own.
''' </summary>
Public Class 属性操作

End Class
