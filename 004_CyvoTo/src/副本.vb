Imports System.IO

Namespace CyvoTo
Public Class 副本
    Public Shared Function 图像(fileName As String) As Bitmap
        ' Decoding from a byte copy leaves the file unlocked.
        Dim imageBytes() As Byte = File.ReadAllBytes(fileName)
        Using ms As New MemoryStream(imageBytes)
            ' The copy detaches the image from the stream that is disposed on return.
            Using streamImage As Image = Image.FromStream(ms)
                Return New Bitmap(streamImage)
            End Using
        End Using
    End Function

    Public Shared Function 图像(B As Bitmap) As Bitmap
        ' Create a new memory stream
        Using memoryStream As New IO.MemoryStream()

            ' Save the bitmap to the memory stream
            B.Save(memoryStream, Drawing.Imaging.ImageFormat.Bmp)

            ' Reset the memory stream position
            memoryStream.Seek(0, IO.SeekOrigin.Begin)

            ' Create a new bitmap from the memory stream, detached from the stream
            Using streamBitmap As New Bitmap(memoryStream)
                Dim newBitmap As New Bitmap(streamBitmap)

                ' Return the new bitmap
                Return newBitmap
            End Using
        End Using
    End Function
End Class
End Namespace
