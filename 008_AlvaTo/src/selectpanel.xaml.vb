''' <summary>
''' Declares the panel's class with no members of its own.
''' </summary>
Public Class SelectPanel
End Class
