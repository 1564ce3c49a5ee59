''' <summary>
''' A font of the font library (the JSON list the programs read from Font.Fenmetra): where its file lies.
''' </summary>
Public Class Ziti
    Public Property Path As String = ""
End Class
