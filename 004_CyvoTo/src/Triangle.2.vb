Namespace CyvoTo
Public Class Triangle
    Public Property Side1 As Double
    Public Property Side2 As Double
    Public Property Side3 As Double
    Public Shared Function InAngle(A As Double, b As Double, C As Double) As Double
        Return Math.Acos(((b ^ 2) + (C ^ 2) - (A ^ 2)) / (2 * b * C))
    End Function
    Public Shared Function Sin(B As Double) As Double
        Return Math.Sin(B * Math.PI / 180)
    End Function
    Public Shared Function Cos(B As Double) As Double
        Return Math.Cos(B * Math.PI / 180)
    End Function
End Class
End Namespace
