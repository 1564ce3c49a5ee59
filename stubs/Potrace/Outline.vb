' Stand-in for the potrace tracers: not potrace. It binarises a bitmap and follows the borders of
' its dark regions into closed outlines made of straight segments only.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>One closed border: its corner points (pixel corners) and its signed area
''' (positive for an outline, negative for a hole).</summary>
Friend Class 轮廓
    Public 点 As New List(Of Windows.Point)
    Public 面积 As Double
End Class

Friend Module 描边
    ''' <summary>Dark where brightness is below 阈值 (0–1); transparent pixels count as light.
    ''' The matrix is indexed (x, y).</summary>
    Function 二值化(bm As Bitmap, 阈值 As Double) As Boolean(,)
        Dim w = bm.Width, h = bm.Height
        Dim m(w - 1, h - 1) As Boolean
        Dim bd = bm.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
        Dim px(bd.Stride * h - 1) As Byte
        Marshal.Copy(bd.Scan0, px, 0, px.Length)
        bm.UnlockBits(bd)
        For y = 0 To h - 1
            For x = 0 To w - 1
                Dim i = y * bd.Stride + x * 4
                Dim 亮度 = (0.299 * px(i + 2) + 0.587 * px(i + 1) + 0.114 * px(i)) / 255
                m(x, y) = px(i + 3) >= 128 AndAlso 亮度 < 阈值
            Next
        Next
        Return m
    End Function

    Function 成图(m As Boolean(,), 黑字 As Boolean) As Bitmap
        Dim bm As New Bitmap(m.GetLength(0), m.GetLength(1))
        For x = 0 To m.GetLength(0) - 1
            For y = 0 To m.GetLength(1) - 1
                bm.SetPixel(x, y, If(m(x, y) = 黑字, Color.Black, Color.White))
            Next
        Next
        Return bm
    End Function

    Private ReadOnly DX() As Integer = {1, 0, -1, 0}
    Private ReadOnly DY() As Integer = {0, 1, 0, -1}

    ''' <summary>Follows every border edge (dark pixel on its right) into closed loops. 噪点 drops
    ''' loops of that area or less; 转向 picks the way at a corner where two dark pixels touch
    ''' diagonally: 0 minority, 1 majority, 2 right, 3 black, 4 white, 5 left.</summary>
    Function 描(m As Boolean(,), 噪点 As Integer, 转向 As Integer) As List(Of 轮廓)
        Dim w = m.GetLength(0), h = m.GetLength(1)
        Dim 暗 = Function(x As Integer, y As Integer) x >= 0 AndAlso y >= 0 AndAlso x < w AndAlso y < h AndAlso m(x, y)
        Dim 边 As New Dictionary(Of Long, List(Of Integer))
        Dim 加 = Sub(x As Integer, y As Integer, d As Integer)
                    Dim k = CLng(x) * 100000 + y
                    If Not 边.ContainsKey(k) Then 边(k) = New List(Of Integer)
                    边(k).Add(d)
                End Sub
        For x = 0 To w - 1
            For y = 0 To h - 1
                If Not m(x, y) Then Continue For
                If Not 暗(x, y - 1) Then 加(x, y, 0)
                If Not 暗(x + 1, y) Then 加(x + 1, y, 1)
                If Not 暗(x, y + 1) Then 加(x + 1, y + 1, 2)
                If Not 暗(x - 1, y) Then 加(x, y + 1, 3)
            Next
        Next
        Dim 结果 As New List(Of 轮廓)
        For Each 起 In 边.Keys.ToList
            While 边(起).Count > 0
                Dim x = CInt(起 \ 100000), y = CInt(起 Mod 100000)
                Dim d = 边(起)(0)
                边(起).RemoveAt(0)
                Dim 圈 As New 轮廓
                圈.点.Add(New Windows.Point(x, y))
                Do
                    x += DX(d) : y += DY(d)
                    Dim k = CLng(x) * 100000 + y
                    If k = 起 Then Exit Do
                    Dim 出 = 边(k)
                    Dim 新 = 出(0)
                    If 出.Count > 1 Then
                        Dim 左转 As Boolean
                        Select Case 转向
                            Case 3 : 左转 = True
                            Case 4 : 左转 = False
                            Case 2 : 左转 = False
                            Case 5 : 左转 = True
                            Case Else
                                Dim n = 0
                                For i = x - 2 To x + 1
                                    For j = y - 2 To y + 1
                                        If 暗(i, j) Then n += 1
                                    Next
                                Next
                                左转 = (n * 2 < 16) = (转向 = 0)
                        End Select
                        Dim 要 = If(左转, (d + 3) Mod 4, (d + 1) Mod 4)
                        If 出.Contains(要) Then 新 = 要
                    End If
                    出.Remove(新)
                    If 新 <> d Then 圈.点.Add(New Windows.Point(x, y))
                    d = 新
                Loop
                If 圈.点.Count > 1 AndAlso d = 边首向(圈) Then 圈.点.RemoveAt(0)
                For i = 0 To 圈.点.Count - 1
                    Dim a = 圈.点(i), b = 圈.点((i + 1) Mod 圈.点.Count)
                    圈.面积 += (a.X * b.Y - b.X * a.Y) / 2
                Next
                If Math.Abs(圈.面积) > 噪点 Then 结果.Add(圈)
            End While
        Next
        Return 结果
    End Function

    ''' <summary>The direction of the loop's first segment, so a start point in the middle of a
    ''' straight run is dropped.</summary>
    Private Function 边首向(圈 As 轮廓) As Integer
        Dim a = 圈.点(0), b = 圈.点(1)
        If b.X > a.X Then Return 0
        If b.Y > a.Y Then Return 1
        If b.X < a.X Then Return 2
        Return 3
    End Function

    ''' <summary>Groups the loops: each outline (largest first) followed by the holes that lie in it.</summary>
    Function 分组(圈 As List(Of 轮廓)) As List(Of List(Of 轮廓))
        Dim 外 = 圈.Where(Function(c) c.面积 > 0).OrderByDescending(Function(c) c.面积).ToList
        Dim 组 = 外.Select(Function(c) New List(Of 轮廓) From {c}).ToList
        For Each 洞 In 圈.Where(Function(c) c.面积 < 0)
            ' The dark pixel on the right of the hole's first segment lies inside its outline.
            Dim a = 洞.点(0), b = 洞.点(1)
            Dim sx = Math.Sign(b.X - a.X), sy = Math.Sign(b.Y - a.Y)
            Dim p As New Windows.Point(a.X + (sx - sy) * 0.5, a.Y + (sy + sx) * 0.5)
            For i = 外.Count - 1 To 0 Step -1
                If 包含(外(i), p) Then 组(i).Add(洞) : Exit For
            Next
        Next
        Return 组
    End Function

    Private Function 包含(c As 轮廓, p As Windows.Point) As Boolean
        Dim 内 = False
        For i = 0 To c.点.Count - 1
            Dim a = c.点(i), b = c.点((i + 1) Mod c.点.Count)
            If (a.Y > p.Y) <> (b.Y > p.Y) AndAlso p.X < a.X + (p.Y - a.Y) * (b.X - a.X) / (b.Y - a.Y) Then 内 = Not 内
        Next
        Return 内
    End Function
End Module
