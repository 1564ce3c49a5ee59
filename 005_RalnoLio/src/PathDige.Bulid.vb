' Builds path-markup strings for square guide grids sized by Bsize.Width; the height is never
' read. The strings use M/L for absolute move and line, m/l for relative ones, and z to close.
' Each builder joins coordinates scaled from the width. Dashed strokes come from Xu, which breaks
' a segment into alternating line and move commands. Huangjin returns its solid and dashed parts
' separately in an XArr, while the other builders return one string.
Imports CyvoTo.Mpoint
Imports CyvoTo.Vector

Partial Public Class PathDige
    Private Function BulidTian()
        ' Draws the two centre lines of the square; for a width of 100 this gives
        ' M0,50L100,50M50,0L50,100.
        Dim D0 As Double = Bsize.Width
        Dim D1 As Double
        D1 = D0 / 4
        Dim bStr As String = ""
        bStr += "M0," & D0 / 2 & "L" & D0 & "," & D0 / 2
        bStr += "M" & D0 / 2 & ",0L" & D0 / 2 & "," & D0
        Return bStr
    End Function

    ''' <summary>
    ''' Same centre cross as BulidTian, plus both diagonals drawn dashed by Xu in steps of 3.
    ''' </summary>
    Private Function BulidMi()
        Dim D0 As Double = Bsize.Width
        Dim D1 As Double
        D1 = D0 / 4
        Dim bStr As String = ""
        bStr += Xu(New CyvoTo.Mpoint(0, 0), New CyvoTo.Mpoint(D0, D0), 3)
        bStr += Xu(New CyvoTo.Mpoint(0, D0), New CyvoTo.Mpoint(D0, 0), 3)
        bStr += "M0," & D0 / 2 & "L" & D0 & "," & D0 / 2
        bStr += "M" & D0 / 2 & ",0L" & D0 / 2 & "," & D0
        Return bStr
    End Function

    Private Function BulidHui()
        Dim D0 As Double = Bsize.Width
        Dim D1 As Double
        D1 = D0 / 4
        Dim bStr As String = ""
        bStr += Xu(New CyvoTo.Mpoint(0, 0), New CyvoTo.Mpoint(D0, D0), 3)
        bStr += Xu(New CyvoTo.Mpoint(0, D0), New CyvoTo.Mpoint(D0, 0), 3)
        bStr += "M0," & D0 / 2 & "L" & D0 & "," & D0 / 2
        bStr += "M" & D0 / 2 & ",0L" & D0 / 2 & "," & D0
        ' Dashed inner square whose corners lie at a quarter and three quarters of the width, e.g.
        ' 25 to 75 for a width of 100.
        bStr += Xu(New CyvoTo.Mpoint(D0 / 4, D0 / 4), New CyvoTo.Mpoint(D0 / 4 * 3, D0 / 4), 3)
        bStr += Xu(New CyvoTo.Mpoint(D0 / 4, D0 / 4 * 3), New CyvoTo.Mpoint(D0 / 4 * 3, D0 / 4 * 3), 3)
        bStr += Xu(New CyvoTo.Mpoint(D0 / 4, D0 / 4), New CyvoTo.Mpoint(D0 / 4, D0 / 4 * 3), 3)
        bStr += Xu(New CyvoTo.Mpoint(D0 / 4 * 3, D0 / 4), New CyvoTo.Mpoint(D0 / 4 * 3, D0 / 4 * 3), 3)
        Return bStr
    End Function

    Private Function BulidBagua()
        ' Works in tenths of the width; the outer frame spans D10 to 9*D10.
        Dim D10 As Double = Bsize.Width / 10
        ' Four L-shaped corner marks with arms D10 long, in the order top-left, top-right,
        ' bottom-right, bottom-left; the relative moves skip the 6*D10 between marks.
        Dim bStr As String = "M" & D10 & "," & D10 * 2 & "l0," & -1 * D10 & _
            "l" & D10 & ",0m" & D10 * 6 & _
            "," & 0 & "l" & D10 & ",0l0," & D10 & _
            "m0," & D10 * 6 & _
            "l0," & D10 & "l" & -1 * D10 & ",0m" & -6 * D10 & _
            "," & 0 & "l" & -1 * D10 & ",0l0," & -1 * D10
        ' Octagon inscribed in the frame with each corner cut by 2*D10; for width 100 its vertices
        ' run (30,10),(70,10),(90,30),(90,70),(70,90),(30,90),(10,70),(10,30).
        bStr += "M" & D10 * 3 & "," & D10 & "l" & D10 * 4 & ",0" & _
            "l" & D10 * 2 & "," & D10 * 2 & "l0," & D10 * 4 & _
            "l" & D10 * -2 & "," & D10 * 2 & "l" & -4 * D10 & ",0" & _
            "l" & -2 * D10 & "," & -2 * D10 & "l0," & -4 * D10 & _
            "z"
        ' Dashed lines at 3, 5 and 7 tenths, horizontal then vertical, each spanning the frame.
        bStr += Xu(New CyvoTo.Mpoint(D10, D10 * 3), New CyvoTo.Mpoint(9 * D10, 3 * D10), 3)
        bStr += Xu(New CyvoTo.Mpoint(D10, 7 * D10), New CyvoTo.Mpoint(9 * D10, 7 * D10), 3)
        bStr += Xu(New CyvoTo.Mpoint(D10, 5 * D10), New CyvoTo.Mpoint(9 * D10, 5 * D10), 3)
        bStr += Xu(New CyvoTo.Mpoint(3 * D10, D10), New CyvoTo.Mpoint(3 * D10, 9 * D10), 3)
        bStr += Xu(New CyvoTo.Mpoint(7 * D10, D10), New CyvoTo.Mpoint(7 * D10, 9 * D10), 3)
        bStr += Xu(New CyvoTo.Mpoint(5 * D10, D10), New CyvoTo.Mpoint(5 * D10, 9 * D10), 3)
        ' Solid central square from 3*D10 to 7*D10.
        bStr += "M" & 3 * D10 & "," & 3 * D10 & "l" & D10 * 4 & ",0" & "l0," & D10 * 4 & "l" & -4 * D10 & ",0z"
        Return bStr
    End Function

    ''' <summary>
    ''' Works in twelfths of the width. The corner marks and two axes go to Shi, and the rectangle,
    ''' band and linking segments go to Xu. The other XArr members keep their defaults.
    ''' </summary>
    Private Function Huangjin() As XArr
        Dim xa As New XArr
        Dim D0 As Double = Bsize.Width
        Dim D12 As Double
        D12 = D0 / 12

        Dim D2 As Double = D12 * 2
        Dim D10 As Double = D12 * 10

        CyvoTo.Triangle.Tan(3)

        Dim D3 As Double = 4 * D12

        ' p1 and p2 sit at x = 2 and 10 twelfths with opposite vertical offsets of Tan(3)*4*D12,
        ' so the line between them passes through the centre of the square.
        Dim p1 As New CyvoTo.Mpoint(D12 * 2, D0 / 2 + CyvoTo.Triangle.Tan(3) * 4 * D12)
        Dim p2 As New CyvoTo.Mpoint(D12 * 10, D0 / 2 + CyvoTo.Triangle.Tan(3) * -4 * D12)

        ' Corner marks of the square from 2 to 10 twelfths; D0 - D12*6 is the 6-twelfth gap
        ' between marks.
        xa.Shi = "M" & D12 * 2 & "," & D12 * 3 & _
            "l0," & -1 * D12 & "l" & D12 & ",0m" & D0 - D12 * 6 & _
            "," & 0 & "l" & D12 & ",0l0," & D12 & _
            "m0," & D0 - D12 * 6 & _
            "l0," & D12 & "l" & -1 * D12 & ",0m" & -1 * (D0 - D12 * 6) & _
            "," & 0 & "l" & -1 * D12 & ",0l0," & -1 * D12

        xa.Shi += "M" & D0 / 2 & "," & D12 * 2 & "l0," & D12 * 8 & _
            "M" & p1.X & "," & p1.Y & "L" & p2.X & "," & p2.Y

        ' D4 is D3 divided by 1.618 and D5 the remainder; for width 120, D3 = 40, D4 ≈ 24.72 and
        ' D5 ≈ 15.28.
        Dim D4 = D3 / 1.618
        Dim D5 As Double
        D5 = D3 - D4

        Dim str As String = ""
        ' Draws an upright rectangle inset by D4 on both sides (x ≈ 44.72 to 75.28 for width 120).
        ' Then a band reaching D5 above and below the tilted line. Then four segments joining each
        ' band corner to the nearest rectangle corner.
        str = M(D2 + D4, D2) + L(D2 + D4, D10) + L(D10 - D4, D10) + L(D10 - D4, D2) + "z"
        str += M(D2, p1.Y - D5) + L(D10, p2.Y - D5) + L(D10, p2.Y + D5) + L(D2, p1.Y + D5) + "z"
        str += M(D2, p1.Y - D5) + L(D2 + D4, D2) + M(D10 - D4, D2) + L(D10, p2.Y - D5) + M(D10, p2.Y + D5) + L(D10 - D4, D10) + M(D2 + D4, D10) + L(D2, p1.Y + D5)
        xa.Xu = str

        Return xa
    End Function
    ''' <summary>
    ''' U chooses an absolute (upper-case) or relative (lower-case) command; this file only uses the
    ''' default.
    ''' </summary>
    Private Function M(ByVal X As Double, ByVal Y As Double, Optional ByVal U As Boolean = True) As String
        Return IIf(U, "M", "m") & X & "," & Y
    End Function
    Private Function L(ByVal X As Double, ByVal Y As Double, Optional ByVal U As Boolean = True) As String
        Return IIf(U, "L", "l") & X & "," & Y
    End Function
    ''' <summary>
    ''' Draws the same figure as Huangjin as a single string, with the rectangle, band and links
    ''' dashed by Xu in steps of 2 instead of solid.
    ''' </summary>
    Private Function BulidHuang() As String
        Dim D0 As Double = Bsize.Width
        Dim D17 As Double
        D17 = D0 / 12
        Dim bStr As String
        bStr = "M" & D17 * 2 & "," & D17 * 3
        bStr += "l0," & -1 * D17 & "l" & D17 & ",0m" & D0 - D17 * 6 & _
            "," & 0 & "l" & D17 & ",0l0," & D17 & _
            "m0," & D0 - D17 * 6 & _
            "l0," & D17 & "l" & -1 * D17 & ",0m" & -1 * (D0 - D17 * 6) & _
            "," & 0 & "l" & -1 * D17 & ",0l0," & -1 * D17

        Dim p1 As New CyvoTo.Mpoint(D17 * 2, D0 / 2 + CyvoTo.Triangle.Tan(3) * 4 * D17)
        Dim p2 As New CyvoTo.Mpoint(D17 * 10, D0 / 2 + CyvoTo.Triangle.Tan(3) * -4 * D17)

        Dim D34 = D17 * 4 / 1.618
        Dim D45 As Double
        D45 = D17 * 4 - D34
        ' Passed to Xu's Integer step, where it converts to 2.
        Dim L0 As Double = 2#

        bStr += "M" & D0 / 2 & "," & D17 * 2 & "l0," & D17 * 8

        bStr += "M" & p1.X & "," & p1.Y & _
              "L" & p2.X & "," & p2.Y

        bStr += Xu(New CyvoTo.Mpoint(D17 * 2 + D34, D17 * 2), New CyvoTo.Mpoint(D17 * 2 + D34, D17 * 10), L0)
        bStr += Xu(New CyvoTo.Mpoint(D17 * 2 + D34, D17 * 2), New CyvoTo.Mpoint(D17 * 10 - D34, D17 * 2), L0)
        bStr += Xu(New CyvoTo.Mpoint(D17 * 10 - D34, D17 * 2), New CyvoTo.Mpoint(D17 * 10 - D34, D17 * 10), L0)
        bStr += Xu(New CyvoTo.Mpoint(D17 * 2 + D34, D17 * 10), New CyvoTo.Mpoint(D17 * 10 - D34, D17 * 10), L0)

        bStr += Xu(New CyvoTo.Mpoint(D17 * 2, p1.Y - D45), New CyvoTo.Mpoint(D17 * 2, p1.Y + D45), L0)
        bStr += Xu(New CyvoTo.Mpoint(D17 * 10, p2.Y - D45), New CyvoTo.Mpoint(D17 * 10, p2.Y + D45), L0)

        bStr += Xu(New CyvoTo.Mpoint(D17 * 2, p1.Y - D45), New CyvoTo.Mpoint(D17 * 10, p2.Y - D45), L0)
        bStr += Xu(New CyvoTo.Mpoint(D17 * 2, p1.Y + D45), New CyvoTo.Mpoint(D17 * 10, p2.Y + D45), L0)

        bStr += Xu(New CyvoTo.Mpoint(D17 * 2, p1.Y - D45), New CyvoTo.Mpoint(D17 * 2 + D34, D17 * 2), L0)
        bStr += Xu(New CyvoTo.Mpoint(D17 * 2, p1.Y + D45), New CyvoTo.Mpoint(D17 * 2 + D34, D17 * 10), L0)

        ' D0 / 2 + D45 equals 10*D17 - D34, the rectangle's right edge, so these links meet the
        ' rectangle corners as in Huangjin.
        bStr += Xu(New CyvoTo.Mpoint(D0 / 2 + D45, D17 * 2), New CyvoTo.Mpoint(D17 * 10, p2.Y - D45), L0)
        bStr += Xu(New CyvoTo.Mpoint(D0 / 2 + D45, D17 * 10), New CyvoTo.Mpoint(D17 * 10, p2.Y + D45), L0)

        Return bStr
    End Function
    ''' <summary>
    ''' Builds a dashed segment from s to e with dashes and gaps both b long. Each dash is a line to
    ''' the point Vector.NPoint gives at distance D along angle Q from s, and each gap is a move. Q
    ''' is the Asin of the vertical offset alone, so it lies in -π/2..π/2; every call in this file
    ''' has e.X no smaller than s.X.
    ''' </summary>
    Private Function Xu(ByVal s As CyvoTo.Mpoint, ByVal e As CyvoTo.Mpoint, ByVal b As Integer) As String
        Dim bStr As String = "M" & s.X & "," & s.Y
        Dim P As New CyvoTo.Mpoint(0, 0)
        Dim W As Double
        ' If s equals e, W is 0, Q becomes NaN and the loop never runs, so only the initial move
        ' is returned.
        W = Math.Sqrt((e.Y - s.Y) * (e.Y - s.Y) + (e.X - s.X) * (e.X - s.X))
        Dim Q As Double
        Q = Math.Asin((e.Y - s.Y) / W)
        Dim D As Double = 0
        ' Trace with W = 7 and b = 3: line to 3, move to 6, line clamped to 7, then exit. With W =
        ' 10 the dashes cover 0–3 and 6–9, and the last gap reaches the end undrawn.
        While D < W
            D += b
            If D >= W Then
                D = W
            End If
            P = New CyvoTo.Mpoint(CyvoTo.Vector.NPoint(s, D, Q, "R").X, CyvoTo.Vector.NPoint(s, D, Q, "R").Y)
            bStr += "L" & P.X & "," & P.Y
            D += b
            If D >= W Then Exit While
            P = New CyvoTo.Mpoint(CyvoTo.Vector.NPoint(s, D, Q, "R").X, CyvoTo.Vector.NPoint(s, D, Q, "R").Y)
            bStr += "M" & P.X & "," & P.Y
        End While
        Return bStr
    End Function
End Class
''' <summary>
''' Holds path strings and dash-pattern strings; Dash0 and Dash1 start as 8,8 and 2,2, the others as
''' empty.
''' </summary>
Public Class XArr
    Public Property Shi As String
        Get
            Return _Shi
        End Get
        Set(value As String)
            _Shi = value
        End Set
    End Property
    Public Property Dash As String
        Get
            Return _Dash
        End Get
        Set(value As String)
            _Dash = value
        End Set
    End Property

    Public Property Xu As String
        Get
            Return _Xu
        End Get
        Set(value As String)
            _Xu = value
        End Set
    End Property

    Public Property Dash0 As String
        Get
            Return _Dash0
        End Get
        Set(value As String)
            _Dash0 = value
        End Set
    End Property

    Public Property Xu1 As String
        Get
            Return _Xu1
        End Get
        Set(value As String)
            _Xu1 = value
        End Set
    End Property

    Public Property Dash1 As String
        Get
            Return _Dash1
        End Get
        Set(value As String)
            _Dash1 = value
        End Set
    End Property

    Private _Shi As String = ""
    Private _Dash As String = ""
    Private _Xu As String = ""
    Private _Dash0 As String = "8,8"
    Private _Xu1 As String = ""
    Private _Dash1 As String = "2,2"
End Class
''' <summary>
''' List of Li entries, each pairing an Id that is -1 until set with its own new DLineS instance.
''' </summary>
Public Class DLS
    Public Property Item As New List(Of Li)

    Public Class Li
        Public Property Id As Integer = -1
        Public Property Ds As New DLineS
    End Class
End Class
