' Stand-in for the mPotrace library (not on any registry): only the members CyvoTo and the parts call.
' It traces dark regions into closed outlines of straight segments; alphamax, opttolerance,
' curveoptimizing and the turn policy's curve fitting are not done.
Namespace mPotrace
Public Enum TurnPolicy
    Minority
    Majority
    Right
    Black
    White
    Left
End Enum

Public Enum CurveKind
    Line
    Bezier
End Enum

Public Class Curve
    Public Kind As CurveKind
    Public A As Windows.Point
    Public ControlPointA As Windows.Point
    Public ControlPointB As Windows.Point
    Public B As Windows.Point
End Class

Public Class Potrace
    Public Shared turdsize As Integer = 2
    Public Shared alphamax As Double = 1.0
    Public Shared opttolerance As Double = 0.2
    ''' <summary>Threshold 0–1: darker pixels are traced.</summary>
    Public Shared Treshold As Double = 0.5
    Public Shared curveoptimizing As Boolean = True
    Public Shared turnpolicy As TurnPolicy = TurnPolicy.Minority
    Private Shared 黑白 As Boolean(,)

    ''' <summary>Forgets the last binarised picture.</summary>
    Public Shared Sub Clear()
        黑白 = Nothing
    End Sub

    ''' <summary>Binarises bm; when 描线 is set, adds one list of line curves per closed border
    ''' (each outline followed by its holes).</summary>
    Public Shared Sub Potrace_Trace(bm As Bitmap, ListOfCurveArray As List(Of List(Of Curve)), 描线 As Boolean)
        黑白 = 描边.二值化(bm, Treshold)
        If Not 描线 Then Return
        For Each 组 In 描边.分组(描边.描(黑白, turdsize, turnpolicy))
            For Each 圈 In 组
                Dim n = 圈.点.Count
                ListOfCurveArray.Add(Enumerable.Range(0, n).Select(Function(i) New Curve With {.Kind = CurveKind.Line, .A = 圈.点(i), .B = 圈.点((i + 1) Mod n)}).ToList)
            Next
        Next
    End Sub

    ''' <summary>The last binarised picture, black on white (Nothing after Clear).</summary>
    Public Shared Function getBT() As Bitmap
        If 黑白 Is Nothing Then Return Nothing
        Return 描边.成图(黑白, True)
    End Function
End Class
End Namespace
