Imports CyvoTo

Namespace CyvoTo
Public Class Vector

    Public Property SPoint As New Mpoint(0, 0)

    Public Property Epoint As New Mpoint(0, 0)
    Sub New()
    End Sub

    Sub New(ByVal L As Double, ByVal A As Double)
        Dim myy As Double = Triangle.Cos(A) * L
        Dim myx As Double = Triangle.Sin(A) * L
        Epoint = New Mpoint((SPoint.X + myy), (SPoint.Y + myx))

    End Sub
    Public Shared Function NPoint(ByVal s As Mpoint, ByVal L As Double, ByVal A As Double, Optional ByVal T As String = "A") As Mpoint
        Dim myx, myy As Double
        Select Case T
            Case "A"
                myy = Triangle.Cos(A) * L
                myx = Triangle.Sin(A) * L
            Case Else
                myy = Math.Cos(A) * L
                myx = Math.Sin(A) * L
        End Select

        Return New Mpoint((s.X + myy), (s.Y + myx))

    End Function

End Class
End Namespace
