' Turns the grid style held in Name into an XArr whose Shi, Xu and Xu1 fields hold path text for
' the parts of a square writing grid. Li and Dz are lookup tables: each matches Name against fixed
' labels, calls one builder (passing an integer variant where several labels share a builder), and
' falls back to a fresh XArr for unknown labels. The builders shown either join strings from M and
' L calls on coordinates derived from Bsize.Width, or assign fixed path markup on a 0 to 1024
' square to Np.Content and read back Np.ZoomPath. Only Bsize.Width is read, so every grid here is
' laid out as a square.
Imports CyvoTo
Imports System.Windows
Partial Public Class PathDige
    ''' <summary>
    ''' Picks the builder by exact match on Name. Numbered labels pass their number as the variant,
    ''' for example 方圆3 calls Fangyuan(3), and 米字格/米格 and 两线三格/拼音格 each share one result.
    ''' </summary>
    Function Li() As XArr
        Dim Arr As New XArr, Re As XArr
        Select Case Name
            Case "空白格"
                ' Unlike Case Else, all three fields are set explicitly to empty strings rather
                ' than left as constructed.
                Re = New XArr() With {.Shi = "", .Xu = "", .Xu1 = ""}
            Case "黄金格"
                Re = Huangjin()
            Case "八卦格"
                Re = BaGua(0)
            Case "八卦1"
                Re = BaGua(1)
            Case "八卦2"
                Re = BaGua(2)
            Case "八卦3"
                Re = BaGua(3)
            Case "虚宫格"
                Re = XuGong()
            Case "米字格", "米格"
                Re = Mizi()
            Case "米格1"
                Re = Mizi(1)
            Case "米格2"
                Re = Mizi(2)
            Case "米格3"
                Re = Mizi(3)
            Case "田字格"
                Re = Mizi(4)
            Case "田格2"
                Re = Mizi(5)
            Case "小米格"
                Re = XiaoMi()
            Case "方圆格"
                Re = Fangyuan()
            Case "方圆1"
                Re = Fangyuan(1)
            Case "方圆2"
                Re = Fangyuan(2)
            Case "方圆3"
                Re = Fangyuan(3)
            Case "方圆4"
                Re = Fangyuan(4)
            Case "方圆5"
                Re = Fangyuan(5)
            Case "方圆6"
                Re = Fangyuan(6)
            Case "方圆7"
                Re = Fangyuan(7)
            Case "回字格"
                Re = HuiZi()
            Case "回字1"
                Re = HuiZi(1)
            Case "回字2"
                Re = HuiZi(2)
            Case "回字3"
                Re = HuiZi(3)
            Case "回字4"
                Re = HuiZi(4)
            Case "回字5"
                Re = HuiZi(5)
            Case "菱形格"
                Re = Ling()
            Case "菱形1"
                Re = Ling(1)
            Case "菱形2"
                Re = Ling(2)
            Case "菱形3"
                Re = Ling(3)
            Case "钻石格"
                Re = Ling(4)
            Case "钻石1"
                Re = Ling(5)
            Case "钻石2"
                Re = Ling(6)
            Case "钻石3"
                Re = Ling(7)
            Case "四线三格"
                Re = Sixian()
            Case "拼音中心"
                Re = Sixian(1)
            Case "拼音约束"
                Re = Sixian(2)
            Case "_拼音约束"
                Re = Sixian(20)
            Case "九宫格"
                Re = JiuGong()
            Case "井字格"
                Re = JingZi()
            Case "拼音界限"
                Re = Sixian(3)
            Case "两线三格", "拼音格"
                Re = Sixian(4)
            Case "八眸格"
                Re = BaMou()
            Case "中线格"
                Re = ZhongXian()
            Case "TiXingGe"
                Re = Ti()
            Case "Ti42Ge"
                Re = Ti42()
            Case "XiaoMiGongGe"
                Re = XiaoMiGong()
            Case "ZhongZiGe"
                Re = ZhongZiGe()
            Case "JiuGongXu2Ge"
                Re = JiuGongGe_Xu2()
            Case "shiliugong_Ge"
                Re = shiliugong()
            Case "DZ200329_1_Ge"
                Re = DZ200329_1_Ge()
            Case "DZ200329_2_Ge"
                Re = DZ200329_2_Ge()
            ' Returns the untouched Arr, so an unrecognised Name gives a new XArr instead of
            ' Nothing.
            Case Else
                Re = Arr
        End Select
        Return Re
    End Function
    ''' <summary>
    ''' Covers only the builders with Latin-script labels. Its keys "Ti42" and "shiliugongGe" differ
    ''' from Li's "Ti42Ge" and "shiliugong_Ge", so those two builders are reached through different
    ''' Name values in each function.
    ''' </summary>
    Function Dz() As XArr
        Dim Arr As New XArr, Re As XArr
        Select Case Name

            Case "TiXingGe"
                Re = Ti()
            Case "Ti42"
                Re = Ti42()
            Case "XiaoMiGongGe"
                Re = XiaoMiGong()
            Case "ZhongZiGe"
                Re = ZhongZiGe()
            Case "JiuGongXu2Ge"
                Re = JiuGongGe_Xu2()
            Case "shiliugongGe"
                Re = shiliugong()
            Case "DZ200329_1_Ge"
                Re = DZ200329_1_Ge()
            Case "DZ200329_2_Ge"
                Re = DZ200329_2_Ge()
            Case Else
                Re = Arr
        End Select
        Return Re
    End Function
    Private Function DZ200329_2_Ge() As XArr
        Dim Arr As New XArr, S As String
        ' Full grid lines at 316 and 705 each way, plus centre lines at 512 cut into four pieces,
        ' with gaps at 126–190, 480–544 and 834–898 and a 16-unit margin at both ends.
        S = "M 316 158 L 316 866 M 705 158 L 705 866 M 158 316 L 866 316 M 158 705 L 866 705 M 512 16 L 512 126 M 512 190 L 512 480 M 512 544 L 512 834 M 512 898 L 512 1008 M 16 512 L 126 512 M 190 512 L 480 512 M 544 512 L 834 512 M 898 512 L 1008 512"


        ' Nsize is set once, before the first Content, and is not reassigned for the two later
        ' strings in this method.
        Np.Nsize = New System.Drawing.Size(CInt(Bsize.Width), CInt(Bsize.Width))
        Np.Content = S
        Arr.Xu = Np.ZoomPath

        ' Four L-shaped corner brackets, each running 158 units along both edges from a corner of
        ' the 1024 square.
        S = "M 158 0 L 158 158 L 0 158 M 866 0 L 866 158 L 1024 158 M 0 866 L 158 866 L158 1024 M 1024 866 L 866 866 L 866 1024"
        Np.Content = S
        Arr.Xu1 = Np.ZoomPath

        ' Each arc runs from a point to a point one unit away with the large-arc flag set, so it
        ' traces almost a whole circle of radius 16, and Z closes it into a dot.
        S = "M 142 512 A 16 16 360 1 1 142 513 Z M 850 512 A 16 16 360 1 1 850 513 Z M 496 512 A 16 16 360 1 1 496 513 Z M 496 158 A 16 16 360 1 0 496 157 Z M 496 866 A 16 16 360 1 0 496 865 Z"
        Np.Content = S
        Arr.Shi = Np.ZoomPath


        Return Arr
    End Function
    ''' <summary>
    ''' Full-length lines at 316 and 705 go to Xu and a short centre cross spanning 158 to 866 goes
    ''' to Xu1. Shi is not assigned.
    ''' </summary>
    Private Function DZ200329_1_Ge() As XArr
        Dim Arr As New XArr, S As String
        S = "M 316 0 L 316 1024 M 705 0 L 705 1024 M 0 316 L 1024 316 M 0 705 L 1024 705"

        Np.Nsize = New System.Drawing.Size(CInt(Bsize.Width), CInt(Bsize.Width))
        Np.Content = S
        Arr.Xu = Np.ZoomPath

        S = " M 158 512 L 866 512 M 512 158 L 512 866 "
        Np.Content = S
        Arr.Xu1 = Np.ZoomPath
        Return Arr

    End Function
    ''' <summary>
    ''' T selects which lines go to Shi and which to Xu. Any T other than 0 to 5 returns an XArr
    ''' with no field assigned.
    ''' </summary>
    Private Function Mizi(Optional ByVal T As Integer = 0) As XArr
        Dim Arr As New XArr, A As Double, B As Double, Tan As Double
        A = Bsize.Width
        B = A / 4
        ' Half the width times Triangle.Tan(3). Cases 2 and 3 use it to tilt the horizontal line.
        Tan = A / 2 * Triangle.Tan(3)
        Select Case T
            Case 0
                ' With Width 400, B is 100, so the cross runs from (200,0) to (200,400) and from
                ' (0,200) to (400,200), while the diagonals go to Xu.
                Arr.Shi = M(B * 2, 0, True) + L(B * 2, B * 4, True) + M(0, B * 2, True) + L(B * 4, B * 2, True)
                Arr.Xu = M(0, 0, True) + L(A, A, True) + M(A, 0, True) + L(0, A, True)
            Case 1
                Arr.Xu = M(B * 2, 0, True) + L(B * 2, B * 4, True) + M(0, B * 2, True) + L(B * 4, B * 2, True) + M(0, 0, True) + L(A, A, True) + M(A, 0, True) + L(0, A, True)
            Case 2
                ' The horizontal starts Tan below the middle on the left and ends Tan above it on
                ' the right, so it rises across the square.
                Arr.Shi = M(B * 2, 0, True) + L(B * 2, B * 4, True) + M(0, B * 2 + Tan, True) + L(B * 4, B * 2 - Tan, True)
                Arr.Xu = M(0, 0, True) + L(A, A, True) + M(A, 0, True) + L(0, A, True)
            Case 3
                Arr.Xu = M(B * 2, 0, True) + L(B * 2, B * 4, True) + M(0, B * 2 + Tan, True) + L(B * 4, B * 2 - Tan, True) + M(0, 0, True) + L(A, A, True) + M(A, 0, True) + L(0, A, True)
            ' Centre cross only, in Shi. Case 5 puts the same cross in Xu instead.
            Case 4
                Arr.Shi = M(B * 2, 0, True) + L(B * 2, B * 4, True) + M(0, B * 2, True) + L(B * 4, B * 2, True)
            Case 5
                Arr.Xu = M(B * 2, 0, True) + L(B * 2, B * 4, True) + M(0, B * 2, True) + L(B * 4, B * 2, True)
        End Select
        Return Arr
    End Function
    Private Function Ling(Optional ByVal I As Integer = 0) As XArr
        Dim Arr As New XArr, A As Double, B As Double, C As Double, L2 As Point, L3 As Point
        A = Bsize.Width
        B = A / 2
        ' Shape radius is the half-width times 0.618. With Width 400, B is 200 and C is 123.6.
        C = B * 0.618
        Select Case I
            Case 0
                ' Diamond with tips C from the centre: (76.4,200), (200,76.4), (323.6,200),
                ' (200,323.6) when Width is 400.
                Arr.Xu = M(B - C, B, True) + L(B, B - C, True) + L(B + C, B, True) + L(B, B + C, True) + "Z" + M(0, B, True) + L(A, B, True) + M(B, 0, True) + L(B, A, True)
            Case 1
                ' Same diamond, but the side tips sit at B/2 and 3B/2 (100 and 300 for Width 400),
                ' so it is wider than tall.
                Arr.Xu = M(B / 2, B, True) + L(B, B - C, True) + L(B / 2 * 3, B, True) + L(B, B + C, True) + "Z" + M(0, B, True) + L(A, B, True) + M(B, 0, True) + L(B, A, True)
            Case 2
                L2 = New Point(B, B)
                L3 = New Point(C * Triangle.Cos(60), C * Triangle.Sin(60))

                ' Hexagon with side points at B±C and the other four corners offset by L3 from the
                ' centre, giving flat top and bottom edges.
                Arr.Xu = M(B - C, B, True) + L(B - L3.X, B - L3.Y, True) + L(B + L3.X, B - L3.Y, True) + L(B + C, B, True) + L(B + L3.X, B + L3.Y, True) + L(B - L3.X, B + L3.Y, True) + "Z" + M(0, B, True) + L(A, B, True) + M(B, 0, True) + L(B, A, True)
            Case 3
                L2 = New Point(B, B)
                L3 = New Point(C * Triangle.Cos(30), C * Triangle.Sin(30))

                ' Hexagon rotated so its points lie on the vertical axis at B±C, with side edges
                ' at B±L3.X.
                Arr.Xu = M(B, B - C, True) + L(B + L3.X, B - L3.Y, True) + L(B + L3.X, B + L3.Y, True) + L(B, B + C, True) + L(B - L3.X, B + L3.Y, True) + L(B - L3.X, B - L3.Y, True) + "Z" + M(0, B, True) + L(A, B, True) + M(B, 0, True) + L(B, A, True)
            Case 4
                L2 = New Point(C / 2, C / 2)
                L3 = New Point(C, C * Triangle.Tan(45))

                ' Five-sided gem outline: side tips at B±C, top corners at B±C/2, and a single
                ' bottom point at (B, B+C).
                Arr.Xu = M(B - C, B, True) + L(B - L2.X, B - L2.Y, True) + L(B + L2.X, B - L2.Y, True) + L(B + C, B, True) + L(B, B + C, True) + "Z" + M(0, B, True) + L(A, B, True) + M(B, 0, True) + L(B, A, True)
            Case 5
                L2 = New Point(C / 2, C / 2)
                L3 = New Point(C, C * Triangle.Tan(45))

                ' Adds two lines from the top corners down to the centre as facet lines.
                Arr.Xu = M(B - C, B, True) + L(B - L2.X, B - L2.Y, True) + L(B + L2.X, B - L2.Y, True) + L(B + C, B, True) + L(B, B + C, True) + "Z" + M(0, B, True) + L(A, B, True) + M(B, 0, True) + L(B, A, True) + M(B - L2.X, B - L2.Y, True) + L(B, B, True) + L(B + L2.X, B - L2.Y, True)
            Case 6
                Dim D As Double, P As Double
                D = C
                ' P lifts the whole gem by a fifth of its radius. With Width 400, P is 24.72, so
                ' the side tips sit at y 175.28.
                P = D / 5
                L2 = New Point(D / 2, D / 2)
                L3 = New Point(D, D * Triangle.Tan(45))

                Arr.Xu = M(B - D, B - P, True) + L(B - L2.X, B - L2.Y - P, True) + L(B + L2.X, B - L2.Y - P, True) + L(B + D, B - P, True) + L(B, B + D - P, True) + "Z" + M(0, B, True) + L(A, B, True) + M(B, 0, True) + L(B, A, True)
            Case 7
                Dim D As Double, P As Double
                D = C
                P = D / 5
                L2 = New Point(D / 2, D / 2)
                L3 = New Point(D, D * Triangle.Tan(45))

                Arr.Xu = M(B - D, B - P, True) + L(B - L2.X, B - L2.Y - P, True) + L(B + L2.X, B - L2.Y - P, True) + L(B + D, B - P, True) + L(B, B + D - P, True) + "Z" + M(0, B, True) + L(A, B, True) + M(B, 0, True) + L(B, A, True) + M(B - L2.X, B - L2.Y - P, True) + L(B, B - P, True) + L(B + L2.X, B - L2.Y - P, True)
                ' Adds the horizontal girdle line across the shifted side tips, appended after the
                ' facet lines.
                Arr.Xu = Arr.Xu + M(B - D, B - P, True) + L(B + D, B - P, True)


        End Select
        Return Arr

    End Function

    ''' <summary>
    ''' Builds a centred square from B to 3B on each axis, with variants adding the centre cross and
    ''' diagonals to Xu or Shi.
    ''' </summary>
    Private Function HuiZi(Optional ByVal T As Integer = 0) As XArr
        Dim Arr As New XArr, A As Double, B As Double
        A = Bsize.Width
        B = A / 4
        Select Case T
            Case 0
                ' With Width 400, B is 100, so the square runs from (100,100) to (300,300).
                Arr.Xu = M(B, B, True) + L(B * 3, B, True) + L(B * 3, B * 3, True) + L(B, B * 3, True) + "Z"
            Case 1
                Arr.Xu = M(B, B, True) + L(B * 3, B, True) + L(B * 3, B * 3, True) + L(B, B * 3, True) + "Z"
                Arr.Shi = M(B * 2, 0, True) + L(B * 2, B * 4, True) + M(0, B * 2, True) + L(B * 4, B * 2, True)
            Case 2
                Arr.Xu = M(B, B, True) + L(B * 3, B, True) + L(B * 3, B * 3, True) + L(B, B * 3, True) + "Z" + M(B * 2, 0, True) + L(B * 2, B * 4, True) + M(0, B * 2, True) + L(B * 4, B * 2, True)
            Case 3
                Arr.Xu = M(B, B, True) + L(B * 3, B, True) + L(B * 3, B * 3, True) + L(B, B * 3, True) + "Z"
                ' The square stays in Xu while the cross and both diagonals go to Shi. Case 4 puts
                ' all of them in Xu.
                Arr.Shi = M(B * 2, 0, True) + L(B * 2, B * 4, True) + M(0, B * 2, True) + L(B * 4, B * 2, True) + M(0, 0, True) + L(A, A, True) + M(A, 0, True) + L(0, A, True)
            Case 4
                Arr.Xu = M(B, B, True) + L(B * 3, B, True) + L(B * 3, B * 3, True) + L(B, B * 3, True) + "Z" + M(B * 2, 0, True) + L(B * 2, B * 4, True) + M(0, B * 2, True) + L(B * 4, B * 2, True) + M(0, 0, True) + L(A, A, True) + M(A, 0, True) + L(0, A, True)
            Case 5
                ' Flattened box from 1.5B to 2.5B vertically (150 to 250 for Width 400), full B to
                ' 3B wide, plus the centre cross.
                Arr.Xu = M(B, B * 3 / 2, True) + L(B * 3, B * 3 / 2, True) + L(B * 3, B * 5 / 2, True) + L(B, B * 5 / 2, True) + "Z" + M(B * 2, 0, True) + L(B * 2, B * 4, True) + M(0, B * 2, True) + L(B * 4, B * 2, True)
        End Select
        Return Arr
    End Function

End Class
