Namespace CyvoTo
''' <summary>
''' Trigonometry on degrees; each function converts through AtoR first.
''' </summary>
Partial Public Class Triangle
    ''' <summary>
    ''' 角度转弧度
    ''' </summary>
    ''' <param name="A">角度:度数</param>
    ''' <returns>弧度:Double</returns>
    Public Shared Function AtoR(ByVal A As Double) As Double
        ' For example, 180 gives π and 90 gives about 1.5708.
        Return Math.PI / 180 * A
    End Function
    ''' <summary>
    ''' 弧度转角度
    ''' </summary>
    ''' <param name="R">弧度</param>
    ''' <returns>度数:Double</returns>
    Public Shared Function RtoA(ByVal R As Double) As Double
        Return (R * 180) / Math.PI
    End Function
    ''' <summary>
    ''' Sin函数
    ''' </summary>
    ''' <param name="A">度数</param>
    ''' <returns>正弦值:Double</returns>
    Public Shared Function Sin(ByVal A As Double) As Double
        Return Math.Sin(AtoR(A))
    End Function
    ''' <summary>
    ''' Cos函数
    ''' </summary>
    ''' <param name="A">度数:Double</param>
    ''' <returns>余弦值:Double</returns>
    Public Shared Function Cos(ByVal A As Double) As Double
        Return Math.Cos(AtoR(A))
    End Function
    ''' <summary>
    ''' Tan函数
    ''' </summary>
    ''' <param name="A">度数:Double</param>
    ''' <returns>正切值:Double</returns>
    Public Shared Function Tan(ByVal A As Double) As Double
        ' Near 90 degrees this returns a very large finite value, not infinity, because π/2 has no
        ' exact double.
        Return Math.Tan(AtoR(A))
    End Function
End Class
End Namespace
