''' <summary>
''' Pairs a Page with a Pid string and an Otime number.
''' </summary>
Public Class Spage
    Public Property Pid As String
    Public Property Otime As Int64
    Public Property Page As New Page
End Class
