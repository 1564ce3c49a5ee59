Namespace CyvoTo
Partial Public Class Triangle
    Public Property Side1 As Double
    Public Property Side2 As Double
    Public Property Side3 As Double
    Public Shared Function InAngle(A As Double, b As Double, C As Double) As Double
        Return Math.Acos(((b ^ 2) + (C ^ 2) - (A ^ 2)) / (2 * b * C))
    End Function
End Class
End Namespace
