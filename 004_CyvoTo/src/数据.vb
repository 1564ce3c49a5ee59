Namespace CyvoTo
''' <summary>
''' Shared data helpers: coordinates, character sets, numbers and text rules.
''' </summary>
Public Class 数据
    Public Class 坐标
        ''' <summary>A polar coordinate: 角度 in degrees (counter-clockwise, y up) and 距离 from the origin.</summary>
        Public Class 极
            Public Property 角度 As Double
            Public Property 距离 As Double
        End Class
        ''' <summary>The cartesian point of a polar coordinate (y up).</summary>
        Public Shared Function 直坐标(p As 极) As Windows.Point
            Return New Windows.Point(p.距离 * Triangle.Cos(p.角度), p.距离 * Triangle.Sin(p.角度))
        End Function
        ''' <summary>The polar coordinate of a point about the origin (y up).</summary>
        Public Shared Function 极坐标(p As Windows.Point) As 极
            Return New 极 With {.距离 = Math.Sqrt(p.X * p.X + p.Y * p.Y), .角度 = Triangle.RtoA(Math.Atan2(p.Y, p.X))}
        End Function
    End Class
End Class
End Namespace
