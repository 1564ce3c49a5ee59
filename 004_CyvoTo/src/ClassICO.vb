Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Interop
Imports System.Windows.Media.Imaging


Namespace CyvoTo
Public NotInheritable Class IconUtilities

    <DllImport("gdi32.dll", SetLastError:=True)>
    Private Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean

    End Function
    ''' <summary>
    ''' The private constructor leaves the shared method as the only entry point.
    ''' </summary>
    Private Sub New()

    End Sub
    Public Shared Function ToImageSource(icon As Icon) As Windows.Media.ImageSource
        Dim bitMap As Bitmap = icon.ToBitmap()
        ' GetHbitmap makes a separate GDI bitmap, so the temporary managed Bitmap can be disposed
        ' at once.
        Dim hBitMap As IntPtr = bitMap.GetHbitmap()
        bitMap.Dispose()

        ' With no palette, an empty rectangle and default size options, the whole image is copied
        ' at its own size into a WPF source that no longer needs the handle.
        Dim wpfBitMap As Windows.Media.ImageSource = System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(
                                                                                            hBitMap,
                                                                                            IntPtr.Zero,
                                                                                             Int32Rect.Empty,
                                                                                             BitmapSizeOptions.FromEmptyOptions())

        ' The GDI handle must be freed by hand; because SetLastError is set, Win32Exception picks
        ' up the failure code.
        If Not DeleteObject(hBitMap) Then
            Throw New Win32Exception()        '  释放图像资源
        End If
        Return wpfBitMap
    End Function
End Class
Public NotInheritable Class BitMapUtilities
    Private Sub New()
    End Sub
    <DllImport("gdi32.dll", SetLastError:=True)>
    Private Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean

    End Function
    Public Shared Function ToImageSource(Bit As System.Drawing.Bitmap) As System.Windows.Media.ImageSource
        Dim bitMap As System.Drawing.Bitmap = Bit
        ' The caller's Bitmap is not disposed here; only the temporary GDI handle is created and
        ' freed, in the same way as IconUtilities.
        Dim hBitMap As IntPtr = bitMap.GetHbitmap()
        Dim wpfBitMap As Windows.Media.ImageSource = System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(
hBitMap,
IntPtr.Zero,
 System.Windows.Int32Rect.Empty,
 BitmapSizeOptions.FromEmptyOptions())
        If Not DeleteObject(hBitMap) Then
            Throw New Win32Exception()        '  释放图像资源
        End If
        Return wpfBitMap
    End Function
End Class
End Namespace
