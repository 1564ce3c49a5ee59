' Turns paper names into 纸张 portrait/landscape sizes and converts between centimetres and pixels.
' A4 is the base: depending on the Print/Paper setting, its size comes from the default printer,
' cached in the shared A4Size, or from the theoretical 210×297 mm at 96 per inch. Dpi derives
' pixels per inch from A4's portrait width. A3, A5, BMM and every centimetre-based size go through
' A4 or Dpi, so each of them re-reads the settings. GetCurrentDIPScale uses the Win32 imports to
' read the screen's logical pixels per inch.
Imports System.Drawing.Printing
Imports System.Printing
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Forms

Namespace CyvoTo
Public Class 打印纸
    Declare Function SetProcessDPIAware Lib "user32.dll" () As Boolean
    Private Declare Function GetDC Lib "user32.dll" (ByVal ptr As IntPtr) As IntPtr
    Private Const LOGPIXELSX As Integer = 88
    '//逻辑屏幕水平每英寸像素数
    Private Const LOGPIXELSY As Integer = 90
    '//逻辑屏幕垂直每英寸像素数 
    Public Declare Function GetDeviceCaps Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal nIndex As Integer) As Integer
    Declare Function ReleaseDC Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hDc As IntPtr) As IntPtr
    Declare Function CreateDC Lib "gdi32.dll" (
                              ByVal lpszDriver As String,
                              ByVal lpszDevice As String,
                              ByVal lpszOutput As String,
                              ByVal lpInitData As Int64) As IntPtr

    ''' <summary>
    ''' Shared cache of the printer's A4. A Width of 0 means it has not been found yet, so A4 keeps
    ''' querying until it is filled.
    ''' </summary>
    Shared A4Size As PaperSize = New PaperSize("NewA4", 0, 0)

    Property Name As Integer = 11
    Property Direc As Integer = 1
    Private ReadOnly DpiTmp As Double = 0

    ''' <summary>
    ''' Unknown names, including an empty one, fall back to A4. K16D and K16Z can only be reached by
    ''' calling them directly.
    ''' </summary>
    Overloads Shared Function GetPs(t As String) As 纸张
        Select Case t
            Case "A3"
                Return A3()
            Case "A4"
                Return A4()
            Case "A5"
                Return A5()
            Case "B4"
                Return B4()
            Case "B5"
                Return B5()
            Case "K8B"
                Return K8B()
            Case "K8C"
                Return K8C()
            Case "K8Z"
                Return K8Z()
            Case "16K"
                Return K16()
            Case Else
                Return A4()
        End Select
    End Function
    '纸张尺寸函数，未取整
    Overloads Shared Function A3() As 纸张
        ' A3 is built from A4's landscape size. With A4 at 793.7×1122.5, A3 landscape is
        ' 1587.4×1122.5 and A3 portrait is 1122.5×1587.4.
        Dim p = New 纸张
        Dim sz = A4.横向
        p.横向 = New Size(sz.Height * 2, sz.Width)
        p.纵向 = New Size(sz.Width, sz.Height * 2)
        Return p
    End Function

    ''' <summary>
    ''' The default printer's ISO A4, which 001's and 003's globals take when they load. With no default printer, or one
    ''' without A4, A4's own size in 1/96 inch.
    ''' </summary>
    Public Shared Function 默认A4() As PageMediaSize
        Dim 理论A4 As New PageMediaSize(PageMediaSizeName.ISOA4, 210 / 25.4 * 96, 297 / 25.4 * 96)
        Try
            Return If(LocalPrintServer.GetDefaultPrintQueue().GetPrintCapabilities().PageMediaSizeCapability.FirstOrDefault(Function(x) x.PageMediaSizeName.GetValueOrDefault() = PageMediaSizeName.ISOA4), 理论A4)
        Catch ex As Exception
            Return 理论A4
        End Try
    End Function

    Overloads Shared Function A4() As 纸张
        Dim p = New 纸张
        ' 全局默认A4大小为纸张幅面的理论尺寸
        Dim A4Large As PageMediaSize = New PageMediaSize(210 / 25.4 * 96, 297 / 25.4 * 96)
        Try
            ' An empty Scale setting means a divisor of 1.042. A non-numeric value throws, and the
            ' catch falls back to the theoretical A4.
            Dim scale = Setting.Read("Print", "Scale", "")
            Dim scaleVal = CDbl(If(scale = "", 1.042, CDbl(scale)))
            Dim paperFor = Setting.Read("Print", "Paper", "")
            ' When Paper is "1", the size comes from the System.Drawing printer paper list, in
            ' hundredths of an inch, divided by the scale. For example, 827×1169 divided by 1.042
            ' gives about 793.7×1121.9.
            If paperFor = "1" Then
                If A4Size.Width = 0 Then
                    Dim pd = New PrintDocument
                    ' The loop keeps the last size named exactly "A4". If none matches, Width
                    ' stays 0, the theoretical size is used, and the scan runs again on the next
                    ' call.
                    For Each pz As PaperSize In pd.PrinterSettings.PaperSizes
                        Trace.WriteLine(pz.ToString)
                        If pz.PaperName.Equals("A4") Then
                            A4Size = pz
                        End If
                    Next
                End If

                If A4Size.Width <> 0 Then
                    A4Large = New PageMediaSize(A4Size.Width / scaleVal, A4Size.Height / scaleVal)
                End If

            ElseIf paperFor = "0" Then
                If A4Size.Width = 0 Then
                    Dim ss = LocalPrintServer.GetDefaultPrintQueue().GetPrintCapabilities().PageMediaSizeCapability
                    A4Large = ss.FirstOrDefault(Function(x) x.PageMediaSizeName = PageMediaSizeName.ISOA4)
                    ' A4Size is shared by both branches, so whichever branch fills it first
                    ' supplies the size the other branch reads later.
                    A4Size.Width = A4Large.Width
                    A4Size.Height = A4Large.Height
                End If
                A4Large = New PageMediaSize(A4Size.Width, A4Size.Height)
            End If

        Catch ex As Exception

            A4Large = New PageMediaSize(210 / 25.4 * 96, 297 / 25.4 * 96)
        End Try

        p.纵向 = New Size(A4Large.Width, A4Large.Height)
        p.横向 = New Size(A4Large.Height, A4Large.Width)
        Return p
    End Function

    Overloads Shared Function A5() As 纸张
        Dim p = New 纸张
        Dim sz = A4.纵向
        ' With A4 at 793.7×1122.5, this gives 横向 793.7×561.3 and 纵向 561.3×793.7.
        p.横向 = New Size(sz.Width, sz.Height / 2)
        p.纵向 = New Size(sz.Height / 2, sz.Width)
        Return p
    End Function

    Overloads Shared Function B4() As 纸张
        ' Centimetre sizes become pixels as cm × Dpi / 2.54. At Dpi 96, B4 portrait is
        ' 944.9×1334.2. Each Dpi call rebuilds A4.
        Return New 纸张 With {.纵向 = New Size(25 * Dpi() / 2.54, 35.3 * Dpi() / 2.54), .横向 = New Size(35.3 * Dpi() / 2.54, 25 * Dpi() / 2.54)}
    End Function

    Overloads Shared Function B5() As 纸张
        Return New 纸张 With {.纵向 = New Size(17.6 * Dpi() / 2.54, 25 * Dpi() / 2.54), .横向 = New Size(25 * Dpi() / 2.54, 17.6 * Dpi() / 2.54)}
    End Function

    Overloads Shared Function K8B() As 纸张
        Return New 纸张 With {.纵向 = New Size(27 * Dpi() / 2.54, 39 * Dpi() / 2.54), .横向 = New Size(39 * Dpi() / 2.54, 27 * Dpi() / 2.54)}

    End Function

    Overloads Shared Function K8C() As 纸张
        Return New 纸张 With {.纵向 = New Size(26 * Dpi() / 2.54, 37 * Dpi() / 2.54), .横向 = New Size(37 * Dpi() / 2.54, 26 * Dpi() / 2.54)}
    End Function

    Overloads Shared Function K8Z() As 纸张
        Return New 纸张 With {.纵向 = New Size(25.7 * Dpi() / 2.54, 36.4 * Dpi() / 2.54), .横向 = New Size(36.4 * Dpi() / 2.54, 25.7 * Dpi() / 2.54)}
    End Function

    Overloads Shared Function K16() As 纸张
        Return New 纸张 With {.纵向 = New Size(19.5 * Dpi() / 2.54, 27.1 * Dpi() / 2.54), .横向 = New Size(27.1 * Dpi() / 2.54, 19.5 * Dpi() / 2.54)}
    End Function

    Overloads Shared Function K16D() As 纸张
        Return New 纸张 With {.纵向 = New Size(21 * Dpi() / 2.54, 28.5 * Dpi() / 2.54), .横向 = New Size(28.5 * Dpi() / 2.54, 21 * Dpi() / 2.54)}
    End Function


    Overloads Shared Function K16Z() As 纸张
        Return New 纸张 With {.纵向 = New Size(18.5 * Dpi() / 2.54, 26 * Dpi() / 2.54), .横向 = New Size(26 * Dpi() / 2.54, 18.5 * Dpi() / 2.54)}
    End Function

    ''' <summary>
    ''' The margins in 白 are in centimetres and are subtracted from both orientations. At Dpi 96, A4
    ''' with 2 cm left and 2 cm right has a portrait width of 793.7 − 151.2 = 642.5. The results are
    ''' not clamped.
    ''' </summary>
    Overloads Shared Function BMM(纸张 As String, 白 As Thickness) As 纸张
        Dim p As 纸张 = GetPs(纸张)
        Return New 纸张 With {.纵向 = New Size(p.纵向.Width - (白.Left + 白.Right) * Dpi() / 2.54, p.纵向.Height - (白.Top + 白.Bottom) * Dpi() / 2.54), .横向 = New Size(p.横向.Width - (白.Left + 白.Right) * Dpi() / 2.54, p.横向.Height - (白.Top + 白.Bottom) * Dpi() / 2.54)}
    End Function
    Overloads Shared Function Dpi() As Integer
        ' Pixels per inch implied by A4's portrait width: 793.7 / 21 × 2.54 = 96 for the
        ' theoretical A4. A printer-derived A4 shifts this value, and every centimetre-based size
        ' with it.
        Return CInt(A4.纵向.Width / 21 * 2.54)
    End Function
    ''' <summary>
    ''' At Dpi 96, 1 cm becomes 37.8.
    ''' </summary>
    Overloads Shared Function CMPX(CM As Double) As Double
        Return CM * Dpi() / 2.54
    End Function
    Overloads Shared Function PXMM(PX As Double) As Double
        ' The inverse of CMPX, returning centimetres: 96 gives 2.54 at Dpi 96.
        Return PX * 2.54 / Dpi()
    End Function

    ''' <summary>
    ''' Borrows a window handle from a throwaway Panel and reads two device capabilities from its
    ''' DC. It then frees the DC, the Graphics and the Panel, and scales length by the ratio of the
    ''' two values.
    ''' </summary>
    Public Shared Function MillimetersToPixelsWidth(length As Double) As Double
        Dim objPanel As System.Windows.Forms.Panel = New System.Windows.Forms.Panel()
        Dim objGraphic As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(objPanel.Handle)
        Dim objHDC As System.IntPtr = objGraphic.GetHdc()
        Dim nVertRes As Integer = 打印纸.GetDeviceCaps(objHDC, 4)
        Dim nHorRes As Integer = 打印纸.GetDeviceCaps(objHDC, 8)
        objGraphic.ReleaseHdc(objHDC)
        objGraphic.Dispose()
        objPanel.Dispose()
        Return (nHorRes / nVertRes * length)
    End Function
    Public Shared Function GetCurrentDIPScale() As System.Drawing.PointF
        Dim result As System.Drawing.PointF = New System.Drawing.PointF(1.0F, 1.0F)

        ' DPI awareness is set first, for the whole process, so the screen DC reports the real
        ' logical DPI; 144 per inch gives a scale of 1.5. Any failure returns 1, 1.
        Try
            打印纸.SetProcessDPIAware()
            Dim ptr As IntPtr = 打印纸.GetDC(IntPtr.Zero)
            Dim x As Integer = 打印纸.GetDeviceCaps(ptr, 打印纸.LOGPIXELSX)
            Dim y As Integer = 打印纸.GetDeviceCaps(ptr, 打印纸.LOGPIXELSY)
            result.X = x / 96!
            result.Y = y / 96!
            打印纸.ReleaseDC(IntPtr.Zero, ptr)
            Return result
        Catch ex As Exception
        End Try

        Return result
    End Function

End Class
End Namespace
