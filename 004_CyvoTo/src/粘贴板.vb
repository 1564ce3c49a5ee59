Imports System.Threading
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports WinClip = System.Windows.Clipboard

Namespace CyvoTo
    ''' <summary>
    ''' Watches the clipboard for the picture editors. 开始 starts a background STA thread that looks
    ''' at the clipboard twice a second and raises 返回数据 on that thread whenever what it holds
    ''' changes; what it held at 开始 raises nothing. The Shared members read and clear it.
    ''' </summary>
    Public Class 粘贴板
        Public Enum 数据类型
            文本 = 0
            单文件 = 1
            多文件 = 2
            位图 = 3
            位图组 = 4
            其他 = 5
            ' The names the other editors use for the same kinds: a picture, and a list of files.
            图片 = 位图
            剪贴板图片 = 位图
            文件 = 多文件
            文件拖放 = 多文件
        End Enum

        Public Event 返回数据(d As 数据类型)

        Private Shared ReadOnly 图片后缀 As String() = {".png", ".jpg", ".jpeg", ".bmp", ".gif", ".tif", ".tiff"}

        Public Sub 开始()
            Dim t As New Thread(AddressOf 监视) With {.IsBackground = True}
            t.SetApartmentState(ApartmentState.STA)
            t.Start()
        End Sub

        Private Sub 监视()
            Dim 上次 As String = Nothing
            Do
                Dim d As 数据类型 = 数据类型.其他, 标记 As String = ""
                Try
                    ' Any file list counts as 多文件, the kind every editor opens.
                    If WinClip.ContainsFileDropList() Then
                        d = 数据类型.多文件 : 标记 = String.Join("|", WinClip.GetFileDropList().Cast(Of String)())
                    ElseIf WinClip.ContainsImage() Then
                        d = 数据类型.位图
                    ElseIf WinClip.ContainsText() Then
                        d = 数据类型.文本 : 标记 = WinClip.GetText()
                    End If
                    标记 = d & ":" & 标记
                Catch ex As Exception
                    ' Another program holds the clipboard; look again next time.
                    标记 = 上次
                End Try
                If 上次 Is Nothing Then
                    上次 = 标记
                ElseIf 标记 <> 上次 Then
                    上次 = 标记
                    RaiseEvent 返回数据(d)
                End If
                Thread.Sleep(500)
            Loop
        End Sub

        ''' <summary>A transparent w×h picture.</summary>
        Public Shared Function 空白BS(w As Integer, h As Integer) As BitmapSource
            Return BitmapSource.Create(w, h, 96, 96, PixelFormats.Bgra32, Nothing, New Byte(w * h * 4 - 1) {}, w * 4)
        End Function

        ''' <summary>The picture on the clipboard, or Nothing.</summary>
        Public Shared Function 图片() As BitmapSource
            Return WinClip.GetImage()
        End Function

        ''' <summary>True when the clipboard holds no picture, or the same pixels as 旧.</summary>
        Public Shared Function 比较图片(旧 As BitmapSource) As Boolean
            Dim 新 = 图片()
            If 新 Is Nothing Then Return True
            If 旧 Is Nothing OrElse 新.PixelWidth <> 旧.PixelWidth OrElse 新.PixelHeight <> 旧.PixelHeight Then Return False
            Return 像素(新).SequenceEqual(像素(旧))
        End Function

        Private Shared Function 像素(b As BitmapSource) As Byte()
            Dim c As New FormatConvertedBitmap(b, PixelFormats.Bgra32, Nothing, 0)
            Dim p(c.PixelWidth * c.PixelHeight * 4 - 1) As Byte
            c.CopyPixels(p, c.PixelWidth * 4, 0)
            Return p
        End Function

        ''' <summary>The picture on the clipboard as a GDI+ bitmap, or Nothing.</summary>
        Public Shared Function 读图片() As Bitmap
            Dim i = System.Windows.Forms.Clipboard.GetImage()
            Return If(i Is Nothing, Nothing, New Bitmap(i))
        End Function

        ''' <summary>The first picture file in the clipboard's file list, or "".</summary>
        Public Shared Function 首个图片() As String
            If Not WinClip.ContainsFileDropList() Then Return ""
            For Each f In WinClip.GetFileDropList()
                If 图片后缀.Contains(IO.Path.GetExtension(f).ToLower()) Then Return f
            Next
            Return ""
        End Function

        Public Shared Sub 清理图片()
            WinClip.Clear()
        End Sub
    End Class
End Namespace
