''' <summary>
''' Declares the TestBox class, which holds no code of its own.
''' </summary>
Public Class TestBox

End Class
