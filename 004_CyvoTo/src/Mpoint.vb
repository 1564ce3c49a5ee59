' Pimg carries a page image as an iTextSharp Image, a Bitmap or both, plus the integers id and Ni;
' sorting Pimg objects orders them by Ni alone. Mpoint is a plain X/Y pair of doubles.
Namespace CyvoTo
Public Class Pimg
    Implements IComparable
    Public Property id As Integer = -1
    Public Property Ni As Integer = -1
    Public Property img As iTextSharp.text.Image
    Public Property Btm As Bitmap

    Sub New(i As iTextSharp.text.Image)
        img = i
    End Sub
    Sub New(b As Bitmap)
        Btm = b
    End Sub
    Sub New(i As iTextSharp.text.Image, b As Bitmap)
        img = i
        Btm = b
    End Sub
    Sub New(i As Integer, w As Integer)
        id = i
        Ni = w
    End Sub

    ''' <summary>
    ''' Compares only Ni, e.g. Ni 3 against 5 gives a negative value, so List.Sort puts smaller Ni
    ''' first; a non-Pimg argument throws ArgumentException.
    ''' </summary>
    Private Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        If TypeOf obj Is Pimg Then
            Dim other As Pimg = TryCast(obj, Pimg)
            Return Ni.CompareTo(other.Ni)
        Else
            Throw New ArgumentException("Object to compare to is not a Person object")
        End If
    End Function
End Class
Public Class Mpoint
    Public Property X As Double = 0
    Public Property Y As Double = 0
    Sub New()
    End Sub
    Sub New(_x As Double, _y As Double)
        X = _x
        Y = _y
    End Sub

End Class
End Namespace
