' Pixel-level bitmap edits done in place: each function changes the Bitmap it is given and returns
' that same object, so any other holder of it sees the change. The two colour functions visit
' every pixel with GetPixel and SetPixel and write fully opaque colours. The flips use RotateFlip
' and still return the bitmap if anything throws.
Imports System.Drawing

Namespace CyvoTo
Public Class 图片处理
    Public Shared Function 灰度化(bmp As Bitmap) As Bitmap
        For x As Integer = 0 To bmp.Width - 1
            For y As Integer = 0 To bmp.Height - 1
                Dim c As Color = bmp.GetPixel(x, y)
                ' The weights sum to 1, so h stays within 0 to 255. For example, (100, 200, 0)
                ' gives 30 + 118 + 0 = 148.
                Dim h As Integer = CInt(c.R * 0.3 + c.G * 0.59 + c.B * 0.11)
                Dim n As Color = Color.FromArgb(h, h, h)
                bmp.SetPixel(x, y, n)
            Next
        Next
        Return bmp
    End Function

    Public Shared Function 反灰度(bmp As Bitmap) As Bitmap
        For x As Integer = 0 To bmp.Width - 1
            For y As Integer = 0 To bmp.Height - 1
                Dim c As Color = bmp.GetPixel(x, y)
                ' Inverts each channel, so (10, 200, 255) becomes (245, 55, 0); the original alpha
                ' is not kept.
                Dim n As Color = Color.FromArgb(255 - c.R, 255 - c.G, 255 - c.B)
                bmp.SetPixel(x, y, n)
            Next
        Next
        Return bmp
    End Function

    Public Shared Function 水平翻转(bmp As Bitmap) As Bitmap
        Try
            Dim w As Integer = bmp.Width
            Dim h As Integer = bmp.Height
            Using g As Graphics = Graphics.FromImage(bmp)
                Dim rect As Rectangle = New Rectangle(0, 0, w, h)
                bmp.RotateFlip(RotateFlipType.RotateNoneFlipX)
                g.DrawImage(bmp, rect)
            End Using
            Return bmp
        Catch ex As Exception
            Return bmp
        End Try
    End Function

    Public Shared Function 垂直翻转(bmp As Bitmap) As Bitmap
        Try
            Dim w As Integer = bmp.Width
            Dim h As Integer = bmp.Height
            Using g As Graphics = Graphics.FromImage(bmp)
                Dim rect As Rectangle = New Rectangle(0, 0, w, h)
                ' Rotate180FlipX gives the same result as a vertical flip (RotateNoneFlipY).
                bmp.RotateFlip(RotateFlipType.Rotate180FlipX)
                g.DrawImage(bmp, rect)
            End Using
            Return bmp
        Catch ex As Exception
            Return bmp
        End Try
    End Function
End Class
End Namespace
