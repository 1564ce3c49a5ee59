Imports CyvoTo

Namespace CyvoTo
Public Class Vector

    Public Property SPoint As New Mpoint(0, 0)

    Public Property Epoint As New Mpoint(0, 0)
    Sub New()
    End Sub

    ''' <summary>
    ''' Property initializers run first, so SPoint is (0,0) and Epoint becomes the offset of length
    ''' L at angle A, computed with Triangle.
    ''' </summary>
    Sub New(ByVal L As Double, ByVal A As Double)
        Dim myx As Double = Triangle.Cos(A) * L
        Dim myy As Double = Triangle.Sin(A) * L
        Epoint = New Mpoint((SPoint.X + myx), (SPoint.Y + myy))

    End Sub
    ''' <summary>
    ''' T = "A" uses Triangle.Cos/Sin; any other value uses Math.Cos/Sin, which take radians; the
    ''' offset is then added to s.
    ''' </summary>
    Public Shared Function NPoint(ByVal s As Mpoint, ByVal L As Double, ByVal A As Double, Optional ByVal T As String = "A") As Mpoint
        Dim myx, myy As Double
        Select Case T
            Case "A"
                myx = Triangle.Cos(A) * L
                myy = Triangle.Sin(A) * L
            Case Else
                myx = Math.Cos(A) * L
                myy = Math.Sin(A) * L
        End Select

        Return New Mpoint((s.X + myx), (s.Y + myy))

    End Function

End Class
End Namespace
