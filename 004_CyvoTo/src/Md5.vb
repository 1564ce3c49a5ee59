' Provides MD5 helpers that return lowercase hex text for strings and files. The three string
' variants differ in byte encoding (UTF-8, Encoding.Default, ASCII) and in what the 16-character
' form keeps. MD5S and MD5Y take digest bytes 4 to 11, while MD5 takes the first 8 bytes, so their
' 16-character results differ for the same input. Each call creates its own hash provider, and no
' state is shared between calls.
Imports System.IO
Imports System.Text
Imports CyvoTo.FenmetraFunc
Namespace CyvoTo
Public Class Md5
    ''' <summary>
    ''' Hashes the UTF-8 bytes, so ASCII text hashes as before and other characters keep their own
    ''' bytes.
    ''' </summary>
    Public Shared Function MD5S(ByVal strSource As String, Optional ByVal Code As Integer = 32) As String
        Dim byteSource() As Byte
        Dim byteResult() As Byte
        Dim strResult As String
        Dim i As Integer
        byteSource = New System.Text.UTF8Encoding().GetBytes(strSource)
        byteResult = System.Security.Cryptography.HashAlgorithm.Create("MD5").ComputeHash(byteSource)
        strResult = ""
        Select Case Code
            Case 16
                ' Code 16 keeps the middle eight digest bytes, 4 through 11; Hex drops a leading
                ' zero, so PadLeft turns "A" into "0A" before ToLower gives "0a".
                For i = 4 To 11
                    strResult += Hex(byteResult(i)).PadLeft(2, "0")
                Next i
            Case 32
                For i = 0 To 15
                    strResult += Hex(byteResult(i)).PadLeft(2, "0")
                Next i
            ' Any Code other than 16 yields the full 32 characters.
            Case Else
                For i = 0 To 15
                    strResult += Hex(byteResult(i)).PadLeft(2, "0")
                Next i
        End Select

        MD5S = strResult.ToLower
    End Function

    Public Shared Function MD5(ByVal StrSource As String, Optional ByVal Code As Integer = 32) As String
        Dim md5Hash As System.Security.Cryptography.MD5CryptoServiceProvider
        Dim hash() As Byte
        Dim result As String = ""
        md5Hash = New System.Security.Cryptography.MD5CryptoServiceProvider
        ' Encoding.Default depends on the runtime and system settings, so non-ASCII input can hash
        ' differently here than in MD5S.
        hash = md5Hash.ComputeHash(System.Text.Encoding.Default.GetBytes(StrSource))
        Dim strbuilder As New System.Text.StringBuilder
        Dim i As Integer

        For i = 0 To hash.Length - 1
            strbuilder.Append(hash(i).ToString("x2"))
        Next
        Select Case Code
            Case 16
                ' Keeps the first 16 hex characters, digest bytes 0 to 7, unlike MD5S and MD5Y
                ' with 16, which keep bytes 4 to 11.
                result = strbuilder.ToString.Substring(0, 16)
            Case 32
                result = strbuilder.ToString.Substring(0, 32)
            Case Else
                result = strbuilder.ToString.Substring(0, 32)
        End Select

        MD5 = result
    End Function

    ''' <summary>
    ''' Same output as MD5S for ASCII text, but it needs an instance. It keeps ASCIIEncoding, as the
    ''' style files' names are made with it.
    ''' </summary>
    Public Function MD5Y(ByVal strSource As String, ByVal Code As Int16) As String
        Dim byteSource() As Byte
        Dim byteResult() As Byte
        Dim strResult As String
        Dim i As Integer
        ' ASCIIEncoding replaces each non-ASCII character with '?' before hashing.
        byteSource = New System.Text.ASCIIEncoding().GetBytes(strSource)
        byteResult = System.Security.Cryptography.HashAlgorithm.Create("MD5").ComputeHash(byteSource)
        strResult = ""
        Select Case Code
            Case 16
                For i = 4 To 11
                    strResult += Hex(byteResult(i)).PadLeft(2, "0")
                Next i
            Case 32
                For i = 0 To 15
                    strResult += Hex(byteResult(i)).PadLeft(2, "0")
                Next i
            Case Else
                For i = 0 To 15
                    strResult += Hex(byteResult(i)).PadLeft(2, "0")
                Next i
        End Select

        MD5Y = strResult.ToLower
    End Function

    ''' <summary>
    ''' Hashes a temporary copy named path &amp; "e". Copy fails if that name exists, and the copy
    ''' is deleted whether or not hashing succeeds.
    ''' </summary>
    Public Shared Function Md5F(filePath As String) As String

        Dim CalculateHash As StringBuilder = New StringBuilder()
        Using md5Provider As System.Security.Cryptography.MD5CryptoServiceProvider = New System.Security.Cryptography.MD5CryptoServiceProvider()
            File.Copy(filePath, filePath & "e")
            Try
                Using fileStream As FileStream = New FileStream(filePath & "e", FileMode.Open)
                    Dim hash As Byte() = md5Provider.ComputeHash(fileStream)
                    For i As Int32 = 0 To hash.Length - 1
                        CalculateHash.Append(hash(i).ToString("x2"))
                    Next
                End Using
            Finally
                File.Delete(filePath & "e")
            End Try
        End Using
        ' The result is 32 lowercase hex characters from the "x2" format.
        Return CalculateHash.ToString
    End Function
End Class

End Namespace
