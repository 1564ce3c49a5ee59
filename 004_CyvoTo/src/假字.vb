' Draws a grid of small circles onto a 1024-pixel bitmap, evaluates and samples quadratic and
' cubic Bézier curves, finds the circle through three points, and rotates a rectangle about its
' centre to get its bounding box. The two Bézier samplers keep their input points in fields. Each
' steps a parameter from 0 toward 1 in increments of 0.002 and hands the collected points to
' subscribers through events instead of return values, so handlers must be attached before the
' sampling method is called. The rectangle code turns the corners into polar form, rotates them by
' adding to each angle, and converts them back before taking axis-aligned bounds.
Imports System.Windows.Media.Media3D
Imports System.Management
Imports System.Windows
Imports System.Security.Cryptography
Imports Point = System.Windows.Point

Namespace CyvoTo
    Public Class 假字
        Public Function 算子(字 As String, 字体 As Windows.Media.FontFamily, 字号 As Single, 颜色 As System.Drawing.Color) As Bitmap
            LiToIn(字)
            LiToIn(mFont.Name(字体))

            ' 1024 / 字号 is floating division rounded to Integer, so 字号 = 16 gives a 64-pixel step
            ' and 16 × 16 circles. A 字号 of zero overflows the conversion, and a 字号 above 2048
            ' rounds the step to 0, after which neither loop advances.
            Dim I As Integer = 1024 / 字号

            Dim x As Integer = 0
            Dim y As Integer = 0

            Dim B As New Bitmap(1024, 1024)
            Dim G As Graphics = Graphics.FromImage(B)

            Dim M As New System.Drawing.Pen(颜色)


            ' The outer loop walks columns and the inner loop walks rows. y is reset after each
            ' column so every column starts at the top edge, and each circle is a 10-pixel outline
            ' whose top-left corner sits on the grid point.
            Do Until x >= 1024
                Do Until y >= 1024
                    Dim c = 10
                    G.DrawEllipse(M, x, y, c, c)
                    y += I
                Loop

                y = 0
                x += I
            Loop


            Dim X1 As Integer

            Dim Y1 As Integer

            For X1 = 0 To 1023 Step I
                For Y1 = 0 To 1023 Step I
                Next
            Next

            ' Only the pen and Graphics are released here; the returned bitmap is the caller's to
            ' dispose.
            M.Dispose()
            G.Dispose()
            Return B
        End Function

        ''' <summary>
        ''' Parses the first two characters as an integer, so a string shorter than two characters
        ''' makes Substring throw.
        ''' </summary>
        Private Function ToIn(srcText As String) As Integer
            Return Integer.Parse(srcText.Substring(0, 2), Globalization.NumberStyles.Integer)
        End Function

        ''' <summary>
        ''' Starts at 5 and adds one value per character. Each character reaches ToIn on its own, so
        ''' the parse throws and the catch keeps the default of 1, making the result 5 plus the
        ''' length; for example "abc" gives 8.
        ''' </summary>
        Private Function LiToIn(S As String) As Integer
            Dim I As Integer = 5
            For C = 1 To S.Length
                Dim Temp_Int As Integer = 1
                Try
                    Dim Temp_Text As String = Mid(S, C, 1)
                    Temp_Int = ToIn(Temp_Text)


                Catch ex As Exception

                End Try

                I += Temp_Int
            Next

            Return I
        End Function

    End Class
    Public Class 贝塞尔
        ''' <summary>
        ''' Evaluates a quadratic Bézier at t. With t = 0.5, start (0,0), end (10,0) and control
        ''' (5,10), the weights 0.25, 0.5 and 0.25 give (5,5).
        ''' </summary>
        Public Shared Function 某点(ByVal t As Single, ByVal 起点 As Point, ByVal 终点 As Point, ByVal 控制点 As Point) As Point
            Dim aPoint As Point = New Point(0, 0)
            aPoint.X = (1 - t) * (1 - t) * 起点.X + 2 * t * (1 - t) * 控制点.X + t * t * 终点.X
            aPoint.Y = (1 - t) * (1 - t) * 起点.Y + 2 * t * (1 - t) * 控制点.Y + t * t * 终点.Y
            Return aPoint
        End Function
        ''' <summary>
        ''' Inverts the quadratic formula at t = 0.5, which reduces to 2·顶点 − (起点 + 终点)/2. Vertex
        ''' (5,5) between (0,0) and (10,0) gives control (5,10), so the curve passes through the
        ''' given vertex at its midpoint.
        ''' </summary>
        Public Shared Function 控制点(ByVal 顶点 As Point, ByVal 起点 As Point, ByVal 终点 As Point) As Point
            Dim aPoint As Point = New Point(0, 0)
            Dim t As Single = 0.5
            aPoint.X = (顶点.X - (1 - t) * (1 - t) * 起点.X - t * t * 终点.X) / (2 * t * (1 - t))
            aPoint.Y = (顶点.Y - (1 - t) * (1 - t) * 起点.Y - t * t * 终点.Y) / (2 * t * (1 - t))
            Return aPoint
        End Function
        ''' <summary>
        ''' Reflects P1 through P0 as 2·P0 − P1; for example P1 (1,2) about P0 (3,3) gives (5,4).
        ''' </summary>
        Private Shared Function 对称点(ByVal P1 As Point, ByVal P0 As Point) As Point
            Dim V1 As Windows.Vector = P1
            Dim V0 As Windows.Vector = P0
            Return V0 + V0 - V1
        End Function
        ''' <summary>
        ''' Keeps the caller's list itself rather than a copy, so changes made to that list later
        ''' are used by the next 贝塞尔 call.
        ''' </summary>
        Public Class 综合

            Private Pli As New List(Of Point)
            ''' <summary>
            ''' Holds the segments cut from Pli, each with one to four points; it is rebuilt on
            ''' every call.
            ''' </summary>
            Private P3B As New List(Of List(Of Point))
            Private 点集 As New List(Of Point)

            Public Event 返回点集(ByVal 集 As List(Of Point))
            Public Event 返回曲线(ByVal P As String)
            Public Event 返回全部(ByVal 集 As List(Of Point), ByVal P As String)

            Public Sub New(ByVal P As List(Of Point))
                Pli = P
            End Sub
            Public Sub 贝塞尔(ByVal B As 笔势字.点类型)
                Try
                    P3B.Clear()
                    ' Up to three points form a single segment. A longer list is cut into cubic
                    ' pieces that share endpoints, and the last piece may be shorter.
                    Select Case Pli.Count
                        Case 1
                            Dim c1 As New List(Of Point)
                            c1.Add(Pli(0))
                            P3B.Add(c1)
                        Case 2
                            Dim c2 As New List(Of Point)
                            c2.Add(Pli(0))
                            c2.Add(Pli(1))
                            P3B.Add(c2)
                        Case 3
                            Dim c3 As New List(Of Point)
                            c3.Add(Pli(0))
                            c3.Add(Pli(1))
                            c3.Add(Pli(2))
                            P3B.Add(c3)
                        Case 0
                        Case Else
                            For I = 1 To Pli.Count - 1 Step 3
                                Dim cI As New List(Of Point)
                                cI.Add(Pli(I - 1))
                                cI.Add(Pli(I))
                                If I < Pli.Count - 1 Then
                                    cI.Add(Pli(I + 1))
                                End If
                                If I < Pli.Count - 2 Then
                                    cI.Add(Pli(I + 2))
                                End If
                                P3B.Add(cI)
                            Next

                    End Select

                    ' Only these two point types produce output; any other value builds the
                    ' segments but raises no event.
                    Select Case B
                        Case 笔势字.点类型.圆点
                            点集.Clear()
                            For Each T1 In P3B
                                Dim I As Single = 0
                                ' Each segment yields about 500 samples. Single accumulation of
                                ' 0.002 stops just short of t = 1, so a segment's endpoint appears
                                ' only as the next segment's start. A one-point segment adds the
                                ' same point about 500 times.
                                Do While I < 1.0F
                                    Select Case T1.Count
                                        Case 0
                                        Case 1
                                            点集.Add(T1(0))
                                        Case 2
                                            Dim P1 As Point = GetBezierPoint1(I, T1)
                                            点集.Add(P1)
                                        Case 3
                                            Dim P2 As Point = GetBezierPoint2(I, T1)
                                            点集.Add(P2)
                                        Case Else
                                            Dim P3 As Point = GetBezierPoint3(I, T1)
                                            点集.Add(P3)
                                    End Select
                                    I += 0.002
                                Loop
                            Next


                            RaiseEvent 返回点集(点集)

                        Case 笔势字.点类型.虚线
                            Dim 代码文 As String
                            点集.Clear()
                            代码文 = "F1"
                            For Each T1 In P3B
                                Dim I As Single = 0
                                Do While I < 1.0F
                                    Select Case T1.Count
                                        Case 0
                                        Case 1
                                            点集.Add(T1(0))
                                        Case 2
                                            Dim P1 As Point = GetBezierPoint1(I, T1)
                                            点集.Add(P1)
                                        Case 3
                                            Dim P2 As Point = GetBezierPoint2(I, T1)
                                            点集.Add(P2)
                                        Case Else
                                            Dim P3 As Point = GetBezierPoint3(I, T1)
                                            点集.Add(P3)
                                    End Select
                                    I += 0.002
                                Loop
                                Select Case T1.Count
                                    Case 2
                                        代码文 &= "M" & T1(0).ToString & " L" & T1(1).ToString
                                    Case 3
                                        代码文 &= "M" & T1(0).ToString & " Q" & T1(1).ToString & " " & T1(2).ToString
                                    Case 0

                                    Case 1

                                    Case Else
                                        代码文 &= "M" & T1(0).ToString & " C" & T1(1).ToString & " " & T1(2).ToString & " " & T1(3).ToString
                                End Select

                            Next

                            ' The same 点集 list object is passed each time and is cleared on the
                            ' next call, so a subscriber that keeps the list sees it refilled.
                            RaiseEvent 返回全部(点集, 代码文)


                    End Select

                Catch ex As Exception
                    ' On any exception the error goes to Trace and no event is raised for that
                    ' call.
                    Trace.WriteLine(ex.ToString)
                End Try
            End Sub
            ''' <summary>
            ''' Linear interpolation between the first two points, e.g. T = 0.25 from (0,0) to (8,4)
            ''' gives (2,1).
            ''' </summary>
            Private Function GetBezierPoint1(ByVal T As Single, ByVal Points As List(Of Point)) As Point
                Dim AryVectors(Points.Count - 1) As Windows.Vector
                For I As Integer = 0 To Points.Count - 1
                    AryVectors(I) = Points.Item(I)
                Next
                GetBezierPoint1 = (1 - T) * AryVectors(0) + T * AryVectors(1)
            End Function

            Private Function GetBezierPoint2(ByVal T As Single, ByVal Points As List(Of Point)) As Point
                Dim AryVectors(Points.Count - 1) As Windows.Vector
                For I As Integer = 0 To Points.Count - 1
                    AryVectors(I) = Points.Item(I)
                Next
                ' Quadratic Bernstein form using the first three points.
                GetBezierPoint2 = Math.Pow(1 - T, 2) * AryVectors(0) + 2 * T * (1 - T) * AryVectors(1) + Math.Pow(T, 2) * AryVectors(2)
            End Function
            Private Function GetBezierPoint3(ByVal T As Single, ByVal Points As List(Of Point)) As Point
                Dim AryVectors(Points.Count - 1) As Windows.Vector
                For I As Integer = 0 To Points.Count - 1
                    AryVectors(I) = Points.Item(I)
                Next
                ' Cubic Bernstein form using the first four points; at T = 0.5 the weights are
                ' 1/8, 3/8, 3/8 and 1/8.
                GetBezierPoint3 = Math.Pow(1 - T, 3) * AryVectors(0) + 3 * T * Math.Pow(1 - T, 2) * AryVectors(1) + 3 * Math.Pow(T, 2) * (1 - T) * AryVectors(2) + Math.Pow(T, 3) * AryVectors(3)
            End Function
        End Class
        Public Class 三次
            ''' <summary>
            ''' Doubles as the loop counter in 贝塞尔点采集, so after a call it holds the last value that
            ''' reached 1.
            ''' </summary>
            Public Property Time As Single = 0
            Public Property Points As Point()

            Public Event 返回点集(ByVal 集 As List(Of Point))

            Dim 点集 As New List(Of Point)
            Public Sub New(ByVal 点组() As Point)
                Points = 点组
            End Sub
            ''' <summary>
            ''' Samples the whole curve in about 500 steps and delivers the points only through
            ''' 返回点集.
            ''' </summary>
            Public Sub 贝塞尔点采集()
                ' 点集 is cleared on each call, so the event carries only this call's points.
                点集.Clear()
                Time = 0
                Do While Time < 1.0F
                    Dim p As Point = GetBezierPoint(Time)
                    点集.Add(p)
                    Time += 0.002
                Loop

                RaiseEvent 返回点集(点集)
            End Sub
            Public Function GetBezierPoint(ByVal T As Single) As Point
                ' Points needs at least four entries, otherwise the cubic formula indexes past the
                ' array; entries beyond four are ignored.
                Dim AryVectors(Points.Length - 1) As Windows.Vector
                For I As Integer = 0 To Points.Length - 1
                    AryVectors(I) = Points(I)
                Next
                GetBezierPoint = Math.Pow(1 - T, 3) * AryVectors(0) + 3 * T * Math.Pow(1 - T, 2) * AryVectors(1) + 3 * Math.Pow(T, 2) * (1 - T) * AryVectors(2) + Math.Pow(T, 3) * AryVectors(3)
            End Function
        End Class

    End Class

    Public Class 圆形
        Public Class 圆
            Public Property 圆心 As New Point(0, 0)
            Public Property 半径 As Single = 1
            Public Property 填充 As System.Windows.Media.Color = Windows.Media.Colors.Black
        End Class
        ''' <summary>
        ''' Uses the determinant form of the circle through three points. For (0,0), (2,0) and
        ''' (0,2), A = 4, B = −8, C = −8 and D = 0, giving centre (1,1) and radius √2. Collinear
        ''' points make A zero, and the Single divisions then yield infinity or NaN instead of
        ''' throwing.
        ''' </summary>
        Public Shared Function 三点求圆心(P1 As Point, P2 As Point, P3 As Point) As 圆
            Dim aTemp As New 圆
            Dim A As Single = P1.X * (P2.Y - P3.Y) - P1.Y * (P2.X - P3.X) + P2.X * P3.Y - P3.X * P2.Y
            Dim B As Single = (P1.X * P1.X + P1.Y * P1.Y) * -(P2.Y - P3.Y) + (P2.X * P2.X + P2.Y * P2.Y) * (P1.Y - P3.Y) + (P3.X * P3.X + P3.Y * P3.Y) * (P2.Y - P1.Y)
            Dim C As Single = (P1.X * P1.X + P1.Y * P1.Y) * (P2.X - P3.X) + (P2.X * P2.X + P2.Y * P2.Y) * (P3.X - P1.X) + (P3.X * P3.X + P3.Y * P3.Y) * (P1.X - P2.X)
            Dim D As Single = (P1.X * P1.X + P1.Y * P1.Y) * (P3.X * P2.Y - P2.X * P3.Y) + (P2.X * P2.X + P2.Y * P2.Y) * (P1.X * P3.Y - P3.X * P1.Y) + (P3.X * P3.X + P3.Y * P3.Y) * (P2.X * P1.Y - P1.X * P2.Y)
            aTemp.圆心 = New Point(-B / (2 * A), -C / (2 * A))
            aTemp.半径 = Math.Sqrt((B * B + C * C - 4 * A * D) / (4 * A * A))
            Return aTemp
        End Function
    End Class

    Public Class 矩形
        Public Class 极坐标组
            Public Property 右上 As New 数据.坐标.极
            Public Property 左上 As New 数据.坐标.极
            Public Property 左下 As New 数据.坐标.极
            Public Property 右下 As New 数据.坐标.极
            ''' <summary>
            ''' Adds a to the stored angles themselves, so repeated calls accumulate. The returned
            ''' 直角坐标 leaves 中心 at its default (0,0).
            ''' </summary>
            Public Function Add(a As Double) As 直角坐标
                右上.角度 += a
                左上.角度 += a
                左下.角度 += a
                右下.角度 += a
                Dim B As New 直角坐标
                B.右上 = 数据.坐标.直坐标(右上)
                B.左上 = 数据.坐标.直坐标(左上)
                B.左下 = 数据.坐标.直坐标(左下)
                B.右下 = 数据.坐标.直坐标(右下)
                Return B
            End Function
        End Class
        Public Class 直角坐标
            Public Property 中心 As New Point(0, 0)
            Public Property 右上 As New Point(0, 0)
            Public Property 左上 As New Point(0, 0)
            Public Property 左下 As New Point(0, 0)
            Public Property 右下 As New Point(0, 0)
            ''' <summary>
            ''' Translates the centre and all four corners by the same offset m.
            ''' </summary>
            Public Sub 挪动(m As Windows.Point)
                中心 = New Windows.Point(中心.X + m.X, 中心.Y + m.Y)
                右上 = New Windows.Point(右上.X + m.X, 右上.Y + m.Y)
                左上 = New Windows.Point(左上.X + m.X, 左上.Y + m.Y)
                左下 = New Windows.Point(左下.X + m.X, 左下.Y + m.Y)
                右下 = New Windows.Point(右下.X + m.X, 右下.Y + m.Y)
            End Sub
            ''' <summary>
            ''' Takes the minimum and maximum of the four corners after sorting; corners (±1, ±1)
            ''' give Rect(−1, −1, 2, 2).
            ''' </summary>
            Public Function 区域() As Windows.Rect
                Dim X As New List(Of Double)
                X.Add(右上.X)
                X.Add(左上.X)
                X.Add(左下.X)
                X.Add(右下.X)
                X.Sort()
                Dim Y As New List(Of Double)
                Y.Add(右上.Y)
                Y.Add(左上.Y)
                Y.Add(左下.Y)
                Y.Add(右下.Y)
                Y.Sort()
                Dim B As New System.Windows.Rect
                B.X = X(0)
                B.Y = Y(0)
                B.Width = X(X.Count - 1) - B.X
                B.Height = Y(Y.Count - 1) - B.Y
                Return B
            End Function
        End Class
        ''' <summary>
        ''' Places the corners of r around the origin, so r.X and r.Y are not used; width 4 and
        ''' height 2 give corners (±2, ±1). They are then converted to polar form and rotated
        ''' together by A.
        ''' </summary>
        Public Shared Function 旋转(r As System.Windows.Rect, A As Double) As 直角坐标
            Dim B As New 极坐标组
            Dim b0 As New 直角坐标
            b0.右上 = New Windows.Point(r.Width / 2, r.Height / 2)
            b0.左上 = New Windows.Point(-r.Width / 2, r.Height / 2)
            b0.左下 = New Windows.Point(-r.Width / 2, -r.Height / 2)
            b0.右下 = New Windows.Point(r.Width / 2, -r.Height / 2)
            B.右上 = CyvoTo.数据.坐标.极坐标(b0.右上)
            B.右下 = CyvoTo.数据.坐标.极坐标(b0.右下)
            B.左上 = CyvoTo.数据.坐标.极坐标(b0.左上)
            B.左下 = CyvoTo.数据.坐标.极坐标(b0.左下)
            Return B.Add(A)
        End Function
        ''' <summary>
        ''' Returns the axis-aligned bounds of r rotated by a, centred on the origin.
        ''' </summary>
        Public Shared Function 区域(r As System.Windows.Rect, a As Double) As System.Windows.Rect
            Dim b0 As New 直角坐标
            Return 旋转(r, a).区域()
        End Function
        ''' <summary>
        ''' Each field keeps −1000 when its conversion throws, as with NaN or infinity; Rect.Empty
        ''' therefore gives "-1000,-1000,-1000,-1000". CType rounds half to even, so Rect(1.5, 2.5,
        ''' 10, 3) gives "2,2,10,3".
        ''' </summary>
        Public Shared Function 输出整型(R As System.Windows.Rect) As String
            Dim Temp_Left As Integer = -1000
            Dim Temp_Top As Integer = -1000
            Dim Temp_Width As Integer = -1000
            Dim Temp_Height As Integer = -1000
            Try
                Temp_Left = CType(R.X, Integer)
            Catch ex As Exception
            End Try

            Try
                Temp_Top = CType(R.Y, Integer)
            Catch ex As Exception
            End Try

            Try
                Temp_Width = CType(R.Width, Integer)
            Catch ex As Exception
            End Try

            Try
                Temp_Height = CType(R.Height, Integer)
            Catch ex As Exception
            End Try

            Return Temp_Left & "," & Temp_Top & "," & Temp_Width & "," & Temp_Height
        End Function
    End Class
End Namespace
