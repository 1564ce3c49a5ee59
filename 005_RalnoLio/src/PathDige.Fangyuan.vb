' Builds guide figures, such as circles, grids, crosses, octagons and rings of chords, as
' path-markup strings stored in the Shi, Xu and Xu1 fields of an XArr, sized from Bsize. Some
' methods compute coordinates from Bsize.Width, or from Bsize.Height in Sixian, using the M and L
' helpers and inline "A" arc commands. Others hand a fixed string whose numbers lie between 0 and
' 1024 to the shared Np object and read the converted path back from Np.ZoomPath. Because Np is
' shared, each of these methods sets Np.Nsize and then Np.Content before each ZoomPath read. A
' field that a method or a Select Case branch never assigns keeps the default of a new XArr.
Imports System.Drawing.Drawing2D
Imports CyvoTo
Imports Newtonsoft

Partial Public Class PathDige


    Private Function Fangyuan(Optional I As Integer = 0) As XArr

        Dim Xt As New XArr
        Dim S1 = Bsize.Width
        Dim S2 = S1 / 4
        Dim S3 = S2 / 0.618
        Dim S4 = S2 * 2
        Select Case I
            Case 0
                ' The arc starts at (S4-S3, S4) and ends one unit lower at (S4-S3, S4+1), with the
                ' large-arc and sweep flags set, so it traces almost a full circle of radius S3
                ' around the center. A path arc whose end point equals its start draws nothing,
                ' which is why the end point is offset by one unit. Z then closes the tiny gap.
                Xt.Xu = M(S4 - S3, S4, True) &
                     "A " & S3 & "," & S3 & " " & 45 & " " & 1 & " " & 1 & " " & S4 - S3 & "," & S4 + 1 & " Z" &
                     M(S4 - S3 / 2, S4, True) &
                     "A " & S3 / 2 & "," & S3 / 2 & " " & 45 & " " & 1 & " " & 1 & " " & S4 - S3 / 2 & "," & S4 + 1 & " Z"
                Exit Select
            Case 1 'Yuan
                Xt.Xu = M(S4 - S3, S4, True) &
                     "A " & S3 & "," & S3 & " " & 45 & " " & 1 & " " & 1 & " " & S4 - S3 & "," & S4 + 1 & " Z"
                Exit Select
            Case 2 'YuanShuiping
                ' Two circles, radius S3 and S3/2, plus a full-width horizontal line and a
                ' full-height vertical line through the center.
                Xt.Xu = M(S4 - S3, S4, True) &
                     "A " & S3 & "," & S3 & " " & 45 & " " & 1 & " " & 1 & " " & S4 - S3 & "," & S4 + 1 & " Z" &
                    M(S4 - S3 / 2, S4, True) &
                     "A " & S3 / 2 & "," & S3 / 2 & " " & 45 & " " & 1 & " " & 1 & " " & S4 - S3 / 2 & "," & S4 + 1 & " Z" &
                    M(0, S4, True) & L(S1, S4, True) &
           M(S4, 0, True) & L(S4, S1, True)
                Exit Select
            Case 3 'YuanHengshuxian
                Xt.Xu = M(S4 - S3, S4, True) &
                     "A " & S3 & "," & S3 & " " & 45 & " " & 1 & " " & 1 & " " & S4 - S3 & "," & S4 + 1 & " Z" &
                    M(0, S4, True) & L(S1, S4, True) &
           M(S4, 0, True) & L(S4, S1, True)
                Exit Select
            Case 4 'yingbi
                Dim R1 As Double = S3
                Dim A As New Windows.Point(S4, S4)
                ' B and C are offsets computed from radius R1 for the angles 22.5 and 67.5. The
                ' center A is offset by them to place the corners and line ends.
                Dim B As New Windows.Point(R1 * Triangle.Cos(22.5), R1 * Triangle.Sin(22.5))
                Dim C As New Windows.Point(R1 * Triangle.Cos(67.5), R1 * Triangle.Sin(67.5))
                Xt.Xu = M(S4 - S3, S4, True) &
                     "A " & S3 & "," & S3 & " " & 45 & " " & 1 & " " & 1 & " " & S4 - S3 & "," & S4 + 1 & " Z"

                ' The closed rectangle spans A.X±C.X horizontally and A.Y±B.Y vertically. It is
                ' followed by a horizontal line of half-length B.X and a vertical line of
                ' half-length C.Y through the center.
                Xt.Xu = Xt.Xu & M(A.X - C.X, A.Y - B.Y, True) & L(A.X + C.X, A.Y - B.Y, True) &
                        L(A.X + C.X, A.Y + B.Y, True) & L(A.X - C.X, A.Y + B.Y, True) & "Z" &
                        M(A.X - B.X, A.Y, True) & L(A.X + B.X, A.Y, True) &
                        M(A.X, A.Y - C.Y, True) & L(A.X, A.Y + C.Y, True)


                Exit Select
            Case 5 'Tuzigou
                Dim R1 As Double = S3
                Dim A As New Windows.Point(S4, S4)
                Dim B As New Windows.Point(R1 * Triangle.Cos(22.5), R1 * Triangle.Sin(22.5))
                Dim C As New Windows.Point(R1 * Triangle.Cos(67.5), R1 * Triangle.Sin(67.5))
                Xt.Xu = M(S4 - S3, S4, True) &
                     "A " & S3 & "," & S3 & " " & 45 & " " & 1 & " " & 1 & " " & S4 - S3 & "," & S4 + 1 & " Z"

                ' Two lines through the center, plus horizontal lines at A.Y±B.Y and vertical
                ' lines at A.X±C.X, all inside the circle.
                Xt.Xu = Xt.Xu &
                    M(A.X - B.X, A.Y, True) & L(A.X + B.X, A.Y, True) &
                        M(A.X, A.Y - C.Y, True) & L(A.X, A.Y + C.Y, True) &
                        M(A.X - B.X, A.Y - B.Y, True) & L(A.X + B.X, A.Y - B.Y, True) &
                    M(A.X - B.X, A.Y + B.Y, True) & L(A.X + B.X, A.Y + B.Y, True) &
                        M(A.X - C.X, A.Y - C.Y, True) & L(A.X - C.X, A.Y + C.Y, True) &
                        M(A.X + C.X, A.Y - C.Y, True) & L(A.X + C.X, A.Y + C.Y, True)

                Exit Select


            Case 6
                ' The inner circle here has radius two thirds of S3, rather than the half used in
                ' cases 0 and 2.
                Xt.Xu = M(S4 - S3, S4, True) &
                  "A " & S3 & "," & S3 & " " & 45 & " " & 1 & " " & 1 & " " & S4 - S3 & "," & S4 + 1 & " Z" &
                     M(S4 - S3 * 2 / 3, S4, True) &
                  "A " & S3 * 2 / 3 & "," & S3 * 2 / 3 & " " & 45 & " " & 1 & " " & 1 & " " & S4 - S3 * 2 / 3 & "," & S4 + 1 & " Z"

                Xt.Xu = Xt.Xu & M(0, S4, True) & L(S1, S4, True) &
           M(S4, 0, True) & L(S4, S1, True)
                ' Corner-to-corner diagonals of the whole square, after the center cross.
                Xt.Xu = Xt.Xu & M(0, 0, True) & L(S1, S1, True) &
           M(S1, 0, True) & L(0, S1, True)
                ' A closed square of half-side S3/3 around the center.
                Xt.Xu = Xt.Xu & M(S4 - S3 / 3, S4 - S3 / 3, True) & L(S4 + S3 / 3, S4 - S3 / 3, True) & L(S4 + S3 / 3, S4 + S3 / 3, True) &
                    L(S4 - S3 / 3, S4 + S3 / 3, True) & "Z"
                Exit Select
            Case 7 'yingbi
                Dim R1 As Double = S3
                Dim A As New Windows.Point(S4, S4)
                ' Both components of C use the angle 45. The rectangle below therefore spans ±C.X
                ' by ±C.Y, and its two diagonals are drawn after it.
                Dim C As New Windows.Point(R1 * Triangle.Cos(45), R1 * Triangle.Sin(45))
                Xt.Xu = M(S4 - S3, S4, True) &
                     "A " & S3 & "," & S3 & " " & 45 & " " & 1 & " " & 1 & " " & S4 - S3 & "," & S4 + 1 & " Z"

                Xt.Xu = Xt.Xu & M(A.X - C.X, A.Y - C.Y, True) & L(A.X + C.X, A.Y - C.Y, True) &
                        L(A.X + C.X, A.Y + C.Y, True) & L(A.X - C.X, A.Y + C.Y, True) & "Z" &
                        M(A.X - C.X, A.Y - C.Y, True) & L(A.X + C.X, A.Y + C.Y, True) & M(A.X + C.X, A.Y - C.Y, True) & L(A.X - C.X, A.Y + C.Y, True)
        End Select


        Return Xt
    End Function
    ''' <summary>
    ''' Shi gets the outline of the box from 256 to 768 across and 128 to 896 down, drawn as many
    ''' short separate M/L segments so the border appears broken. Xu gets one vertical center line.
    ''' </summary>
    Private Function ZhongZiGe() As XArr
        Dim Xt As New XArr
        Dim Str As String

        Str = "M 256 128 L 273 128 M 298 128 L 323 128 M 348 128 L 373 128 M 398 128 L 423 128 M 448 128 L 473 128 M 498 128 L 526 128 " &
 " M  551 128 L 576 128 M 601 128 L 626 128 M 651 128 L 676 128 M 701 128 L 726 128 M 751 128 L 768 128 " &
 " M 256 896 L 273 896 M 298 896 L 323 896 M 348 896 L 373 896 M 398 896 L 423 896 M 448 896 L 473 896 M 498 896 L 526 896 " &
 " M  551 896 L 576 896 M 601 896 L 626 896 M 651 896 L 676 896 M 701 896 L 726 896 M 751 896 L 768 896  " &
 " M 256 128 L 256 145 M 256 170 L 256 195 M 256 220 L 256 245 M 256 270 L 256 295 M 256 320 L 256 345 M 256 370 L 256 395 M 256 420 L 256 445 M 256 470 L 256 498 M 256 526 L 256 554 M 256 579 L 256 604 M 256 629 L 256 654 M 256 679 L 256 704 M 256 729 L 256 754 M 256 779 L 256 804 M 256 829 L 256 854 M 256 879 L 256 896" &
 " M 768 128 L 768 145 M 768 170 L 768 195 M 768 220 L 768 245 M 768 270 L 768 295 M 768 320 L 768 345 M 768 370 L 768 395 M 768 420 L 768 445 M 768 470 L 768 498 M 768 526 L 768 554 M 768 579 L 768 604 M 768 629 L 768 654 M 768 679 L 768 704 M 768 729 L 768 754 M 768 779 L 768 804 M 768 829 L 768 854 M 768 879 L 768 896"
        Np.Nsize = New System.Drawing.Size(Bsize.Width, Bsize.Width)
        Np.Content = Str

        ' ZoomPath is read into Z1 before Content is replaced. The second assignment would
        ' otherwise overwrite the source of the first result.
        Dim Z1 As String = Np.ZoomPath
        Xt.Shi = Z1

        Str = " M 512 0 L 512 1024"
        Np.Content = Str
        Xt.Xu = Np.ZoomPath
        Return Xt
    End Function

    ''' <summary>
    ''' No return type is declared, so the function returns Object holding an XArr. The lines at
    ''' 146, 390, 634 and 878 are 244 apart, cutting the 146 to 878 square into equal thirds for
    ''' Shi. Xu holds the center cross.
    ''' </summary>
    Private Function JiuGongGe_Xu2()
        Dim Xt As New XArr
        Dim Str As String

        Str = "M 146 146 L 878 146 L 878 878 L 146 878 Z M 390 146 L 390 878 M 634 146 L 634 878 M 146 390 L 878 390 M 146 634 L 878 634"
        Np.Nsize = New System.Drawing.Size(Bsize.Width, Bsize.Width)
        Np.Content = Str
        Dim Z1 As String = Np.ZoomPath
        Xt.Shi = Z1

        Str = " M 146 512 L 878 512 M 512 146 L 512 878"
        Np.Content = Str
        Xt.Xu = Np.ZoomPath
        Return Xt
    End Function

    ''' <summary>
    ''' Only Xu is set. The path holds a square from 256 to 768 with inner lines at 384 and 640, a
    ''' long center cross from 68 to 956, and a circle of radius 444. 68 plus 444 is 512, so the
    ''' circle is centered on the cross. Its arc ends one unit below its start, so the circle is
    ''' drawn rather than collapsing to nothing.
    ''' </summary>
    Private Function shiliugong()
        Dim Xt As New XArr
        Dim Str As String
        Str = "M 256 256 L 768 256 L 768 768 L 256 768 Z M 384 256 L 384 768 M 640 768 L 640 256 M 256 384 L 768 384 M 256 640 L 768 640 M 512 68 L 512 956 M 68,512 L 956 512 M 68 512 A 444 444 360 1 1 68 513 Z "
        Np.Nsize = New System.Drawing.Size(Bsize.Width, Bsize.Width)
        Np.Content = Str

        Xt.Xu = Np.ZoomPath
        Return Xt
    End Function

    ''' <summary>
    ''' Only Xu is set. The figure has four vertical strokes, a quadrilateral with a slanted top, a
    ''' slanted cross line, short top and bottom caps, and a vertical center line.
    ''' </summary>
    Private Function Ti42()
        Dim Xt As New XArr
        Dim Str As String

        Str = "M 102.4 438.2 L 102.4 643 M 375.5 419.1 L 375.5 623.9 M 648.5 400.1 L 648.5 608.6 " &
             "M921.6 381 L 921.6 585.8 M 238.9 304.3 L 238.9 819.2 L 758.1 819.2 L 758.1 204.8 Z " &
             "M 102.4 540.6 L921.6 483.4 M 375.5 102.4 L 648.5 102.4 M 375.5 921.6 L 648.5 921.6 M 512 102.4 L 512 921.6"
        Np.Nsize = New System.Drawing.Size(Bsize.Width, Bsize.Width)
        Np.Content = Str

        Dim Z1 As String = Np.ZoomPath
        Np.Content = Str
        Xt.Xu = Np.ZoomPath

        Return Xt
    End Function

    ''' <summary>
    ''' s is JSON for an XArr. Shi, Xu and Xu1 are each passed through Np to get size-converted
    ''' paths, while Dash and Dash0 are copied unchanged. Input that deserializes to Nothing makes
    ''' the first X1 access throw.
    ''' </summary>
    Private Function NewXarr(s As String) As XArr
        Dim X1 As XArr

        X1 = Newtonsoft.Json.JsonConvert.DeserializeObject(Of XArr)(s)
        Dim X2 As New XArr


        Np.Nsize = New System.Drawing.Size(Bsize.Width, Bsize.Width)
        Np.Content = X1.Shi
        X2.Shi = Np.ZoomPath
        X2.Dash = X1.Dash

        Np.Content = X1.Xu
        X2.Xu = Np.ZoomPath
        X2.Dash0 = X1.Dash0

        Np.Content = X1.Xu1
        X2.Xu1 = Np.ZoomPath

        Return X2
    End Function

    ''' <summary>
    ''' Only Xu is set: two diagonals and a center cross. With a width of 400, the diagonals run
    ''' from 100 to 300, and the cross arms run from 200-161.8 to 200+161.8 (38.2 to 361.8).
    ''' </summary>
    Private Function XiaoMi() As XArr
        Dim Xt As New XArr
        Dim S1 = Bsize.Width
        Dim S2 = S1 / 4
        Dim S3 = S2 / 0.618
        Xt.Xu = M(S2, S2, True) & L(S2 * 3, S2 * 3, True) & _
                M(S2 * 3, S2, True) & L(S2, S2 * 3, True) & _
                M(S2 * 2, S2 * 2 - S3, True) & L(S2 * 2, S2 * 2 + S3, True) & _
                M(S2 * 2 - S3, S2 * 2, True) & L(S2 * 2 + S3, S2 * 2, True)
        Return Xt
    End Function


    ''' <summary>
    ''' Xu holds the two diagonals and the center cross of the square from 180 to 844. Shi holds
    ''' four L-shaped corner marks of length 72 at that square's corners.
    ''' </summary>
    Private Function XiaoMiGong() As XArr
        Dim Xt As New XArr
        Dim Str As String

        Str = "M 180 180 L 844 844 M 512 180 L 512 844 M 844 180 L 180 844 M 180 512 L 844 512"
        Np.Nsize = New System.Drawing.Size(Bsize.Width, Bsize.Width)
        Np.Content = Str
        Dim Z1 As String = Np.ZoomPath
        Xt.Xu = Z1

        Str = "M 180 252 L 180 180 L 252 180 M 772 180 L 844 180 L844 252 M 844 772 L 844 844 L 772 844 M 180 772 L 180 844 L 252 844"
        Np.Content = Str
        Z1 = Np.ZoomPath

        Xt.Shi = Z1
        Return Xt
    End Function

    ''' <summary>
    ''' Only Xu is set: a quadrilateral whose top edge rises to the right, a rising cross line and a
    ''' vertical center stroke.
    ''' </summary>
    Private Function Ti() As XArr
        Dim Str As String


        Str = "M 254 254 L 770 193 L 770 798 L 254 798 Z M 254 466 L 770 426 M 512 225 L 512 798"
        Dim Xt As New XArr
        Np.Nsize = New System.Drawing.Size(Bsize.Width, Bsize.Width)

        Np.Content = Str
        Dim Z1 As String = Np.ZoomPath

        Xt.Xu = Z1
        Return Xt
    End Function


    ''' <summary>
    ''' Returns Object holding an XArr whose Xu is one horizontal line through the middle of the
    ''' full width.
    ''' </summary>
    Private Function ZhongXian()
        Dim Str As String
        Str = "M 0 512 L 1024 512"
        Dim Xt As New XArr
        Np.Nsize = New System.Drawing.Size(Bsize.Width, Bsize.Width)
        Np.Content = Str

        Xt.Xu = Np.ZoomPath
        Return Xt
    End Function

    ''' <summary>
    ''' Everything goes into Shi and Xu stays unset. At 1/6, 2/6, 4/6 and 5/6 of the width, short
    ''' ticks of length K1 are drawn at both edges and straddling the center line, in each
    ''' direction. A full center cross is then added. With a width of 600, S2 is 100, so the ticks
    ''' sit at 100, 200, 400 and 500, and run from 0 to 5, 295 to 305 and 595 to 600.
    ''' </summary>
    Private Function XuGong() As XArr
        Dim Xt As New XArr
        Dim S1 = Bsize.Width
        Dim S2 = S1 / 6
        Dim K1 As Double = 5
        Xt.Shi = M(0, S2, True) & L(K1, S2, True) &
                M(S2 * 3 - K1, S2, True) & L(S2 * 3 + K1, S2, True) &
                M(S1 - K1, S2, True) & L(S1, S2, True) &
                M(0, S2 * 2, True) & L(K1, S2 * 2, True) &
                M(S2 * 3 - K1, S2 * 2, True) & L(S2 * 3 + K1, S2 * 2, True) &
                M(S1 - K1, S2 * 2, True) & L(S1, S2 * 2, True) &
                M(0, S2 * 4, True) & L(K1, S2 * 4, True) &
                M(S2 * 3 - K1, S2 * 4, True) & L(S2 * 3 + K1, S2 * 4, True) &
                M(S1 - K1, S2 * 4, True) & L(S1, S2 * 4, True) &
                M(0, S2 * 5, True) & L(K1, S2 * 5, True) &
                M(S2 * 3 - K1, S2 * 5, True) & L(S2 * 3 + K1, S2 * 5, True) &
                M(S1 - K1, S2 * 5, True) & L(S1, S2 * 5, True)
        Xt.Shi = Xt.Shi &
                M(S2, 0, True) & L(S2, K1, True) &
                M(S2, S2 * 3 - K1, True) & L(S2, S2 * 3 + K1, True) &
                M(S2, S1 - K1, True) & L(S2, S1, True) &
                M(S2 * 2, 0, True) & L(S2 * 2, K1, True) &
                M(S2 * 2, S2 * 3 - K1, True) & L(S2 * 2, S2 * 3 + K1, True) &
                M(S2 * 2, S1 - K1, True) & L(S2 * 2, S1, True) &
                M(S2 * 4, 0, True) & L(S2 * 4, K1, True) &
                M(S2 * 4, S2 * 3 - K1, True) & L(S2 * 4, S2 * 3 + K1, True) &
                M(S2 * 4, S1 - K1, True) & L(S2 * 4, S1, True) &
                M(S2 * 5, 0, True) & L(S2 * 5, K1, True) &
                M(S2 * 5, S2 * 3 - K1, True) & L(S2 * 5, S2 * 3 + K1, True) &
                M(S2 * 5, S1 - K1, True) & L(S2 * 5, S1, True)
        Xt.Shi = Xt.Shi & M(0, S2 * 3, True) & L(S1, S2 * 3, True) & M(S2 * 3, 0, True) & L(S2 * 3, S1, True)
        Return Xt
    End Function


    ''' <summary>
    ''' Shi is set to an empty string, and Xu holds two horizontal and two vertical lines at the
    ''' thirds of the width.
    ''' </summary>
    Private Function JiuGong() As XArr
        Dim Xt As New XArr
        Dim S1 = Bsize.Width
        Xt.Shi = ""
        Xt.Xu = "M0," & S1 / 3 & "L" & S1 & "," & S1 / 3 & "M0," & S1 / 3 * 2 & "L" & S1 & "," & S1 / 3 * 2 &
                "M" & S1 / 3 & ",0L" & S1 / 3 & "," & S1 & "M" & S1 / 3 * 2 & ",0L" & S1 / 3 * 2 & "," & S1
        Return Xt
    End Function


    Private Function JingZi() As XArr
        Dim Xt As New XArr
        Dim S1 = Bsize.Width
        ' K2 tilts the horizontal third lines. Each starts K2 below its third at the left edge and
        ' ends K2 above it at the right edge, so it rises by 2*K2 across the width. The vertical
        ' lines stay straight.
        Dim K2 As Double = S1 / 2 * Triangle.Tan(3)
        ' A small plus sign of arm 5 at the center.
        Xt.Shi = "M" & S1 / 2 - 5 & "," & S1 / 2 & "L" & S1 / 2 + 5 & "," & S1 / 2 & "M" & S1 / 2 & "," & S1 / 2 - 5 & "L" &
                S1 / 2 & "," & S1 / 2 + 5


        Xt.Xu = "M0," & S1 / 3 + K2 & "L" & S1 & "," & S1 / 3 - K2 & "M0," & S1 / 3 * 2 + K2 & "L" & S1 & "," & S1 / 3 * 2 - K2 &
                "M" & S1 / 3 & ",0L" & S1 / 3 & "," & S1 & "M" & S1 / 3 * 2 & ",0L" & S1 / 3 * 2 & "," & S1
        Return Xt
    End Function


    ''' <summary>
    ''' Unlike the other figures, y values come from Bsize.Height and x values from Bsize.Width.
    ''' With a height of 800, S3 is 100: Shi lines at 100 and 700, and Xu lines at 300 and 500. A t
    ''' outside 0 to 4 leaves Xu unset.
    ''' </summary>
    Private Function Sixian(Optional t As Integer = 0) As XArr
        Dim Xt As New XArr
        Dim S1 = Bsize.Width
        Dim S2 = Bsize.Height
        Dim S3 = S2 / 8
        Dim S4 = S2 / 6
        Dim S5 = S2 / 3
        ' A slanted line crosses the middle with its ends shifted by K2 either way of its base x.
        Dim K2 As Double = S3 * 3 * Triangle.Tan(5)
        Xt.Shi = "M0," & S3 & "L" & S1 & "," & S3 & "M0," & S3 * 7 & "L" & S1 & "," & S3 * 7
        Dim Xu0 = "M0," & S3 * 3 & "L" & S1 & "," & S3 * 3 & "M0," & S3 * 5 & "L" & S1 & "," & S3 * 5
        Select Case t
            Case 0
                Xt.Xu = Xu0

            Case 1
                Xt.Xu = Xu0 & M(S1 / 2 + K2, S3, True) & L(S1 / 2 - K2, S3 * 7, True)
                ' Shi is replaced by a three-sided frame made of the top line, the right edge and
                ' the bottom line, with the left side left open.
                Xt.Shi = M(0, S3, True) & L(S1, S3, True) & L(S1, S3 * 7, True) & L(0, S3 * 7, True)
            Case 2
                ' Two slanted lines, centered S3 to the left and right of the middle.
                Xt.Xu = Xu0 & M(K2 + S1 / 2 - S3, S3, True) & L(S1 / 2 - S3 - K2, S3 * 7, True) &
                                   M(S1 / 2 + S3 + K2, S3, True) & L(S1 / 2 + S3 - K2, S3 * 7, True)
                Xt.Shi = M(0, S3, True) & L(S1, S3, True) & L(S1, S3 * 7, True) & L(0, S3 * 7, True)
            Case 3
                Xt.Xu = Xu0
                Xt.Shi = M(0, S3, True) & L(S1, S3, True) & L(S1, S3 * 7, True) & L(0, S3 * 7, True)
            Case 4
                ' Lines at the thirds of the height, with Shi cleared.
                Xt.Xu = "M0," & S5 & "L" & S1 & "," & S5 & "M0," & S5 * 2 & "L" & S1 & "," & S5 * 2
                Xt.Shi = ""

        End Select
        Return Xt
    End Function


    Private Function BaGua(Optional I As Integer = 0) As XArr
        Dim Xt As New XArr
        Dim S1 = Bsize.Width / 10
        Dim S2 = S1 * 2
        Dim S3 = S1 * 3
        Dim S4 = S1 * 5
        Dim S5 = S1 * 7
        Dim S6 = S1 * 8
        Dim S7 = S1 * 9
        Select Case I
            Case 0
                ' Case 0 Shi: L-shaped marks at the four corners of the square from one to nine
                ' tenths, then a closed octagon with vertices at (3,1), (7,1), (9,3), (9,7),
                ' (7,9), (3,9), (1,7) and (1,3) in tenths. Xu holds grid lines at 3, 5 and 7
                ' tenths in both directions.
                Xt.Shi = M(S1, S2, True) & L(S1, S1, True) & L(S2, S1, True) & M(S6, S1, True) & L(S7, S1, True) &
                            L(S7, S2, True) & M(S7, S6, True) & L(S7, S7, True) & L(S6, S7, True) &
                            M(S2, S7, True) & L(S1, S7, True) & L(S1, S6, True)
                Xt.Shi = Xt.Shi & M(S3, S1, True) & L(S5, S1, True) & L(S7, S3, True) & L(S7, S5, True) & _
                            L(S5, S7, True) & L(S3, S7, True) & L(S1, S5, True) & L(S1, S3, True) & "Z"
                Xt.Xu = M(S3, S1, True) & L(S3, S7, True) & M(S4, S1, True) & L(S4, S7, True) & _
                              M(S5, S1, True) & L(S5, S7, True) & M(S1, S3, True) & L(S7, S3, True) & _
                              M(S1, S4, True) & L(S7, S4, True) & M(S1, S5, True) & L(S7, S5, True)
            Case 1
                ' Case 1 keeps only the corner marks in Shi and moves the octagon into Xu,
                ' together with the grid.
                Xt.Shi = M(S1, S2, True) & L(S1, S1, True) & L(S2, S1, True)
                Xt.Shi = Xt.Shi & M(S6, S1, True) & L(S7, S1, True) &
                            L(S7, S2, True) & M(S7, S6, True) & L(S7, S7, True) & L(S6, S7, True) &
                            M(S2, S7, True) & L(S1, S7, True) & L(S1, S6, True)
                Xt.Xu = M(S3, S1, True) & L(S5, S1, True) & L(S7, S3, True) & L(S7, S5, True) & _
                            L(S5, S7, True) & L(S3, S7, True) & L(S1, S5, True) & L(S1, S3, True) & "Z"
                Xt.Xu = Xt.Xu & M(S3, S1, True) & L(S3, S7, True) & M(S4, S1, True) & L(S4, S7, True) & _
                              M(S5, S1, True) & L(S5, S7, True) & M(S1, S3, True) & L(S7, S3, True) & _
                              M(S1, S4, True) & L(S7, S4, True) & M(S1, S5, True) & L(S7, S5, True)
            Case 2
                Dim R1 As Double = S1 * 4
                Dim A As New Windows.Point(S4, S4)
                Dim B As New Windows.Point(R1 * Triangle.Cos(22.5), R1 * Triangle.Sin(22.5))
                Dim C As New Windows.Point(R1 * Triangle.Cos(67.5), R1 * Triangle.Sin(67.5))
                ' An octagon through the eight ±B and ±C offsets around the center, with R1 set to
                ' four tenths of the width. Case 2 then adds the same rectangle and cross as
                ' Fangyuan case 4, while case 3 adds the line set of Fangyuan case 5.
                Xt.Xu = M(A.X - B.X, A.Y - B.Y, True) & L(A.X - C.X, A.Y - C.Y, True) &
                        L(A.X + C.X, A.Y - C.Y, True) & L(A.X + B.X, A.Y - B.Y, True) &
                        L(A.X + B.X, A.Y + B.Y, True) & L(A.X + C.X, A.Y + C.Y, True) &
                        L(A.X - C.X, A.Y + C.Y, True) & L(A.X - B.X, A.Y + B.Y, True) & "Z"

                Xt.Xu = Xt.Xu & M(A.X - C.X, A.Y - B.Y, True) & L(A.X + C.X, A.Y - B.Y, True) &
                        L(A.X + C.X, A.Y + B.Y, True) & L(A.X - C.X, A.Y + B.Y, True) & "Z" &
                        M(A.X - B.X, A.Y, True) & L(A.X + B.X, A.Y, True) &
                        M(A.X, A.Y - C.Y, True) & L(A.X, A.Y + C.Y, True)
            Case 3
                Dim R1 As Double = S1 * 4
                Dim A As New Windows.Point(S4, S4)
                Dim B As New Windows.Point(R1 * Triangle.Cos(22.5), R1 * Triangle.Sin(22.5))
                Dim C As New Windows.Point(R1 * Triangle.Cos(67.5), R1 * Triangle.Sin(67.5))
                Xt.Xu = M(A.X - B.X, A.Y - B.Y, True) & L(A.X - C.X, A.Y - C.Y, True) &
                        L(A.X + C.X, A.Y - C.Y, True) & L(A.X + B.X, A.Y - B.Y, True) &
                        L(A.X + B.X, A.Y + B.Y, True) & L(A.X + C.X, A.Y + C.Y, True) &
                        L(A.X - C.X, A.Y + C.Y, True) & L(A.X - B.X, A.Y + B.Y, True) & "Z"

                Xt.Xu = Xt.Xu & M(A.X - B.X, A.Y, True) & L(A.X + B.X, A.Y, True) &
                        M(A.X, A.Y - C.Y, True) & L(A.X, A.Y + C.Y, True) &
                        M(A.X - B.X, A.Y - B.Y, True) & L(A.X + B.X, A.Y - B.Y, True) &
                        M(A.X - B.X, A.Y + B.Y, True) & L(A.X + B.X, A.Y + B.Y, True) &
                        M(A.X - C.X, A.Y - C.Y, True) & L(A.X - C.X, A.Y + C.Y, True) &
                        M(A.X + C.X, A.Y - C.Y, True) & L(A.X + C.X, A.Y + C.Y, True)

        End Select
        Return Xt
    End Function


    Private Function BaMou() As XArr
        Dim Xt As New XArr

        ' The ring of 16 points has radius 90% of half the width.
        Dim R1 As Double = Bsize.Width / 2 * 0.9
        Dim Pts As List(Of Windows.Point) = Point16(Bsize, R1)
        Dim S3 As String = ""
        Dim S4 As String = " "
        ' Pts holds 16 points, so i runs over 1, 3, ..., 15 and joins each odd point to the next.
        ' For i = 15, (i+1) Mod 16 wraps to point 0, giving eight separate chords.
        For i = 1 To Pts.Count - 1 Step 2
            S3 &= "M" & Pts(i Mod 16).X & "," & Pts(i Mod 16).Y & "L" & Pts((i + 1) Mod 16).X & "," & Pts((i + 1) Mod 16).Y
        Next
        ' A chord from point 4 to point 12, and a vertical line at the center x spanning the y
        ' values of points 0 and 8.
        S3 &= "M" & Pts(4).X & "," & Pts(4).Y & "L" & Pts(12).X & "," & Pts(12).Y
        S3 &= "M" & Bsize.Width / 2 & "," & Pts(0).Y & "L" & Bsize.Width / 2 & "," & Pts(8).Y
        ' Xu is a closed outline from point 9 through the x values of points 12 and 3, taken on a
        ' level 5 units above point 0's y, then to point 6 and back to point 9.
        S4 = "M" & Pts(9).X & "," & Pts(9).Y & "L" & Pts(12).X & "," & Pts(0).Y - 5 & "L" & Pts(3).X & "," & Pts(0).Y - 5 &
                "L" & Pts(6).X & "," & Pts(6).Y & "L" & Pts(9).X & "," & Pts(9).Y
        Xt.Shi = S3
        Xt.Xu = S4

        Return Xt
    End Function

    ''' <summary>
    ''' Point i sits at angle 11.25 + i*22.5, measured in sixteen equal steps offset by half a step.
    ''' X uses Sin and Y uses Cos. Both coordinates are centered on S.Width/2, so the ring assumes a
    ''' square size.
    ''' </summary>
    Private Function Point16(S As Windows.Size, R As Double) As List(Of Windows.Point)
        Dim Xt As New List(Of Windows.Point)
        For i = 0 To 15
            Dim P As New Windows.Point With {.X = S.Width / 2 + R * Triangle.Sin(11.25 + i * 22.5),
                                             .Y = S.Width / 2 + R * Triangle.Cos(11.25 + i * 22.5)}
            Xt.Add(P)
        Next
        Return Xt
    End Function
End Class
