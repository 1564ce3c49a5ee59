Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Text
Imports System.Windows.Media.Imaging
Imports System.IO
Imports System.Printing

Imports System.Drawing.Drawing2D

Namespace CyvoTo
Public Class EXIF
    ''' <summary>
    ''' Tag ids usable as the id argument of SetExif and GetExif; 37510 is also the EXIF tag used by
    ''' the /app1/ifd/exif queries below.
    ''' </summary>
    Enum Propty
        版权信息 = 33432
        用户注释 = 37510
    End Enum

    ''' <summary>
    ''' Property item type codes as used by GDI+; SetExif always writes type 1, a plain byte array.
    ''' </summary>
    Enum Type
        PropertyTagTypeByte = 1
        PropertyTagTypeASCII = 2
        PropertyTagTypeShort = 3
        PropertyTagTypeLong = 4
        PropertyTagTypeRational = 5
        PropertyTagTypeUndefined = 7
        PropertyTagTypeSLONG = 9
        PropertyTagTypeSRational = 10
    End Enum
    Public Class Img
        ''' <summary>
        ''' Rewrites the image at p in place with one property item set to value.
        ''' </summary>
        Public Shared Sub SetExif(ByVal p As String, ByVal id As Integer, ByVal value As String)
            ' The file is copied into memory first, so the Image does not hold the file open and
            ' Save can overwrite the same path.
            Dim srcBitmap As Image = Image.FromStream(New MemoryStream(System.IO.File.ReadAllBytes(p)))
            ' An existing property item is reused as a template because PropertyItem cannot be
            ' constructed directly; the image must already carry at least one item, or the index
            ' throws.
            Dim item As PropertyItem = srcBitmap.PropertyItems(0)
            item.Id = id
            item.Type = Type.PropertyTagTypeByte
            ' The text is stored as UTF-8 bytes and Len must equal the byte count, e.g. "abc"
            ' gives 3.
            item.Value = System.Text.Encoding.UTF8.GetBytes(value)
            item.Len = item.Value.Length
            srcBitmap.SetPropertyItem(item)
            srcBitmap.Save(p)
            srcBitmap.Dispose()
        End Sub
        Public Shared Function GetExif(ByVal p As String, ByVal id As Integer) As String
            ' Any failure, including a tag the image lacks, ends in the Catch and yields an empty
            ' string; the bytes are decoded as UTF-8, matching SetExif.
            Try
                Dim srcBitmap As Image = Image.FromFile(p)
                Dim item As PropertyItem = srcBitmap.GetPropertyItem(id)
                Dim text As String = System.Text.Encoding.UTF8.GetString(item.Value)
                srcBitmap.Dispose()
                Return text
            Catch ex As Exception

                Return ""
            End Try

        End Function
        Public Shared Sub 写注释(ByVal imageFlePath As String, ByVal comments As String)
            Dim dirName As String = Path.GetDirectoryName(imageFlePath)
            Dim baseName As String = Path.GetFileNameWithoutExtension(imageFlePath)
            ' The extension is reduced to upper-case letters, e.g. "photo.png" gives "PNG"; only
            ' that exact value picks the PNG path, and every other extension is treated as JPEG.
            Dim extName As String = Trim(UCase(Path.GetExtension(imageFlePath)).Replace(".", ""))

            Dim imageDecoder As BitmapDecoder = Nothing
            Dim frame As BitmapFrame = Nothing

            Try
                ' A path that does not exist is skipped without any message.
                If File.Exists(imageFlePath) Then
                    ' OnLoad caching decodes everything before the stream closes, which is what
                    ' lets the same file be reopened with FileMode.Create further down.
                    Using fs As Stream = New FileStream(imageFlePath, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
                        If extName = "PNG" Then
                            imageDecoder = New PngBitmapDecoder(fs, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.OnLoad)
                        Else
                            imageDecoder = New JpegBitmapDecoder(fs, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.OnLoad)
                        End If
                    End Using
                    ' Only the first frame is passed to the encoder, so further frames of a
                    ' multi-frame image are not carried into the saved file.
                    frame = imageDecoder.Frames(0)

                    If frame IsNot Nothing Then
                        If extName = "PNG" Then
                            ' Decoded metadata is frozen, so a clone is edited instead; PNG text
                            ' goes into the Description text entry.
                            Dim metadata As BitmapMetadata = TryCast(frame.Metadata.Clone(), BitmapMetadata)
                            metadata.SetQuery("/Text/Description", comments)
                            Dim pngEncoder As BitmapEncoder = New PngBitmapEncoder()
                            ' The original frame, thumbnail and color contexts are kept; only the
                            ' metadata is swapped.
                            pngEncoder.Frames.Add(BitmapFrame.Create(frame, frame.Thumbnail, metadata, frame.ColorContexts))
                            ' FileMode.Create truncates the original file before the re-encoded
                            ' image is written.
                            Using fs As Stream = File.Open(imageFlePath, FileMode.Create, FileAccess.ReadWrite)
                                ''保存图片
                                pngEncoder.Save(fs)
                            End Using
                        Else
                            Dim metadata As BitmapMetadata = TryCast(frame.Metadata.Clone(), BitmapMetadata)
                            ' A JPEG whose metadata cannot be cast to BitmapMetadata leaves the
                            ' file unchanged without any message.
                            If metadata IsNot Nothing Then
                                ' For non-PNG files the comment goes into EXIF tag 37510 inside
                                ' the APP1 segment.
                                metadata.SetQuery("/app1/ifd/exif:{uint=37510}", comments)

                                Dim jpegEncoder As JpegBitmapEncoder = New JpegBitmapEncoder()
                                '新建图片编码器
                                jpegEncoder.Frames.Add(BitmapFrame.Create(frame, frame.Thumbnail, metadata, frame.ColorContexts))
                                Using fs As Stream = File.Open(imageFlePath, FileMode.Create, FileAccess.ReadWrite)
                                    ''保存图片
                                    jpegEncoder.Save(fs)
                                End Using
                            End If
                        End If
                    Else
                        MsgBox("无法写入")
                    End If
                End If
            Catch ex As Exception
                ' Any decode, metadata or write failure is logged and not rethrown.
                Tlog.输出(ex)
            End Try

        End Sub
        ''' <summary>
        ''' Same PNG write as in 写注释, but without an existence check or exception handling, so
        ''' failures reach the caller.
        ''' </summary>
        Public Shared Sub 写PNG(ByVal imageFlePath As String, ByVal comments As String)
            Dim frame As BitmapFrame = Nothing
            Dim pngDecoder As PngBitmapDecoder = Nothing
            Using fs As Stream = File.Open(imageFlePath, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)

                pngDecoder = New PngBitmapDecoder(fs, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.OnLoad)


            End Using
            ' Closing the stream before this is fine because OnLoad already loaded the pixels and
            ' metadata.
            frame = pngDecoder.Frames(0)

            If frame IsNot Nothing Then
                Dim metadata As BitmapMetadata = TryCast(frame.Metadata.Clone(), BitmapMetadata)
                If metadata IsNot Nothing Then
                    ' Nothing is written unless the cloned metadata is a BitmapMetadata; otherwise
                    ' the file is left untouched.
                    metadata.SetQuery("/Text/Description", comments)

                    Dim pngEncoder As PngBitmapEncoder = New PngBitmapEncoder()

                    '新建图片编码器

                    pngEncoder.Frames.Add(BitmapFrame.Create(frame, frame.Thumbnail, metadata, frame.ColorContexts))
                    Using fs As Stream = File.Open(imageFlePath, FileMode.Create, FileAccess.ReadWrite)
                        ''保存图片
                        pngEncoder.Save(fs)
                    End Using
                End If
            End If
        End Sub
        Public Shared Function 读PNG(ByVal imageFlePath As String) As String
            ' The path is first passed through 寻址.绝对地址; an empty result or a missing file returns
            ' the literal "{}" without reading anything.
            imageFlePath = 寻址.绝对地址(imageFlePath)
            Dim bitmapComments As String = ""
            If imageFlePath <> "" And File.Exists(imageFlePath) Then
                Dim readBitmapFrame As BitmapFrame = Nothing
                Dim readBitmapDecoder As BitmapDecoder = Nothing
                ' A decoding failure is logged and leaves the frame Nothing, so the method returns
                ' an empty string.
                Try
                    Using fs As Stream = File.Open(imageFlePath, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)

                        readBitmapDecoder = New PngBitmapDecoder(fs, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.OnLoad)

                    End Using
                    readBitmapFrame = readBitmapDecoder.Frames(0)

                Catch ex As Exception
                    Tlog.输出(">>>>>" & ex.ToString, False)
                End Try


                If readBitmapFrame IsNot Nothing Then
                    Dim readBitmapMetadata As BitmapMetadata = TryCast(readBitmapFrame.Metadata.Clone(), BitmapMetadata)
                    If readBitmapMetadata IsNot Nothing Then

                        Try
                            ' GetQuery returns Nothing when the Description entry is absent;
                            ' ToString then throws, the Catch swallows it, and the result stays
                            ' empty.
                            bitmapComments = readBitmapMetadata.GetQuery("/Text/Description").ToString
                        Catch ex As Exception

                        End Try

                    End If
                End If
            Else
                bitmapComments = "{}"
            End If
            Return bitmapComments
        End Function
        ''' <summary>
        ''' Writes EXIF tag 37510 as the non-PNG branch of 写注释 does; FileShare.None keeps other
        ''' handles off the file while it is decoded.
        ''' </summary>
        Public Shared Sub addImageComment(ByVal imageFlePath As String, ByVal comments As String)
            Dim dirName As String = Path.GetDirectoryName(imageFlePath)
            Dim baseName As String = Path.GetFileNameWithoutExtension(imageFlePath)
            Dim extName As String = Trim(UCase(Path.GetExtension(imageFlePath)).Replace(".", ""))

            Dim imageDecoder As BitmapDecoder = Nothing
            Dim frame As BitmapFrame = Nothing

            If File.Exists(imageFlePath) Then
                Using fs As Stream = File.Open(imageFlePath, FileMode.Open, FileAccess.ReadWrite, FileShare.None)

                    If extName = "PNG" Then
                        imageDecoder = New PngBitmapDecoder(fs, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.OnLoad)
                    Else


                        imageDecoder = New JpegBitmapDecoder(fs, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.OnLoad)
                    End If

                End Using
                ' Decoding and writing errors are not caught here and reach the caller.
                frame = imageDecoder.Frames(0)

                If frame IsNot Nothing Then
                    Dim metadata As BitmapMetadata = TryCast(frame.Metadata.Clone(), BitmapMetadata)
                    If metadata IsNot Nothing Then

                        metadata.SetQuery("/app1/ifd/exif:{uint=37510}", comments)

                        Dim jpegEncoder As JpegBitmapEncoder = New JpegBitmapEncoder()
                        '新建图片编码器
                        jpegEncoder.Frames.Add(BitmapFrame.Create(frame, frame.Thumbnail, metadata, frame.ColorContexts))
                        '输出到文件。
                        Using fs As Stream = File.Open(imageFlePath, FileMode.Create, FileAccess.ReadWrite)
                            ''保存图片
                            jpegEncoder.Save(fs)
                        End Using
                    End If
                End If
            End If

        End Sub
        ''' <summary>
        ''' Reads EXIF tag 37510 whatever the extension; a missing file gives an empty string.
        ''' </summary>
        Public Shared Function extractComment(ByVal imageFilePath As String) As String

            Dim bitmapComments As String = ""
            Dim dirName As String = Path.GetDirectoryName(imageFilePath)
            Dim baseName As String = Path.GetFileNameWithoutExtension(imageFilePath)
            Dim extName As String = Trim(UCase(Path.GetExtension(imageFilePath)).Replace(".", ""))

            Dim readBitmapDecoder As BitmapDecoder = Nothing
            Dim readBitmapFrame As BitmapFrame = Nothing

            Dim afileInfo As New FileInfo(imageFilePath)

            If File.Exists(imageFilePath) Then
                ' FileShare.None makes the open fail if another process holds the file, and that
                ' exception is not caught.
                Using fs As Stream = File.Open(imageFilePath, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                    If extName = "PNG" Then
                        readBitmapDecoder = New PngBitmapDecoder(fs, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.OnLoad)
                    Else
                        readBitmapDecoder = New JpegBitmapDecoder(fs, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.OnLoad)
                    End If
                End Using
                readBitmapFrame = readBitmapDecoder.Frames(0)

                Dim readBitmapMetadata As BitmapMetadata = TryCast(readBitmapFrame.Metadata, BitmapMetadata)
                If readBitmapFrame IsNot Nothing Then

                    Dim xreadBitmapMetadata As BitmapMetadata = TryCast(readBitmapFrame.Metadata.Clone(), BitmapMetadata)
                    If xreadBitmapMetadata IsNot Nothing Then
                        ' The query result is an Object; If substitutes an empty string when the
                        ' tag is absent before ToString is applied.
                        bitmapComments = If(xreadBitmapMetadata.GetQuery("/app1/ifd/exif:{uint=37510}"), "").ToString
                    End If
                End If
            End If

            Return bitmapComments
        End Function
        ''' <summary>
        ''' Reads back what 写注释 writes: the Description text for PNG and tag 37510 for every other
        ''' extension; a missing file returns an empty string.
        ''' </summary>
        Public Shared Function 读注释(ByVal imageFilePath As String) As String
            Dim bitmapComments As String = ""
            Dim dirName As String = Path.GetDirectoryName(imageFilePath)
            Dim baseName As String = Path.GetFileNameWithoutExtension(imageFilePath)
            Dim extName As String = Trim(UCase(Path.GetExtension(imageFilePath)).Replace(".", ""))

            Dim readBitmapDecoder As BitmapDecoder = Nothing
            Dim readBitmapFrame As BitmapFrame = Nothing
            Dim afileInfo As New FileInfo(imageFilePath)
            If File.Exists(imageFilePath) Then
                Using fs As Stream = File.Open(imageFilePath, FileMode.Open, FileAccess.ReadWrite, FileShare.None)

                    If extName = "PNG" Then
                        readBitmapDecoder = New PngBitmapDecoder(fs, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.OnLoad)
                    Else
                        readBitmapDecoder = New JpegBitmapDecoder(fs, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.OnLoad)
                    End If
                End Using
                readBitmapFrame = readBitmapDecoder.Frames(0)
                Dim readBitmapMetadata As BitmapMetadata = TryCast(readBitmapFrame.Metadata, BitmapMetadata)
                If readBitmapFrame IsNot Nothing Then
                    Dim xreadBitmapMetadata As BitmapMetadata = TryCast(readBitmapFrame.Metadata.Clone(), BitmapMetadata)
                    If xreadBitmapMetadata IsNot Nothing Then
                        Dim str As String = ""
                        If (extName = "PNG") Then
                            ' If the PNG has no Description entry, GetQuery returns Nothing and,
                            ' unlike the JPEG branch, the method returns Nothing instead of an
                            ' empty string.
                            bitmapComments = xreadBitmapMetadata.GetQuery("/Text/Description")
                        Else
                            str = If(xreadBitmapMetadata.GetQuery("/app1/ifd/exif:{uint=37510}"), "")
                            bitmapComments = str
                        End If
                    End If
                End If
            End If

            Return bitmapComments
        End Function


    End Class

End Class
End Namespace
