' Shared WPF colours and brushes, plus helpers that turn hex colour strings into Color values,
' invert a colour or a whole bitmap, force full opacity and pick a random channel value. The two
' parsers both strip '#' and pad short input before reading two-digit hex channels.
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Media

Namespace CyvoTo
Public Class ColorFn

    Public Shared 黑色 As Color = Color.FromRgb(0, 0, 0)

    Public Shared 黑色笔刷 As New SolidColorBrush(Color.FromRgb(0, 0, 0))

    Public Shared 白色 As Color = Color.FromRgb(255, 255, 255)

    Public Shared 白色笔刷 As New SolidColorBrush(白色)

    Public Shared 可调 As Color = Color.FromRgb(254, 254, 254)

    Public Shared 可调笔刷 As New SolidColorBrush(可调)


    Shared Function C2Rgb(s As String) As Color
        Dim s1 As String = s.Replace("#", "")
        ' An eight-digit code carries alpha first, which is dropped.
        If s1.Length = 8 Then s1 = Mid(s1, 3)
        ' Short codes are padded with zeros on the right, so "F0" becomes "F00000", giving red
        ' 240, green 0 and blue 0.
        s1 = Left(s1 & "000000", 6)
        ' A non-hex character makes this conversion throw.
        Dim rr As Integer = CLng("&H" & Mid(s1, 1, 2))
        Dim gg As Integer = CLng("&H" & Mid(s1, 3, 2))
        Dim bb As Integer = CLng("&H" & Mid(s1, 5, 2))
        Return Color.FromRgb(rr, gg, bb)
    End Function

    Shared Function C2ARGB(S As String) As System.Windows.Media.Color
        S = S.Replace("#", "")
        ' Padding on the left with F means a six-digit code gets alpha FF: "80FF00" becomes
        ' "FF80FF00", giving A 255, R 128, G 255, B 0.
        S = "FFFFFFFF" & S
        S = Right(S, 8)
        Dim AA As String = Left(S, 2)
        Dim K As String = Right(S, 6)
        Dim A As Integer = CLng("&H" & AA)
        Dim R As Integer = CLng("&H" & Mid(K, 1, 2))
        Dim G As Integer = CLng("&H" & Mid(K, 3, 2))
        Dim B As Integer = CLng("&H" & Mid(K, 5, 2))
        Return Color.FromArgb(A, R, G, B)
    End Function

    Shared Function Rnd255() As Integer
        ' The upper bound is exclusive, so results run 0 to 254.
        Return New Random(Guid.NewGuid.GetHashCode).Next(0, 255)
    End Function


    ''' <summary>
    ''' Width and height must not exceed the source bitmap, or GetPixel throws. The output is always
    ''' opaque, because source alpha is dropped.
    ''' </summary>
    Public Function 反色(mybm As System.Drawing.Bitmap, width As Integer, height As Integer) As System.Drawing.Bitmap
        Dim bmOut As New System.Drawing.Bitmap(width, height)
        Dim x, y As Integer
        Dim R, G, B As Integer
        Dim oldC As System.Drawing.Color
        ' 进行反色
        For x = 0 To width - 1
            For y = 0 To height - 1
                oldC = mybm.GetPixel(x, y)
                R = 255 - oldC.R
                G = 255 - oldC.G
                B = 255 - oldC.B
                bmOut.SetPixel(x, y, System.Drawing.Color.FromArgb(R, G, B))
            Next
        Next
        '返回反色后的图片
        反色 = bmOut
    End Function

    Public Shared Function 反色(C As Color) As Color
        Dim R As Color = Color.FromRgb(0, 0, 0)
        ' Alpha stays 255 from FromRgb, so (10, 200, 255) becomes (245, 55, 0).
        R.R = 255 - C.R '反色
        R.G = 255 - C.G '反色
        R.B = 255 - C.B '反色
        Return R
    End Function

    ''' <summary>
    ''' Alpha is forced to 255 while RGB is kept, so #80102030 becomes #FF102030.
    ''' </summary>
    Public Shared Function 纯色(C As Color) As Color
        纯色 = New Color With {
                   .A = 255,
                   .R = C.R,
                   .G = C.G,
                   .B = C.B
                            }
    End Function
End Class
End Namespace
