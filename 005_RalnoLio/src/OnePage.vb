''' <summary>
''' The items of a PYBox text (letters or words) and the range of them on the page shown: S is the first
''' item's index and E the last's.
''' </summary>
Public Class OnePage
    Public Property Li As New List(Of String)
    Public Property S As Integer = 0
    Public Property E As Integer = 0
End Class
