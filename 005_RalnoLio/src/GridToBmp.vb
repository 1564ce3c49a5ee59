' Renders a WPF Grid to a bitmap at a requested DPI and returns the pixels as PNG or JPEG files, a
' WPF BitmapImage, a System.Drawing.Bitmap or an iTextSharp image for PDF output. Every method
' sizes a RenderTargetBitmap the same way: the grid's ActualWidth and ActualHeight are scaled by
' dpi divided by getLogPiex, and the result is then rendered and encoded. getLogPiex takes that
' divisor from the Print/Dpi setting through GetPrintDpi. It reads the desktop's applied DPI from
' the registry only when that setting is zero. The two file-writing subs report completion through
' the Re event.
Imports System.IO
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Imports Microsoft.Win32
Imports CyvoTo
Imports System.Drawing
Imports iTextSharp.text
Public Class GridToBmp
    Public Property Piex As Single = 打印纸.Dpi()
    ''' <summary>
    ''' Raised with "over" only by RenderVisaulToBitmap and RenderVisaulToJpeg, after the Using has
    ''' closed the file, so a listener can open the finished file.
    ''' </summary>
    Public Event Re(s As String)
    Public Sub RenderVisaulToBitmap(path As String, vsual As Grid, dpi As Integer)
        Using fs As FileStream = New FileStream(path, FileMode.Create)
            ' Pixel size is ActualWidth * dpi / getLogPiex, rounded by CInt. A grid 800 units wide
            ' at dpi 300 with a divisor of 96 gives 2500 pixels. If the print setting holds 300,
            ' the same call gives 800 pixels. The dpi argument is also stored as the bitmap's
            ' resolution.
            Dim renderBitmap As RenderTargetBitmap = New RenderTargetBitmap(CInt(vsual.ActualWidth * dpi / getLogPiex()), CInt(vsual.ActualHeight * dpi / getLogPiex()), dpi, dpi, PixelFormats.Pbgra32)
            renderBitmap.Render(vsual)
            Dim pngImage As PngBitmapEncoder = New PngBitmapEncoder()
            pngImage.Frames.Add(BitmapFrame.Create(renderBitmap))
            pngImage.Save(fs)
        End Using
        RaiseEvent Re("over")
    End Sub
    ''' <summary>
    ''' Works like RenderVisaulToBitmap but encodes as JPEG, which has no alpha channel. The divisor
    ''' is read once into logp and used for both axes.
    ''' </summary>
    Public Sub RenderVisaulToJpeg(path As String, vsual As Grid, dpi As Integer)
        Using fs As FileStream = New FileStream(path, FileMode.Create)
            Dim logp As Single = getLogPiex()
            Dim renderBitmap As RenderTargetBitmap = New RenderTargetBitmap(CInt(vsual.ActualWidth * dpi / logp), CInt(vsual.ActualHeight * dpi / logp), dpi, dpi, PixelFormats.Pbgra32)
            renderBitmap.Render(vsual)
            Dim pngImage As JpegBitmapEncoder = New JpegBitmapEncoder()
            pngImage.Frames.Add(BitmapFrame.Create(renderBitmap))
            pngImage.Save(fs)
        End Using
        RaiseEvent Re("over")
    End Sub
    ''' <summary>
    ''' Writes a PNG file like RenderVisaulToBitmap but raises no event. It only ever returns True,
    ''' so any failure reaches the caller as an exception.
    ''' </summary>
    Public Function VisaulToBitmap(path As String, vsual As Grid, dpi As Integer) As Boolean
        Using fs As FileStream = New FileStream(path, FileMode.Create)
            Dim renderBitmap As RenderTargetBitmap = New RenderTargetBitmap(CInt(vsual.ActualWidth * dpi / getLogPiex()), CInt(vsual.ActualHeight * dpi / getLogPiex()), dpi, dpi, PixelFormats.Pbgra32)
            renderBitmap.Render(vsual)
            Dim pngImage As PngBitmapEncoder = New PngBitmapEncoder()
            pngImage.Frames.Add(BitmapFrame.Create(renderBitmap))
            pngImage.Save(fs)
        End Using
        Return True
    End Function
    ''' <summary>
    ''' Encodes the render as BMP in memory and lets iTextSharp build an image from that stream. Any
    ''' exception is swallowed and the result stays Nothing, so callers must check for it.
    ''' </summary>
    Public Function RenderVisaulToImg(vsual As Grid, dpi As Integer) As iTextSharp.text.Image
        Dim myimg As iTextSharp.text.Image = Nothing

        Try
            Dim renderBitmap As RenderTargetBitmap = New RenderTargetBitmap(CInt(vsual.ActualWidth * dpi / getLogPiex()), CInt(vsual.ActualHeight * dpi / getLogPiex()), dpi, dpi, PixelFormats.Pbgra32)
            renderBitmap.Render(vsual)
            Dim encoder As BitmapEncoder = New BmpBitmapEncoder()
            encoder.Frames.Add(BitmapFrame.Create(renderBitmap))
            Using ms As MemoryStream = New MemoryStream()
                encoder.Save(ms)
                ms.Seek(0, SeekOrigin.Begin)
                ms.Position = 0
                myimg = iTextSharp.text.Image.GetInstance(ms)
            End Using
        Catch ex As Exception
        End Try
        Return myimg
    End Function
    ''' <summary>
    ''' If anything throws, the BitmapImage created up front is still returned, possibly never
    ''' initialised, instead of Nothing.
    ''' </summary>
    Public Function RenderVisaulToMem(vsual As Grid, dpi As Integer) As Object
        Dim bitm As BitmapImage = New BitmapImage()
        Try
            Dim renderBitmap As RenderTargetBitmap = New RenderTargetBitmap(CInt(vsual.ActualWidth * dpi / getLogPiex()), CInt(vsual.ActualHeight * dpi / getLogPiex()), dpi, dpi, PixelFormats.Pbgra32)
            renderBitmap.Render(vsual)
            Dim encoder As BitmapEncoder = New PngBitmapEncoder()
            encoder.Frames.Add(BitmapFrame.Create(renderBitmap))
            Using ms As Stream = New MemoryStream()
                encoder.Save(ms)
                ms.Seek(0, SeekOrigin.Begin)
                ms.Position = 0
                bitm.BeginInit()
                ' OnLoad makes EndInit decode the whole stream at once, so the image stays usable
                ' after the Using disposes the MemoryStream.
                bitm.CacheOption = BitmapCacheOption.OnLoad
                bitm.StreamSource = ms
                bitm.EndInit()
            End Using
        Catch ex As Exception
        End Try
        Return bitm
    End Function
    Public Function BitmapImage2Bitmap(vsual As Grid, dpi As Integer) As System.Drawing.Bitmap
        Dim renderBitmap As RenderTargetBitmap = New RenderTargetBitmap(CInt(vsual.ActualWidth * dpi / getLogPiex()), CInt(vsual.ActualHeight * dpi / getLogPiex()), dpi, dpi, PixelFormats.Pbgra32)
        renderBitmap.Render(vsual)
        Dim encoder As BitmapEncoder = New BmpBitmapEncoder()
        encoder.Frames.Add(BitmapFrame.Create(renderBitmap))
        Using ms As MemoryStream = New MemoryStream()
            encoder.Save(ms)
            Using bmp As New Bitmap(ms)
            ' Copying into a new Bitmap frees the result from the stream and from bmp, which are
            ' both disposed on return. A GDI+ bitmap still tied to a closed stream can fail when
            ' it is drawn or saved.
            Dim map2 As New System.Drawing.Bitmap(bmp)
            Return map2
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Shared version of BitmapImage2Bitmap for callers that have no instance. It uses the same
    ''' sizing, BMP encoding and copy.
    ''' </summary>
    Public Shared Function 截图(vsual As Grid, dpi As Integer) As System.Drawing.Bitmap
        Dim renderBitmap As RenderTargetBitmap = New RenderTargetBitmap(CInt(vsual.ActualWidth * dpi / getLogPiex()), CInt(vsual.ActualHeight * dpi / getLogPiex()), dpi, dpi, PixelFormats.Pbgra32)
        renderBitmap.Render(vsual)
        Using ms As MemoryStream = New MemoryStream()
            Dim eb = New BmpBitmapEncoder()
            eb.Frames.Add(BitmapFrame.Create(renderBitmap))
            eb.Save(ms)
            Using bmp As New Bitmap(ms)
            Dim map2 As New System.Drawing.Bitmap(bmp)
            Return map2
            End Using
        End Using
    End Function
    Public Function BitmapImage2TIFF(vsual As Grid, dpi As Integer) As System.Drawing.Bitmap
        Try
            ' RenderTargetBitmap draws only in Pbgra32 (not Cmyk32), as BitmapImage2Bitmap renders; the caller writes it as TIFF.
            Return BitmapImage2Bitmap(vsual, dpi)
        Catch ex As Exception
            ' A failure is written to the trace output and Nothing is returned instead of an
            ' exception.
            Trace.WriteLine(ex.ToString())
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Does the same BMP-to-iTextSharp conversion as RenderVisaulToImg, but exceptions reach the
    ''' caller instead of producing Nothing.
    ''' </summary>
    Public Function BitmapImage2Img(vsual As Grid, dpi As Integer) As iTextSharp.text.Image
        Dim renderBitmap As RenderTargetBitmap = New RenderTargetBitmap(CInt(vsual.ActualWidth * dpi / getLogPiex()), CInt(vsual.ActualHeight * dpi / getLogPiex()), dpi, dpi, PixelFormats.Pbgra32)
        renderBitmap.Render(vsual)
        Dim enc2 As BmpBitmapEncoder = New BmpBitmapEncoder()
        enc2.Frames.Add(BitmapFrame.Create(renderBitmap))

        Using ms As MemoryStream = New MemoryStream()
            enc2.Save(ms)
            ms.Seek(0, SeekOrigin.Begin)
            ms.Position = 0
            Return iTextSharp.text.Image.GetInstance(ms)
        End Using
    End Function

    ''' <summary>
    ''' Returns the divisor for every render size. A nonzero value from GetPrintDpi is used first.
    ''' Only zero leads to AppliedDPI under the current user's WindowMetrics key. 96 is used when
    ''' that key or value is absent, or when reading or parsing fails, in which case the error is
    ''' logged.
    ''' </summary>
    Public Shared Function getLogPiex() As Single
        Dim printDpi As Single = GetPrintDpi()
        If printDpi = 0 Then
            Dim dpi = 96.0F
            Try
                Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Control Panel\Desktop\WindowMetrics")
                If Not key Is Nothing Then
                    Dim objValue As Object = key.GetValue("AppliedDPI")
                    If objValue IsNot Nothing Then
                        dpi = Single.Parse(objValue.ToString())
                    End If
                    key.Close()
                End If
            Catch ex As Exception
                dpi = 96.0F
                Tlog.Msg(ex, "易字帖")
            End Try
            Return dpi
        Else
            Return printDpi
        End If
    End Function

    ''' <summary>
    ''' Reads Print/Dpi, passing 234 as the default. An empty result writes 0 back to the setting
    ''' and returns 96 for this call. Otherwise the value is converted with CInt, so "300" gives
    ''' 300.
    ''' </summary>
    Private Shared Function GetPrintDpi() As Single
        Dim dpi = 96.0F
        Dim pd = Setting.Read("Print", "Dpi", 234)
        If pd Is Nothing Or pd.Length <= 0 Then
            Setting.Write("Print", "Dpi", 0)
        Else
            dpi = CInt(pd)
        End If
        Return dpi
    End Function
End Class
