''' <summary>
''' Six string properties, empty by default except Bu, which starts as one space.
''' </summary>
Public Class Zi
    Property bdd() As String = ""
    Property Yin() As String = ""
    Property Bu() As String = " "
    Property Gou() As String = ""
    Property Ju() As String = ""
    Property BiHua() As String = ""
End Class
