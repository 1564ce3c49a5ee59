' Provides WPF colour and brush helpers, plus pixel operations on GDI+ bitmaps. The 笔刷 overloads
' build SolidColorBrush objects from strings, colours or existing brushes, with opacity given on a
' 0–100 scale, and shared fields hold ready-made colours and brushes. The bitmap methods share one
' path: ConvertTo32bpp redraws the input at four bytes per pixel, a copy of that is locked, its
' bytes are copied to a managed array, edited in B,G,R,A order, copied back and then unlocked. The
' nested 中国 class holds named colours and a freshly built list of 色彩 entries, which 找色 searches to
' give a brush's colour a name.
Imports System.Runtime.InteropServices
Imports Color = System.Windows.Media.Color
Imports Colors = System.Windows.Media.Colors
Imports SolidColorBrush = System.Windows.Media.SolidColorBrush
Imports Brush = System.Windows.Media.Brush
Imports Brushes = System.Windows.Media.Brushes
Imports Point = System.Windows.Point

Namespace CyvoTo
''' <summary>
''' Every member is Shared, so the class serves as a static toolbox and keeps no instance state.
''' </summary>
Public Class 颜色
    Inherits ColorFn

    ''' <summary>
    ''' These colours and brushes are created once per process. The brushes are ordinary mutable
    ''' objects, so changing one's Color changes it for every element that uses that brush.
    ''' </summary>
    Public Shared 黑色 As Color = Color.FromRgb(0, 0, 0)
    Public Shared 黑色笔刷 As SolidColorBrush = New SolidColorBrush(Color.FromRgb(0, 0, 0))
    Public Shared 灰色 As Color = Color.FromRgb(200, 200, 200)
    Public Shared 灰色笔刷 As SolidColorBrush = New SolidColorBrush(灰色)
    Public Shared 白色 As Color = Color.FromRgb(255, 255, 255)
    Public Shared 白色笔刷 As SolidColorBrush = New SolidColorBrush(白色)
    Public Shared 描红 As Color = Color.FromRgb(255, 0, 0)
    Public Shared 描红笔刷 As SolidColorBrush = New SolidColorBrush(描红)
    ''' <summary>
    ''' 淡红 is red at alpha 32 of 255, about 12.5% opacity.
    ''' </summary>
    Public Shared 淡红 As Color = Color.FromArgb(32, 255, 0, 0)
    Public Shared 淡红笔刷 As SolidColorBrush = New SolidColorBrush(淡红)
    Public Shared 透明 As Color = Brushes.Transparent.Color
    ''' <summary>
    ''' Brushes.Transparent is a frozen system brush, so unlike the other shared brushes here it
    ''' cannot be modified.
    ''' </summary>
    Public Shared 透明笔刷 As SolidColorBrush = Brushes.Transparent

    ''' <summary>
    ''' 微透 is white at alpha 1, almost fully transparent. 半白 uses alpha 125, just under half
    ''' opacity.
    ''' </summary>
    Public Shared 微透 As Color = Color.FromArgb(1, 255, 255, 255)
    Public Shared 微透笔刷 As SolidColorBrush = New SolidColorBrush(微透)
    Public Shared 半白 As Color = Color.FromArgb(125, 255, 255, 255)
    Public Shared 半透白刷 As SolidColorBrush = New SolidColorBrush(半白)
    ''' <summary>
    ''' 可调 and 被动 are near-black RGB values with distinct components, so they compare unequal to 黑色
    ''' and to each other. The 中国 list has an entry named 可调 with the same RGB as 可调.
    ''' </summary>
    Public Shared 可调 As Color = Color.FromRgb(1, 1, 0)
    Public Shared 可调笔刷 As SolidColorBrush = New SolidColorBrush(可调)

    Public Shared 被动 As Color = Color.FromRgb(1, 2, 0)
    Public Shared 被动笔刷 As SolidColorBrush = New SolidColorBrush(被动)


    ''' <summary>
    ''' Converts the string with C2ARGB and wraps the result in a new brush, so the alpha is
    ''' whatever C2ARGB returns.
    ''' </summary>
    Public Shared Function 笔刷(C As String) As SolidColorBrush
        Return New SolidColorBrush(C2ARGB(C))
    End Function
    ''' <summary>
    ''' 不透明度0~100
    ''' </summary>
    Public Shared Function 笔刷(A As Integer, C As String) As SolidColorBrush
        ' Only the upper bound is clamped. A negative A gives a negative alpha, and converting
        ' that to Byte throws OverflowException.
        If A > 100 Then A = 100
        ' Maps 0–100 onto 0–255 with Double maths and then converts to Byte, rounding half to
        ' even. A = 50 gives 127.5, stored as 128; A = 100 gives 255. Color is a structure, so
        ' setting A changes only this local copy.
        Dim 新色 = C2ARGB(C)
        新色.A = (A / 100) * 255
        Return New SolidColorBrush(新色)
    End Function

    ''' <summary>
    ''' Names a brush's colour. It searches 中国.列表() for the first entry whose 颜色 equals 纯色 of the
    ''' brush colour. If there is none, it builds a 色彩 named after the colour's last six hex digits.
    ''' </summary>
    Public Shared Function 找色(C As SolidColorBrush) As 颜色.色彩
        ' FindIndex stops at the first hit, so duplicates resolve to the earlier name. #0eb83a is
        ' listed as both 葱倩 and 葱青, and only 葱倩 can be returned.
        Dim 序号 = 中国.列表().FindIndex(Function(x) x.颜色 = 纯色(C.Color))
        If 序号 < 0 Then
            ' Color.ToString gives #AARRGGBB, so Right(…, 6) drops the alpha: an opaque #FF00E500
            ' becomes 00E500. An unmatched result keeps the constructor's white 反色.
            Return New 色彩 With {.颜色 = C.Color, .名称 = Right(C.Color.ToString(), 6).ToUpper()}
        Else
            ' 列表 builds a new list on every call, so the entry returned comes from a second list
            ' with the same content as the one searched.
            Return 中国.列表()(序号)
        End If
    End Function

    Public Shared Function 笔刷(C As Color) As SolidColorBrush
        Return New SolidColorBrush(C)
    End Function
    ''' <summary>
    ''' 不透明度0~100
    ''' </summary>
    Public Shared Function 笔刷(A As Integer, C As Color) As SolidColorBrush
        ' IIf evaluates both branches and returns Object, which is converted back to Integer.
        ' Values below 0 are not raised, so a negative A makes the Byte conversion for FromArgb
        ' throw OverflowException.
        A = IIf(A > 100, 100, A)
        ' Only R, G and B of C are kept, and its own alpha is replaced rather than combined: A =
        ' 20 gives alpha 51 whatever C.A was.
        Dim 新色 = Color.FromArgb((A / 100) * 255, C.R, C.G, C.B)
        Return New SolidColorBrush(新色)
    End Function
    ''' <summary>
    ''' 不透明度0~100
    ''' </summary>
    Public Shared Function 笔刷(A As Integer, S As SolidColorBrush, Optional 原透明 As Boolean = False) As SolidColorBrush
        ' With 原透明 False, the brush's own alpha is discarded and A alone sets the opacity, as in
        ' the Color overload.
        If A > 100 Then A = 100
        Dim aa = A
        If 原透明 Then
            ' Scales the requested percentage by the brush's current opacity fraction. aa is
            ' Integer, so the product is rounded. Example: S alpha 128 and A = 50 give 128/255×50
            ' ≈ 25.1 → 25, so the new alpha is 25/100×255 = 63.75 → 64.
            aa = (S.Color.A / 255) * A
        End If
        Dim C = S.Color
        Dim 新色 = Color.FromArgb((aa / 100) * 255, C.R, C.G, C.B)
        Return New SolidColorBrush(新色)
    End Function

    ''' <summary>
    ''' Overwrites with (RR,GG,BB) each pixel whose B, G and R bytes are all within the fixed
    ''' tolerance of (R,G,B), leaving alpha as it is. Returns a new bitmap that the caller owns. w
    ''' and h set the locked rectangle and must lie within the image, or LockBits throws.
    ''' </summary>
    Public Shared Function 替换颜色(ByVal img As Bitmap, ByVal w As Integer, ByVal h As Integer, ByVal R As Integer, ByVal G As Integer, ByVal B As Integer, ByVal RR As Integer, ByVal GG As Integer, ByVal BB As Integer) As Bitmap
        ' ConvertTo32bpp returns a new bitmap. Copying it with New Bitmap lets the intermediate be
        ' disposed at once while the copy is edited.
        Dim bmp32 As Bitmap = 颜色.ConvertTo32bpp(img)
        Dim dstx As Bitmap = New Bitmap(bmp32)
        bmp32.Dispose()
        Dim dsta As New Rectangle(0, 0, w, h)
        Dim dstb As Imaging.BitmapData = dstx.LockBits(dsta, Imaging.ImageLockMode.ReadWrite, dstx.PixelFormat)
        Dim ptr As IntPtr = dstb.Scan0
        ' The buffer covers every row, stride included. At 32 bpp the stride is width×4 with no
        ' padding, so a step-4 loop lands on the first byte of each pixel.
        Dim eptr As Integer = Math.Abs(dstb.Stride) * dstx.Height
        Dim bytes(eptr - 1) As Byte
        ' Edits happen on this managed copy, and nothing reaches the bitmap until the array is
        ' copied back.
        System.Runtime.InteropServices.Marshal.Copy(ptr, bytes, 0, eptr)
        Dim bytes_len As Integer = bytes.Length
        ' Channel differences range from 0 to 255, so a tolerance of 255 rejects a channel only
        ' when it differs by exactly 255, that is, one value is 0 and the other 255. Every other
        ' pixel is replaced. Example: target (0,0,0) leaves a pixel with R = 255 alone but
        ' recolours (254,254,254).
        Dim 容差 As Byte = 255
        ' These Integer-to-Byte assignments throw OverflowException for components outside 0–255,
        ' before any pixel is touched.
        Dim r255 As Byte = R
        Dim g255 As Byte = G
        Dim b255 As Byte = B
        Dim rr255 As Byte = RR
        Dim gg255 As Byte = GG
        Dim bb255 As Byte = BB
        For i As Integer = 0 To bytes_len - 1 Step 4
            Try
                ' Each pixel is stored B,G,R, so byte i is compared with the blue target and byte
                ' i + 2 with the red one.
                If 颜色.ABS(bytes(i), b255) < 容差 AndAlso 颜色.ABS(bytes(i + 1), g255) < 容差 AndAlso 颜色.ABS(bytes(i + 2), r255) < 容差 Then
                    bytes(i) = bb255
                    bytes(i + 1) = gg255
                    bytes(i + 2) = rr255
                End If
            Catch ex As Exception
                ' An error on one pixel is traced and the loop carries on with the next pixel.
                Trace.WriteLine(ex.ToString)
            End Try
        Next
        ' The buffer at ptr is valid only while the bits are locked, so the copy back must come
        ' before UnlockBits.
        Marshal.Copy(bytes, 0, ptr, eptr)
        dstx.UnlockBits(dstb)
        Return dstx
    End Function
    ''' <summary>
    ''' Keeps only pixels within R of colour C on every channel, snapping each to exactly C, and
    ''' turns every other pixel into transparent white. The result is a new bitmap for the caller to
    ''' dispose.
    ''' </summary>
    Public Shared Function 提取颜色(ByVal img As Bitmap, ByVal C As Color, ByVal R As Integer) As Bitmap
        Dim bmp32 As Bitmap = 颜色.ConvertTo32bpp(img)
        Dim dstx As Bitmap = New Bitmap(bmp32)
        bmp32.Dispose()
        ' This test comes after the conversion, so a Nothing img still returns ConvertTo32bpp's
        ' blank 100×100 bitmap, unprocessed.
        If img IsNot Nothing Then
            ' img's size equals the copy's, because ConvertTo32bpp keeps the dimensions.
            Dim dsta As New Rectangle(0, 0, img.Width, img.Height)
            Dim dstb As Imaging.BitmapData = dstx.LockBits(dsta, Imaging.ImageLockMode.ReadWrite, dstx.PixelFormat)
            Dim ptr As IntPtr = dstb.Scan0
            Dim eptr As Integer = Math.Abs(dstb.Stride) * dstx.Height
            Dim bytes(eptr - 1) As Byte
            System.Runtime.InteropServices.Marshal.Copy(ptr, bytes, 0, eptr)
            Dim bytes_len As Integer = bytes.Length
            ' The test is strict: a pixel matches only if every channel differs by less than R. R
            ' = 0 matches nothing and leaves the whole image transparent, and R above 255
            ' overflows the Byte. Example: C = (200,30,30) with R = 40 keeps (230,10,60), since
            ' 30, 20 and 30 are under 40. It clears (250,30,30), because 50 ≥ 40.
            Dim 容差 As Byte = R
            Dim r255 As Byte = C.R
            Dim g255 As Byte = C.G
            Dim b255 As Byte = C.B
            For i As Integer = 0 To bytes_len - 1 Step 4
                Try
                    If 颜色.ABS(bytes(i), b255) < 容差 AndAlso 颜色.ABS(bytes(i + 1), g255) < 容差 AndAlso 颜色.ABS(bytes(i + 2), r255) < 容差 Then
                        bytes(i) = b255
                        bytes(i + 1) = g255
                        bytes(i + 2) = r255
                    Else
                        ' Pixels that do not match get alpha 0 as well as white RGB, so they
                        ' disappear when drawn over other content.
                        bytes(i) = 255
                        bytes(i + 1) = 255
                        bytes(i + 2) = 255
                        bytes(i + 3) = 0
                    End If
                Catch ex As Exception
                    Trace.WriteLine(ex.ToString)
                End Try
            Next
            Marshal.Copy(bytes, 0, ptr, eptr)
            dstx.UnlockBits(dstb)
        End If
        Return dstx
    End Function
    ''' <summary>
    ''' Returns the R, G and B at point P, read from a 32 bpp copy of the image. A is never written,
    ''' so the result keeps the alpha 0 from New Color. img must not be Nothing, because its Width
    ''' is read directly.
    ''' </summary>
    Public Shared Function 拾取颜色(ByVal img As Bitmap, ByVal P As Point) As Color
        拾取颜色 = New Color
        Dim bmp32 As Bitmap = 颜色.ConvertTo32bpp(img)
        Dim dstx As Bitmap = New Bitmap(bmp32)
        bmp32.Dispose()
        ' The rectangle uses img's size, which equals the copy's because ConvertTo32bpp keeps the
        ' dimensions.
        Dim dsta As New Rectangle(0, 0, img.Width, img.Height)
        Dim dstb As Imaging.BitmapData = dstx.LockBits(dsta, Imaging.ImageLockMode.ReadWrite, dstx.PixelFormat)
        Dim ptr As IntPtr = dstb.Scan0
        Dim eptr As Integer = Math.Abs(dstb.Stride) * dstx.Height
        Dim bytes(eptr - 1) As Byte
        System.Runtime.InteropServices.Marshal.Copy(ptr, bytes, 0, eptr)
        Dim bytes_len As Integer = bytes.Length
        Try
            ' The fractional parts of P are dropped, and each pixel takes four bytes, so the
            ' offset is row×stride + column×4. Example: P = (3.7, 2.2) with stride 400 gives 800 +
            ' 12 = 812. Byte 812 holds blue, 813 green and 814 red.
            Dim ix As Integer = Int(P.X) * 4
            Dim iy As Long = CInt(Int(P.Y)) * Math.Abs(dstb.Stride) + ix
            拾取颜色.R = bytes(iy + 2)
            拾取颜色.G = bytes(iy + 1)
            拾取颜色.B = bytes(iy)
        Catch ex As Exception
            ' A point beyond the end of the buffer throws on the red byte, which is read first, so
            ' all channels stay 0.
            Trace.WriteLine(ex.ToString)
        End Try
        ' Unlocking and disposing come after the Try, so they run whether or not the read failed.
        dstx.UnlockBits(dstb)
        dstx.Dispose()
    End Function


    ''' <summary>
    ''' Classifies each pixel as reddish or not. Red above 50 with green and blue both under 128
    ''' becomes pure red; every other pixel becomes white. Alpha bytes are left as they are. Returns
    ''' a new bitmap owned by the caller, and img must not be Nothing.
    ''' </summary>
    Public Shared Function 保留红色(ByVal img As Bitmap) As Bitmap
        Dim bmp32 As Bitmap = 颜色.ConvertTo32bpp(img)
        Dim dstx As Bitmap = New Bitmap(bmp32)
        bmp32.Dispose()
        Dim dsta As New Rectangle(0, 0, img.Width, img.Height)
        Dim dstb As Imaging.BitmapData = dstx.LockBits(dsta, Imaging.ImageLockMode.ReadWrite, dstx.PixelFormat)
        Dim ptr As IntPtr = dstb.Scan0
        Dim eptr As Integer = Math.Abs(dstb.Stride) * dstx.Height
        Dim bytes(eptr - 1) As Byte
        System.Runtime.InteropServices.Marshal.Copy(ptr, bytes, 0, eptr)
        Dim bytes_len As Integer = bytes.Length
        For i As Integer = 0 To bytes_len - 1 Step 4
            Try
                ' Example: (R 120, G 60, B 90) passes and turns red. (R 200, G 150, B 0) fails on
                ' green and turns white.
                If bytes(i + 2) > 50 And bytes(i + 1) < 128 And bytes(i) < 128 Then
                    ' The bytes are written in B,G,R order, so 0,0,255 is pure red.
                    bytes(i) = 0
                    bytes(i + 1) = 0
                    bytes(i + 2) = 255
                Else
                    bytes(i) = 255
                    bytes(i + 1) = 255
                    bytes(i + 2) = 255
                End If
            Catch ex As Exception
                Trace.WriteLine(ex.ToString)
            End Try
        Next
        Marshal.Copy(bytes, 0, ptr, eptr)
        dstx.UnlockBits(dstb)
        Return dstx
    End Function
    ''' <summary>
    ''' Absolute difference of two bytes. Widening C to Integer makes the subtraction Integer
    ''' arithmetic, so 10 − 200 yields −190 instead of overflowing a Byte, and Math.Abs returns 190.
    ''' </summary>
    Private Shared Function ABS(ByVal B As Byte, ByVal C As Byte) As Integer
        Dim Z1 As Byte = B
        Dim Z2 As Integer = C
        Return Math.Abs(Z1 - Z2)
    End Function
    ''' <summary>
    ''' Redraws img into a new Format32bppRgb bitmap of the same size, so the pixel methods can
    ''' count on four bytes per pixel whatever the source format. This format has no alpha channel.
    ''' The caller owns the result.
    ''' </summary>
    Public Shared Function ConvertTo32bpp(ByVal img As Bitmap) As Bitmap
        Dim w As Single = 100
        Dim h As Single = 100
        ' The 100×100 placeholder is built first, so a Nothing input still returns a usable blank
        ' bitmap. It is disposed before the full-size bitmap replaces it.
        Dim bmp32px As Bitmap = New Bitmap(CInt(w), CInt(h), Imaging.PixelFormat.Format32bppRgb)
        If img IsNot Nothing Then
            w = img.Width
            h = img.Height
            bmp32px.Dispose()
            bmp32px = New Bitmap(CInt(w), CInt(h), Imaging.PixelFormat.Format32bppRgb)
            Using g As Graphics = Graphics.FromImage(bmp32px)
                ' Drawing into a rectangle of the source's pixel size keeps the copy at 1:1
                ' whatever the source's DPI.
                g.DrawImage(img, New Rectangle(0, 0, img.Width, img.Height))
            End Using
        End If
        Return bmp32px
    End Function

    ''' <summary>
    ''' Compares two WPF brushes by colour. Both Nothing counts as equal and one Nothing as unequal.
    ''' Two SolidColorBrush objects are equal when their Color values match, alpha included. Any
    ''' other brush type gives False, even when both arguments are the same gradient instance.
    ''' </summary>
    Public Shared Function 等色(brush1 As Brush, brush2 As Brush) As Boolean
        If brush1 Is Nothing AndAlso brush2 Is Nothing Then
            Return True
        ElseIf brush1 Is Nothing OrElse brush2 Is Nothing Then
            Return False
        ElseIf TypeOf brush1 Is SolidColorBrush AndAlso TypeOf brush2 Is SolidColorBrush Then
            Dim scb1 As SolidColorBrush = DirectCast(brush1, SolidColorBrush)
            Dim scb2 As SolidColorBrush = DirectCast(brush2, SolidColorBrush)
            Return scb1.Color = scb2.Color
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Named colour constants plus a list of them. The fields are parsed once when the type
    ''' initialises, while 列表 creates new objects on each call.
    ''' </summary>
    Public Class 中国
        Public Shared 透明 As Color = Color.FromArgb(0, 255, 255, 255)
        Public Shared 白 As Color = C2Rgb("#ffffff")
        Public Shared 黑 As Color = C2Rgb("#000000")



        Public Shared 银白 As Color = C2Rgb("#e9e7ef")
        Public Shared 银灰 As Color = C2Rgb("#918072")
        Public Shared 铅白 As Color = C2Rgb("#f0f0f4")
        Public Shared 霜色 As Color = C2Rgb("#e9f1f6")
        Public Shared 雪白 As Color = C2Rgb("#f0fcff")
        Public Shared 莹白 As Color = C2Rgb("#e3f9fd")
        Public Shared 月白 As Color = C2Rgb("#d6ecf0")
        Public Shared 象牙白 As Color = C2Rgb("#fffbf0")
        Public Shared 缟 As Color = C2Rgb("#f2ecde")
        Public Shared 鱼肚白 As Color = C2Rgb("#fcefe8")
        Public Shared 白粉 As Color = C2Rgb("#fff2df")
        Public Shared 荼白 As Color = C2Rgb("#f3f9f1")
        Public Shared 鸭卵青 As Color = C2Rgb("#e0eee8")
        Public Shared 素 As Color = C2Rgb("#e0f0e9")
        Public Shared 青白 As Color = C2Rgb("#c0ebd7")
        Public Shared 蟹壳青 As Color = C2Rgb("#bbcdc5")
        Public Shared 花白 As Color = C2Rgb("#c2ccd0")
        Public Shared 老银 As Color = C2Rgb("#bacac6")

        ''' <summary>
        ''' 灰色 here is #808080, darker than 颜色.灰色 (200,200,200). Despite the shared name, the two
        ''' are different values.
        ''' </summary>
        Public Shared 灰色 As Color = C2Rgb("#808080")
        Public Shared 苍色 As Color = C2Rgb("#75878a")
        Public Shared 水色 As Color = C2Rgb("#88ada6")
        Public Shared 黝 As Color = C2Rgb("#6b6882")
        Public Shared 乌色 As Color = C2Rgb("#725E82")
        Public Shared 玄青 As Color = C2Rgb("#3d3b4f")
        Public Shared 乌黑 As Color = C2Rgb("#392F41")
        Public Shared 黎 As Color = C2Rgb("#75664D")
        Public Shared 黧 As Color = C2Rgb("#5d513c")
        Public Shared 黝黑 As Color = C2Rgb("#665757")
        Public Shared 缁色 As Color = C2Rgb("#493131")
        Public Shared 煤黑 As Color = C2Rgb("#312520")
        Public Shared 漆黑 As Color = C2Rgb("#161823")

        Public Shared 樱草色 As Color = C2Rgb("#eaff56")
        Public Shared 鹅黄 As Color = C2Rgb("#fff143")
        Public Shared 鸭黄 As Color = C2Rgb("#faff72")
        Public Shared 杏黄 As Color = C2Rgb("#ffa631")
        Public Shared 橙黄 As Color = C2Rgb("#ffa400")
        Public Shared 橙色 As Color = C2Rgb("#fa8c35")
        Public Shared 杏红 As Color = C2Rgb("#ff8c31")
        Public Shared 橘黄 As Color = C2Rgb("#ff8936")
        Public Shared 橘红 As Color = C2Rgb("#ff7500")
        Public Shared 藤黄 As Color = C2Rgb("#ffb61e")
        Public Shared 姜黄 As Color = C2Rgb("#ffc773")
        Public Shared 雌黄 As Color = C2Rgb("#ffc64b")
        Public Shared 赤金 As Color = C2Rgb("#f2be45")
        Public Shared 缃色 As Color = C2Rgb("#f0c239")
        Public Shared 雄黄 As Color = C2Rgb("#e9bb1d")
        Public Shared 秋香色 As Color = C2Rgb("#d9b611")
        Public Shared 金色 As Color = C2Rgb("#eacd76")
        Public Shared 牙色 As Color = C2Rgb("#eedeb0")
        Public Shared 枯黄 As Color = C2Rgb("#d3b17d")
        Public Shared 黄栌 As Color = C2Rgb("#e29c45")
        Public Shared 乌金 As Color = C2Rgb("#a78e44")
        Public Shared 昏黄 As Color = C2Rgb("#c89b40")
        Public Shared 棕黄 As Color = C2Rgb("#ae7000")
        Public Shared 琥珀 As Color = C2Rgb("#ca6924")
        Public Shared 棕色 As Color = C2Rgb("#b25d25")
        Public Shared 茶色 As Color = C2Rgb("#b35c44")
        Public Shared 棕红 As Color = C2Rgb("#9b4400")
        Public Shared 赭 As Color = C2Rgb("#9c5333")
        Public Shared 驼色 As Color = C2Rgb("#a88462")
        Public Shared 秋色 As Color = C2Rgb("#896c39")
        Public Shared 棕绿 As Color = C2Rgb("#827100")
        Public Shared 褐色 As Color = C2Rgb("#6E511e")
        Public Shared 棕黑 As Color = C2Rgb("#7c4b00")

        Public Shared 赭色 As Color = C2Rgb("#955539")
        Public Shared 赭石 As Color = C2Rgb("#845a33")

        Public Shared 松花色 As Color = C2Rgb("#bce672")
        Public Shared 柳黄 As Color = C2Rgb("#c9dd22")
        Public Shared 嫩绿 As Color = C2Rgb("#bddd22")
        Public Shared 柳绿 As Color = C2Rgb("#afdd22")
        Public Shared 葱黄 As Color = C2Rgb("#a3d900")
        Public Shared 葱绿 As Color = C2Rgb("#9ed900")

        Public Shared 豆绿 As Color = C2Rgb("#9ed048")
        Public Shared 豆青 As Color = C2Rgb("#96ce54")
        Public Shared 油绿 As Color = C2Rgb("#00bc12")
        Public Shared 葱倩 As Color = C2Rgb("#0eb83a")
        Public Shared 葱青 As Color = C2Rgb("#0eb83a")
        Public Shared 青葱 As Color = C2Rgb("#0aa344")
        Public Shared 石绿 As Color = C2Rgb("#16a951")
        Public Shared 松柏绿 As Color = C2Rgb("#21a675")
        Public Shared 松花绿 As Color = C2Rgb("#057748")
        Public Shared 绿沈 As Color = C2Rgb("#0c8918")
        Public Shared 绿色 As Color = C2Rgb("#00E500")
        Public Shared 草绿 As Color = C2Rgb("#40De5a")
        Public Shared 青翠 As Color = C2Rgb("#00E079")
        Public Shared 青色 As Color = C2Rgb("#00E09e")
        Public Shared 翡翠色 As Color = C2Rgb("#3De1ad")
        Public Shared 碧绿 As Color = C2Rgb("#2add9c")
        Public Shared 玉色 As Color = C2Rgb("#2edfa3")
        Public Shared 缥 As Color = C2Rgb("#7Fecad")
        Public Shared 艾绿 As Color = C2Rgb("#a4e2c6")
        Public Shared 石青 As Color = C2Rgb("#7bcfa6")
        Public Shared 碧色 As Color = C2Rgb("#1bd1a5")
        Public Shared 青碧 As Color = C2Rgb("#48c0a3")
        Public Shared 铜绿 As Color = C2Rgb("#549688")
        Public Shared 竹青 As Color = C2Rgb("#789262")
        Public Shared 墨灰 As Color = C2Rgb("#758a99")
        Public Shared 墨色 As Color = C2Rgb("#50616D")
        Public Shared 鸦青 As Color = C2Rgb("#424c50")
        Public Shared 黯 As Color = C2Rgb("#41555D")
        Public Shared 朱砂 As Color = C2Rgb("#ff461f")
        Public Shared 火红 As Color = C2Rgb("#ff2d51")
        Public Shared 朱膘 As Color = C2Rgb("#f36838")
        Public Shared 妃色 As Color = C2Rgb("#ed5736")
        Public Shared 洋红暗 As Color = C2Rgb("#ff4777")
        Public Shared 品红 As Color = C2Rgb("#f00056")
        Public Shared 粉红 As Color = C2Rgb("#ffb3a7")
        Public Shared 桃红 As Color = C2Rgb("#f47983")
        Public Shared 海棠红 As Color = C2Rgb("#db5a6b")
        Public Shared 樱桃色 As Color = C2Rgb("#c93756")
        Public Shared 酡颜 As Color = C2Rgb("#f9906f")
        Public Shared 银红 As Color = C2Rgb("#f05654")
        Public Shared 大红 As Color = C2Rgb("#ff2121")
        Public Shared 石榴红 As Color = C2Rgb("#f20c00")
        Public Shared 绛紫 As Color = C2Rgb("#8c4356")
        Public Shared 绯红 As Color = C2Rgb("#c83c23")
        Public Shared 胭脂 As Color = C2Rgb("#9d2933")
        Public Shared 朱红 As Color = C2Rgb("#ff4c00")
        Public Shared 丹 As Color = C2Rgb("#ff4e20")
        Public Shared 彤 As Color = C2Rgb("#f35336")
        Public Shared 酡红 As Color = C2Rgb("#dc3023")
        Public Shared 炎 As Color = C2Rgb("#ff3300")

        Public Shared 茜色 As Color = C2Rgb("#cb3a56")
        Public Shared 绾 As Color = C2Rgb("#a98175")
        Public Shared 檀 As Color = C2Rgb("#b36d61")
        Public Shared 嫣红 As Color = C2Rgb("#ef7a82")
        Public Shared 洋红 As Color = C2Rgb("#ff0097")
        Public Shared 枣红 As Color = C2Rgb("#c32136")
        Public Shared 殷红 As Color = C2Rgb("#be002f")
        Public Shared 赫赤 As Color = C2Rgb("#c91f37")
        Public Shared 银朱 As Color = C2Rgb("#bf242a")
        Public Shared 赤 As Color = C2Rgb("#c3272b")
        Public Shared 栗色 As Color = C2Rgb("#60281e")
        Public Shared 玄色 As Color = C2Rgb("#622a1d")
        Public Shared 蔚蓝 As Color = C2Rgb("#70F3Ff")
        Public Shared 蓝 As Color = C2Rgb("#44cef6")
        Public Shared 碧蓝 As Color = C2Rgb("#3eede7")
        Public Shared 石青蓝 As Color = C2Rgb("#1685a9")
        Public Shared 靛青 As Color = C2Rgb("#177cb0")
        Public Shared 靛蓝 As Color = C2Rgb("#065279")

        Public Shared 花青 As Color = C2Rgb("#003472")
        Public Shared 宝蓝 As Color = C2Rgb("#4b5cc4")
        Public Shared 蓝灰色 As Color = C2Rgb("#a1afc9")
        Public Shared 藏青 As Color = C2Rgb("#2E4e7e")
        Public Shared 藏蓝 As Color = C2Rgb("#3b2e7e")
        Public Shared 黛 As Color = C2Rgb("#4a4266")
        Public Shared 黛绿 As Color = C2Rgb("#426666")
        Public Shared 黛蓝 As Color = C2Rgb("#425066")
        Public Shared 黛紫 As Color = C2Rgb("#574266")
        Public Shared 紫色 As Color = C2Rgb("#8d4bbb")
        Public Shared 紫酱 As Color = C2Rgb("#815463")
        Public Shared 酱紫 As Color = C2Rgb("#815476")
        Public Shared 紫檀 As Color = C2Rgb("#4c221b")
        Public Shared 绀青 As Color = C2Rgb("#003371")
        Public Shared 紫棠 As Color = C2Rgb("#56004F")
        Public Shared 青莲 As Color = C2Rgb("#801Dae")
        Public Shared 群青 As Color = C2Rgb("#4c8dae")
        Public Shared 雪青 As Color = C2Rgb("#b0a4e3")
        Public Shared 丁香色 As Color = C2Rgb("#cca4e3")
        Public Shared 藕色 As Color = C2Rgb("#edd1d8")
        Public Shared 藕荷色 As Color = C2Rgb("#e4c6d0")

        ''' <summary>
        ''' The 配色 fields come in numbered sets of four and, like 透明 above, are not in 列表, so 找色
        ''' never returns their names.
        ''' </summary>
        Public Shared 配色53_0 As Color = C2Rgb("#004a7c")
        Public Shared 配色53_1 As Color = C2Rgb("#005691")
        Public Shared 配色53_2 As Color = C2Rgb("#e8f1f5")
        Public Shared 配色53_3 As Color = C2Rgb("#fafafa")
        Public Shared 配色34_0 As Color = C2Rgb("#ff7e67")
        Public Shared 配色34_1 As Color = C2Rgb("#fafafa")
        Public Shared 配色34_2 As Color = C2Rgb("#a2d5f2")
        Public Shared 配色34_3 As Color = C2Rgb("#07689f")
        ''' <summary>
        ''' Builds a new list on every call. Its fixed order is also 找色's search order, and callers
        ''' can change their copy without affecting anyone else. Only the light entries set 反色 to
        ''' black; the rest keep the constructor's white.
        ''' </summary>
        Public Shared Function 列表() As List(Of 色彩)
            Dim m As New List(Of 色彩)
            m.Add(New 色彩 With {.名称 = "白", .颜色 = C2Rgb("#ffffff"), .反色 = Colors.Black})
            ' The RGB here matches the shared field 颜色.可调.
            m.Add(New 色彩 With {.名称 = "可调", .颜色 = C2Rgb("#010100")})
            m.Add(New 色彩 With {.名称 = "黑", .颜色 = C2Rgb("#000000")})
            m.Add(New 色彩 With {.名称 = "银白", .颜色 = C2Rgb("#e9e7ef"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "铅白", .颜色 = C2Rgb("#f0f0f4"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "霜色", .颜色 = C2Rgb("#e9f1f6"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "雪白", .颜色 = C2Rgb("#f0fcff"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "莹白", .颜色 = C2Rgb("#e3f9fd"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "月白", .颜色 = C2Rgb("#d6ecf0"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "象牙白", .颜色 = C2Rgb("#fffbf0"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "缟", .颜色 = C2Rgb("#f2ecde"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "鱼肚白", .颜色 = C2Rgb("#fcefe8"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "白粉", .颜色 = C2Rgb("#fff2df"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "荼白", .颜色 = C2Rgb("#f3f9f1"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "鸭卵青", .颜色 = C2Rgb("#e0eee8"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "素", .颜色 = C2Rgb("#e0f0e9"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "青白", .颜色 = C2Rgb("#c0ebd7"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "蟹壳青", .颜色 = C2Rgb("#bbcdc5"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "花白", .颜色 = C2Rgb("#c2ccd0"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "老银", .颜色 = C2Rgb("#bacac6"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "灰色", .颜色 = C2Rgb("#808080")})
            m.Add(New 色彩 With {.名称 = "苍色", .颜色 = C2Rgb("#75878a")})
            m.Add(New 色彩 With {.名称 = "水色", .颜色 = C2Rgb("#88ada6")})
            m.Add(New 色彩 With {.名称 = "黝", .颜色 = C2Rgb("#6b6882")})
            m.Add(New 色彩 With {.名称 = "乌色", .颜色 = C2Rgb("#725E82")})
            m.Add(New 色彩 With {.名称 = "玄青", .颜色 = C2Rgb("#3d3b4f")})
            m.Add(New 色彩 With {.名称 = "乌黑", .颜色 = C2Rgb("#392F41")})
            m.Add(New 色彩 With {.名称 = "黎", .颜色 = C2Rgb("#75664D")})
            m.Add(New 色彩 With {.名称 = "黧", .颜色 = C2Rgb("#5d513c")})
            m.Add(New 色彩 With {.名称 = "黝黑", .颜色 = C2Rgb("#665757")})
            m.Add(New 色彩 With {.名称 = "缁色", .颜色 = C2Rgb("#493131")})
            m.Add(New 色彩 With {.名称 = "煤黑", .颜色 = C2Rgb("#312520")})
            m.Add(New 色彩 With {.名称 = "漆黑", .颜色 = C2Rgb("#161823")})
            m.Add(New 色彩 With {.名称 = "樱草色", .颜色 = C2Rgb("#eaff56"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "鹅黄", .颜色 = C2Rgb("#fff143"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "鸭黄", .颜色 = C2Rgb("#faff72"), .反色 = Colors.Black})
            m.Add(New 色彩 With {.名称 = "杏黄", .颜色 = C2Rgb("#ffa631")})
            m.Add(New 色彩 With {.名称 = "橙黄", .颜色 = C2Rgb("#ffa400")})
            m.Add(New 色彩 With {.名称 = "橙色", .颜色 = C2Rgb("#fa8c35")})
            m.Add(New 色彩 With {.名称 = "杏红", .颜色 = C2Rgb("#ff8c31")})
            m.Add(New 色彩 With {.名称 = "橘黄", .颜色 = C2Rgb("#ff8936")})
            m.Add(New 色彩 With {.名称 = "橘红", .颜色 = C2Rgb("#ff7500")})
            m.Add(New 色彩 With {.名称 = "藤黄", .颜色 = C2Rgb("#ffb61e")})
            m.Add(New 色彩 With {.名称 = "姜黄", .颜色 = C2Rgb("#ffc773")})
            m.Add(New 色彩 With {.名称 = "雌黄", .颜色 = C2Rgb("#ffc64b")})
            m.Add(New 色彩 With {.名称 = "赤金", .颜色 = C2Rgb("#f2be45")})
            m.Add(New 色彩 With {.名称 = "缃色", .颜色 = C2Rgb("#f0c239")})
            m.Add(New 色彩 With {.名称 = "雄黄", .颜色 = C2Rgb("#e9bb1d")})
            m.Add(New 色彩 With {.名称 = "秋香色", .颜色 = C2Rgb("#d9b611")})
            m.Add(New 色彩 With {.名称 = "金色", .颜色 = C2Rgb("#eacd76")})
            m.Add(New 色彩 With {.名称 = "牙色", .颜色 = C2Rgb("#eedeb0")})
            m.Add(New 色彩 With {.名称 = "枯黄", .颜色 = C2Rgb("#d3b17d")})
            m.Add(New 色彩 With {.名称 = "黄栌", .颜色 = C2Rgb("#e29c45")})
            m.Add(New 色彩 With {.名称 = "乌金", .颜色 = C2Rgb("#a78e44")})
            m.Add(New 色彩 With {.名称 = "昏黄", .颜色 = C2Rgb("#c89b40")})
            m.Add(New 色彩 With {.名称 = "棕黄", .颜色 = C2Rgb("#ae7000")})
            m.Add(New 色彩 With {.名称 = "琥珀", .颜色 = C2Rgb("#ca6924")})
            m.Add(New 色彩 With {.名称 = "棕色", .颜色 = C2Rgb("#b25d25")})
            m.Add(New 色彩 With {.名称 = "茶色", .颜色 = C2Rgb("#b35c44")})
            m.Add(New 色彩 With {.名称 = "棕红", .颜色 = C2Rgb("#9b4400")})
            m.Add(New 色彩 With {.名称 = "赭", .颜色 = C2Rgb("#9c5333")})
            m.Add(New 色彩 With {.名称 = "驼色", .颜色 = C2Rgb("#a88462")})
            m.Add(New 色彩 With {.名称 = "秋色", .颜色 = C2Rgb("#896c39")})
            m.Add(New 色彩 With {.名称 = "棕绿", .颜色 = C2Rgb("#827100")})
            m.Add(New 色彩 With {.名称 = "褐色", .颜色 = C2Rgb("#6E511e")})
            m.Add(New 色彩 With {.名称 = "棕黑", .颜色 = C2Rgb("#7c4b00")})
            m.Add(New 色彩 With {.名称 = "赭色", .颜色 = C2Rgb("#955539")})
            m.Add(New 色彩 With {.名称 = "赭石", .颜色 = C2Rgb("#845a33")})
            m.Add(New 色彩 With {.名称 = "松花色", .颜色 = C2Rgb("#bce672")})
            m.Add(New 色彩 With {.名称 = "柳黄", .颜色 = C2Rgb("#c9dd22")})
            m.Add(New 色彩 With {.名称 = "嫩绿", .颜色 = C2Rgb("#bddd22")})
            m.Add(New 色彩 With {.名称 = "柳绿", .颜色 = C2Rgb("#afdd22")})
            m.Add(New 色彩 With {.名称 = "葱黄", .颜色 = C2Rgb("#a3d900")})
            m.Add(New 色彩 With {.名称 = "葱绿", .颜色 = C2Rgb("#9ed900")})
            m.Add(New 色彩 With {.名称 = "豆绿", .颜色 = C2Rgb("#9ed048")})
            m.Add(New 色彩 With {.名称 = "豆青", .颜色 = C2Rgb("#96ce54")})
            m.Add(New 色彩 With {.名称 = "油绿", .颜色 = C2Rgb("#00bc12")})
            m.Add(New 色彩 With {.名称 = "葱倩", .颜色 = C2Rgb("#0eb83a")})
            m.Add(New 色彩 With {.名称 = "葱青", .颜色 = C2Rgb("#0eb83a")})
            m.Add(New 色彩 With {.名称 = "青葱", .颜色 = C2Rgb("#0aa344")})
            m.Add(New 色彩 With {.名称 = "石绿", .颜色 = C2Rgb("#16a951")})
            m.Add(New 色彩 With {.名称 = "松柏绿", .颜色 = C2Rgb("#21a675")})
            m.Add(New 色彩 With {.名称 = "松花绿", .颜色 = C2Rgb("#057748")})
            m.Add(New 色彩 With {.名称 = "绿沈", .颜色 = C2Rgb("#0c8918")})
            m.Add(New 色彩 With {.名称 = "绿色", .颜色 = C2Rgb("#00E500")})
            m.Add(New 色彩 With {.名称 = "草绿", .颜色 = C2Rgb("#40De5a")})
            m.Add(New 色彩 With {.名称 = "青翠", .颜色 = C2Rgb("#00E079")})
            m.Add(New 色彩 With {.名称 = "青色", .颜色 = C2Rgb("#00E09e")})
            m.Add(New 色彩 With {.名称 = "翡翠色", .颜色 = C2Rgb("#3De1ad")})
            m.Add(New 色彩 With {.名称 = "碧绿", .颜色 = C2Rgb("#2add9c")})
            m.Add(New 色彩 With {.名称 = "玉色", .颜色 = C2Rgb("#2edfa3")})
            m.Add(New 色彩 With {.名称 = "缥", .颜色 = C2Rgb("#7Fecad")})
            m.Add(New 色彩 With {.名称 = "艾绿", .颜色 = C2Rgb("#a4e2c6")})
            m.Add(New 色彩 With {.名称 = "石青", .颜色 = C2Rgb("#7bcfa6")})
            m.Add(New 色彩 With {.名称 = "碧色", .颜色 = C2Rgb("#1bd1a5")})
            m.Add(New 色彩 With {.名称 = "青碧", .颜色 = C2Rgb("#48c0a3")})
            m.Add(New 色彩 With {.名称 = "铜绿", .颜色 = C2Rgb("#549688")})
            m.Add(New 色彩 With {.名称 = "竹青", .颜色 = C2Rgb("#789262")})
            m.Add(New 色彩 With {.名称 = "墨灰", .颜色 = C2Rgb("#758a99")})
            m.Add(New 色彩 With {.名称 = "墨色", .颜色 = C2Rgb("#50616D")})
            m.Add(New 色彩 With {.名称 = "鸦青", .颜色 = C2Rgb("#424c50")})
            m.Add(New 色彩 With {.名称 = "黯", .颜色 = C2Rgb("#41555D")})
            m.Add(New 色彩 With {.名称 = "朱砂", .颜色 = C2Rgb("#ff461f")})
            m.Add(New 色彩 With {.名称 = "火红", .颜色 = C2Rgb("#ff2d51")})
            m.Add(New 色彩 With {.名称 = "朱膘", .颜色 = C2Rgb("#f36838")})
            m.Add(New 色彩 With {.名称 = "妃色", .颜色 = C2Rgb("#ed5736")})
            m.Add(New 色彩 With {.名称 = "洋红暗", .颜色 = C2Rgb("#ff4777")})
            m.Add(New 色彩 With {.名称 = "品红", .颜色 = C2Rgb("#f00056")})
            m.Add(New 色彩 With {.名称 = "粉红", .颜色 = C2Rgb("#ffb3a7")})
            m.Add(New 色彩 With {.名称 = "桃红", .颜色 = C2Rgb("#f47983")})
            m.Add(New 色彩 With {.名称 = "海棠红", .颜色 = C2Rgb("#db5a6b")})
            m.Add(New 色彩 With {.名称 = "樱桃色", .颜色 = C2Rgb("#c93756")})
            m.Add(New 色彩 With {.名称 = "酡颜", .颜色 = C2Rgb("#f9906f")})
            m.Add(New 色彩 With {.名称 = "银红", .颜色 = C2Rgb("#f05654")})
            m.Add(New 色彩 With {.名称 = "大红", .颜色 = C2Rgb("#ff2121")})
            m.Add(New 色彩 With {.名称 = "石榴红", .颜色 = C2Rgb("#f20c00")})
            m.Add(New 色彩 With {.名称 = "绛紫", .颜色 = C2Rgb("#8c4356")})
            m.Add(New 色彩 With {.名称 = "绯红", .颜色 = C2Rgb("#c83c23")})
            m.Add(New 色彩 With {.名称 = "胭脂", .颜色 = C2Rgb("#9d2933")})
            m.Add(New 色彩 With {.名称 = "朱红", .颜色 = C2Rgb("#ff4c00")})
            m.Add(New 色彩 With {.名称 = "丹", .颜色 = C2Rgb("#ff4e20")})
            m.Add(New 色彩 With {.名称 = "彤", .颜色 = C2Rgb("#f35336")})
            m.Add(New 色彩 With {.名称 = "酡红", .颜色 = C2Rgb("#dc3023")})
            m.Add(New 色彩 With {.名称 = "炎", .颜色 = C2Rgb("#ff3300")})
            m.Add(New 色彩 With {.名称 = "茜色", .颜色 = C2Rgb("#cb3a56")})
            m.Add(New 色彩 With {.名称 = "绾", .颜色 = C2Rgb("#a98175")})
            m.Add(New 色彩 With {.名称 = "檀", .颜色 = C2Rgb("#b36d61")})
            m.Add(New 色彩 With {.名称 = "嫣红", .颜色 = C2Rgb("#ef7a82")})
            m.Add(New 色彩 With {.名称 = "洋红", .颜色 = C2Rgb("#ff0097")})
            m.Add(New 色彩 With {.名称 = "枣红", .颜色 = C2Rgb("#c32136")})
            m.Add(New 色彩 With {.名称 = "殷红", .颜色 = C2Rgb("#be002f")})
            m.Add(New 色彩 With {.名称 = "赫赤", .颜色 = C2Rgb("#c91f37")})
            m.Add(New 色彩 With {.名称 = "银朱", .颜色 = C2Rgb("#bf242a")})
            m.Add(New 色彩 With {.名称 = "赤", .颜色 = C2Rgb("#c3272b")})
            m.Add(New 色彩 With {.名称 = "栗色", .颜色 = C2Rgb("#60281e")})
            m.Add(New 色彩 With {.名称 = "玄色", .颜色 = C2Rgb("#622a1d")})
            m.Add(New 色彩 With {.名称 = "蔚蓝", .颜色 = C2Rgb("#70F3Ff")})
            m.Add(New 色彩 With {.名称 = "蓝", .颜色 = C2Rgb("#44cef6")})
            m.Add(New 色彩 With {.名称 = "碧蓝", .颜色 = C2Rgb("#3eede7")})
            m.Add(New 色彩 With {.名称 = "石青蓝", .颜色 = C2Rgb("#1685a9")})
            m.Add(New 色彩 With {.名称 = "靛青", .颜色 = C2Rgb("#177cb0")})
            m.Add(New 色彩 With {.名称 = "靛蓝", .颜色 = C2Rgb("#065279")})
            m.Add(New 色彩 With {.名称 = "花青", .颜色 = C2Rgb("#003472")})
            m.Add(New 色彩 With {.名称 = "宝蓝", .颜色 = C2Rgb("#4b5cc4")})
            m.Add(New 色彩 With {.名称 = "蓝灰色", .颜色 = C2Rgb("#a1afc9")})
            m.Add(New 色彩 With {.名称 = "藏青", .颜色 = C2Rgb("#2E4e7e")})
            m.Add(New 色彩 With {.名称 = "藏蓝", .颜色 = C2Rgb("#3b2e7e")})
            m.Add(New 色彩 With {.名称 = "黛", .颜色 = C2Rgb("#4a4266")})
            m.Add(New 色彩 With {.名称 = "黛绿", .颜色 = C2Rgb("#426666")})
            m.Add(New 色彩 With {.名称 = "黛蓝", .颜色 = C2Rgb("#425066")})
            m.Add(New 色彩 With {.名称 = "黛紫", .颜色 = C2Rgb("#574266")})
            m.Add(New 色彩 With {.名称 = "紫色", .颜色 = C2Rgb("#8d4bbb")})
            m.Add(New 色彩 With {.名称 = "紫酱", .颜色 = C2Rgb("#815463")})
            m.Add(New 色彩 With {.名称 = "酱紫", .颜色 = C2Rgb("#815476")})
            m.Add(New 色彩 With {.名称 = "紫檀", .颜色 = C2Rgb("#4c221b")})
            m.Add(New 色彩 With {.名称 = "绀青", .颜色 = C2Rgb("#003371")})
            m.Add(New 色彩 With {.名称 = "紫棠", .颜色 = C2Rgb("#56004F")})
            m.Add(New 色彩 With {.名称 = "青莲", .颜色 = C2Rgb("#801Dae")})
            m.Add(New 色彩 With {.名称 = "群青", .颜色 = C2Rgb("#4c8dae")})
            m.Add(New 色彩 With {.名称 = "雪青", .颜色 = C2Rgb("#b0a4e3")})
            m.Add(New 色彩 With {.名称 = "丁香色", .颜色 = C2Rgb("#cca4e3")})
            m.Add(New 色彩 With {.名称 = "藕色", .颜色 = C2Rgb("#edd1d8")})
            m.Add(New 色彩 With {.名称 = "藕荷色", .颜色 = C2Rgb("#e4c6d0")})
            Return m
        End Function
    End Class

    ''' <summary>
    ''' A named colour paired with a second colour, 反色. The constructor defaults mean an initializer
    ''' that sets only 名称 and 颜色 still gets a white 反色.
    ''' </summary>
    Public Class 色彩
        ''' <summary>
        ''' Prints all three values. 颜色 and 色彩 read the same field.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "色彩.Tostring(名称=" + 名称 + ",色彩=" + 颜色.ToString() + ",反色=" + 反色.ToString() + ")"
        End Function
        Private _名称 As String
        ''' <summary>
        ''' _色彩 backs both the 颜色 and 色彩 properties, so setting one changes the other.
        ''' </summary>
        Private _色彩 As Color
        Private _反色 As Color
        ''' <summary>
        ''' Defaults are opaque black with a white 反色, under the name 纯黑.
        ''' </summary>
        Public Sub New()
            名称 = "纯黑"
            颜色 = Colors.Black
            反色 = Colors.White
        End Sub
        Public Property 名称 As String
            Get
                Return _名称
            End Get
            Set(ByVal value As String)
                _名称 = value
            End Set
        End Property
        Public Property 颜色 As Color
            Get
                Return _色彩
            End Get
            Set(ByVal value As Color)
                _色彩 = value
            End Set
        End Property
        ''' <summary>
        ''' Alias of 颜色, reading and writing the same field.
        ''' </summary>
        Public Property 色彩 As Color
            Get
                Return _色彩
            End Get
            Set(ByVal value As Color)
                _色彩 = value
            End Set
        End Property
        Public Property 反色 As Color
            Get
                Return _反色
            End Get
            Set(ByVal value As Color)
                _反色 = value
            End Set
        End Property
    End Class
End Class


End Namespace
