''' <summary>
''' Declares the class with no members of its own, so it adds no behavior here.
''' </summary>
Public Class UserControl1

End Class
