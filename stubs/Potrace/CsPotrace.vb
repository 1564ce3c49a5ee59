' Stand-in for the CsPotrace library (not on any registry): only the members CyvoTo calls. It traces
' dark regions into closed outlines of straight segments; alphamax, opttolerance and
' curveoptimizing are kept but no curves are fitted.
Imports System.Collections
Imports System.Globalization

Namespace CsPotrace
Public Class Potrace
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

    Public Shared turdsize As Integer = 2
    Public Shared alphamax As Double = 1.0
    Public Shared opttolerance As Double = 0.2
    Public Shared curveoptimizing As Boolean = True

    ''' <summary>True where the pixel is darker than threshold (0–255).</summary>
    Public Shared Function BitMapToBinary(bm As Bitmap, threshold As Integer) As Boolean(,)
        Return 描边.二值化(bm, threshold / 255)
    End Function

    ''' <summary>Black where the matrix is True (or where it is False when blackWhere is False).</summary>
    Public Shared Function BinaryToBitmap(matrix As Boolean(,), blackWhere As Boolean) As Bitmap
        Return 描边.成图(matrix, blackWhere)
    End Function

    ''' <summary>Adds one ArrayList per figure: the outline's Curve() first, then its holes.</summary>
    Public Shared Sub potrace_trace(matrix As Boolean(,), ListOfCurveArray As ArrayList)
        For Each 组 In 描边.分组(描边.描(matrix, turdsize, 0))
            Dim fig As New ArrayList
            For Each 圈 In 组
                fig.Add(曲线组(圈))
            Next
            ListOfCurveArray.Add(fig)
        Next
    End Sub

    Private Shared Function 曲线组(圈 As 轮廓) As Curve()
        Dim n = 圈.点.Count
        Return Enumerable.Range(0, n).Select(Function(i) New Curve With {.Kind = CurveKind.Line, .A = 圈.点(i), .B = 圈.点((i + 1) Mod n)}).ToArray
    End Function

    ''' <summary>An SVG document with one path per figure ("M … L … Z", holes as further subpaths).</summary>
    Public Shared Function Export2SVG(ListOfCurveArray As ArrayList, Width As Integer, Height As Integer) As String
        Dim c = CultureInfo.InvariantCulture
        Dim sb As New Text.StringBuilder
        sb.AppendLine("<svg xmlns=""http://www.w3.org/2000/svg"" width=""" & Width & """ height=""" & Height & """>")
        For Each fig As ArrayList In ListOfCurveArray
            Dim d As New List(Of String)
            For Each cs As Curve() In fig
                d.Add("M" & cs(0).A.X.ToString(c) & " " & cs(0).A.Y.ToString(c) & String.Concat(cs.Select(Function(k) " L" & k.B.X.ToString(c) & " " & k.B.Y.ToString(c))) & " Z")
            Next
            sb.AppendLine("<path d=""" & String.Join(" ", d) & """ fill=""black"" fill-rule=""evenodd""/>")
        Next
        sb.Append("</svg>")
        Return sb.ToString
    End Function
End Class
End Namespace
