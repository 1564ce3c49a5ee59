Imports CyvoTo
Imports QuaraLor
Imports System.Math
''' <summary>
''' Dige builds path-markup strings (M, L, l, m and z commands) for a background grid cell. Type
''' chooses the pattern. Only Bsize.Width is read, so every pattern assumes a square cell.
''' </summary>
Public Class Dige
    Public Property Bsize As System.Windows.Size = New System.Windows.Size(100, 100)
    Public Property Type As String = "B"
    ''' <summary>
    ''' 默认格子
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub
    Public Sub New(ByVal B As System.Windows.Size)
        Bsize = B
    End Sub

    ''' <summary>
    ''' An unrecognised Type returns an empty path.
    ''' </summary>
    Public Function Di() As String
        Select Case Type
            Case "B"
                Return BulidBagua()
            Case "J"
                Return BulidHuang()
            Case "H"
                Return BulidHui()
            Case "M"
                Return BulidMi()
            Case "T"
                Return BulidTian()
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Draws two solid lines through the centre. A width of 100 gives "M0,50L100,50M50,0L50,100".
    ''' </summary>
    Private Function BulidTian()

        Dim w As Double = Bsize.Width
        Dim d As String = ""
        d &= "M0," & w / 2 & "L" & w & "," & w / 2
        d &= "M" & w / 2 & ",0L" & w / 2 & "," & w

        Return d
    End Function
    ''' <summary>
    ''' Draws both diagonals as dashes in steps of 3, plus the same solid centre cross as BulidTian.
    ''' </summary>
    Private Function BulidMi()

        Dim w As Double = Bsize.Width
        Dim d As String = ""
        d &= Xu(New Mpoint(0, 0), New Mpoint(w, w), 3)
        d &= Xu(New Mpoint(0, w), New Mpoint(w, 0), 3)

        d &= "M0," & w / 2 & "L" & w & "," & w / 2
        d &= "M" & w / 2 & ",0L" & w / 2 & "," & w

        Return d
    End Function
    ''' <summary>
    ''' Builds the BulidMi pattern, then adds a dashed square with corners at w/4 and 3w/4.
    ''' </summary>
    Private Function BulidHui()

        Dim w As Double = Bsize.Width
        Dim d As String = ""
        d &= Xu(New Mpoint(0, 0), New Mpoint(w, w), 3)
        d &= Xu(New Mpoint(0, w), New Mpoint(w, 0), 3)
        d &= "M0," & w / 2 & "L" & w & "," & w / 2
        d &= "M" & w / 2 & ",0L" & w / 2 & "," & w

        d &= Xu(New Mpoint(w / 4, w / 4), New Mpoint(w / 4 * 3, w / 4), 3)
        d &= Xu(New Mpoint(w / 4, w / 4 * 3), New Mpoint(w / 4 * 3, w / 4 * 3), 3)

        d &= Xu(New Mpoint(w / 4, w / 4), New Mpoint(w / 4, w / 4 * 3), 3)
        d &= Xu(New Mpoint(w / 4 * 3, w / 4), New Mpoint(w / 4 * 3, w / 4 * 3), 3)

        Return d
    End Function
    ''' <summary>
    ''' Works in tenths of the width. With a width of 100, s is 10. The first part draws four corner
    ''' brackets, starting at 10,20 and reaching 10,10 and 20,10. The octagon then runs from 30,10
    ''' through 70,10, 90,30, 90,70, 70,90, 30,90, 10,70 and 10,30, and closes.
    ''' </summary>
    Private Function BulidBagua()

        Dim s As Double = Bsize.Width / 10
        Dim d As String = "M" & s & "," & s * 2
        d &= "l0," & s * -1 & "l" & s & ",0"
        d &= "m" & s * 6 & ",0l" & s & ",0l0," & s
        d &= "m0," & s * 6 & "l0," & s & "l" & s * -1 & ",0"
        d &= "m" & s * -6 & ",0l" & s * -1 & ",0l0," & s * -1

        d &= "M" & s * 3 & "," & s
        d &= "l" & s * 4 & ",0l" & s * 2 & "," & s * 2
        d &= "l0," & s * 4
        d &= "l" & s * -2 & "," & s * 2
        d &= "l" & s * -4 & ",0l" & s * -2 & "," & s * -2
        d &= "l0," & s * -4 & "z"
        ' Dashed lines at 3s, 5s and 7s in both directions, followed by a solid square from 30,30
        ' to 70,70.
        d &= Xu(New Mpoint(s, s * 3), New Mpoint(s * 9, s * 3), 3)
        d &= Xu(New Mpoint(s, s * 7), New Mpoint(s * 9, s * 7), 3)
        d &= Xu(New Mpoint(s, s * 5), New Mpoint(s * 9, s * 5), 3)
        d &= Xu(New Mpoint(s * 3, s), New Mpoint(s * 3, s * 9), 3)
        d &= Xu(New Mpoint(s * 7, s), New Mpoint(s * 7, s * 9), 3)
        d &= Xu(New Mpoint(s * 5, s), New Mpoint(s * 5, s * 9), 3)
        d &= "M" & s * 3 & "," & s * 3 & "l" & s * 4 & ",0l0," & s * 4 & "l" & s * -4 & ",0z"
        Return d
    End Function

    ''' <summary>
    ''' Works in twelfths of the width. With a width of 120, s is 10 and the corner brackets frame
    ''' 20..100. ds is 40/1.618, about 24.72, and dds is about 15.28. These place the dashed
    ''' rectangles around the centre lines. The dashes use a step of 2.
    ''' </summary>
    Private Function BulidHuang() As String
        Dim w As Double = Bsize.Width
        Dim s As Double = w / 12
        Dim d As String = "M" & s * 2 & "," & s * 3
        d &= "l0," & s * -1 & "l" & s & ",0"
        d &= "m" & w - s * 6 & ",0l" & s & ",0l0," & s
        d &= "m0," & w - s * 6 & "l0," & s & "l" & s * -1 & ",0"
        d &= "m" & -1 * (w - s * 6) & ",0l" & s * -1 & ",0l0," & s * -1

        ' pa and pma are the ends of the slanted solid line. Their offset from the centre height
        ' is 4s times Triangle.Tan(3), with the sign reversed at each end.
        Dim pa As New Mpoint(s * 2, w / 2 + Triangle.Tan(3) * 4 * s)
        Dim pma As New Mpoint(s * 10, w / 2 + Triangle.Tan(3) * -4 * s)
        Dim ds As Double = 4 * s / 1.618
        Dim dds As Double = 4 * s - ds
        Dim zx As Double = 2

        d &= "M" & w / 2 & "," & s * 2 & "l0," & s * 8
        d &= "M" & pa.X & "," & pa.Y & "L" & pma.X & "," & pma.Y
        d &= Xu(New Mpoint(s * 2 + ds, s * 2), New Mpoint(s * 2 + ds, s * 10), zx)
        d &= Xu(New Mpoint(s * 2 + ds, s * 2), New Mpoint(s * 10 - ds, s * 2), zx)
        d &= Xu(New Mpoint(s * 10 - ds, s * 2), New Mpoint(s * 10 - ds, s * 10), zx)
        d &= Xu(New Mpoint(s * 2 + ds, s * 10), New Mpoint(s * 10 - ds, s * 10), zx)
        d &= Xu(New Mpoint(s * 2, pa.Y - dds), New Mpoint(s * 2, pa.Y + dds), zx)
        d &= Xu(New Mpoint(s * 10, pma.Y - dds), New Mpoint(s * 10, pma.Y + dds), zx)
        d &= Xu(New Mpoint(s * 2, pa.Y - dds), New Mpoint(s * 10, pma.Y - dds), zx)
        d &= Xu(New Mpoint(s * 2, pa.Y + dds), New Mpoint(s * 10, pma.Y + dds), zx)
        d &= Xu(New Mpoint(s * 2, pa.Y - dds), New Mpoint(s * 2 + ds, s * 2), zx)
        d &= Xu(New Mpoint(s * 2, pa.Y + dds), New Mpoint(s * 2 + ds, s * 10), zx)

        d &= Xu(New Mpoint(w / 2 + dds, s * 2), New Mpoint(s * 10, pma.Y - dds), zx)
        d &= Xu(New Mpoint(w / 2 + dds, s * 10), New Mpoint(s * 10, pma.Y + dds), zx)

        Return d
    End Function

    ''' <summary>
    ''' Draws a dashed line from s to e. It alternates a drawn step of b (L) with a skipped step of
    ''' b (M), and clamps the last drawn step to the full length. With a length of 10 and b of 3, it
    ''' draws 0–3 and 6–9. With a length of 8, it draws 0–3 and 6–8. When start equals end the loop
    ''' never runs and only the initial move is returned.
    ''' </summary>
    Private Function Xu(ByVal s As Mpoint, ByVal e As Mpoint, ByVal b As Integer) As String

        Dim d As String = "M" & s.X & "," & s.Y

        Dim l As Double = Sqrt((e.Y - s.Y) * (e.Y - s.Y) + (e.X - s.X) * (e.X - s.X))
        Dim j As Double = Asin((e.Y - s.Y) / l)
        Dim i As Double = 0
        Dim pk As Mpoint = s
        Do While i < l
            i += b
            If i >= l Then
                i = l
            End If
            ' The point at distance i along angle j comes from Vector.NPoint. It is called once
            ' for X and once for Y.
            pk = New Mpoint(Vector.NPoint(s, i, j, "R").X, Vector.NPoint(s, i, j, "R").Y)
            d &= "L" & pk.X & "," & pk.Y
            i += b
            If i >= l Then
                Exit Do
            End If
            pk = New Mpoint(Vector.NPoint(s, i, j, "R").X, Vector.NPoint(s, i, j, "R").Y)
            d &= "M" & pk.X & "," & pk.Y
        Loop

        Return d
    End Function

End Class
