''' <summary>
''' Declares the class with an empty body: no fields, properties or handlers.
''' </summary>
Public Class 双滑块

End Class
