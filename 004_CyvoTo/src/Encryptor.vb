Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Drawing

Namespace CyvoTo
Public Class Encryptor
    ''' <summary>
    ''' The key and IV are fixed in the constructor and shared by every encrypt and decrypt call, so
    ''' files can only be read back by an instance built from the same key string.
    ''' </summary>
    Private ENC As SymmetricAlgorithm
    Public Sub New(ByVal key As String)
        ENC = New DESCryptoServiceProvider()
        Dim salt As Byte() = {&H0, &H0, &H0, &H0, &H0, &H0, _
&H0, &H0}
        ' Rfc2898DeriveBytes with a fixed salt makes the same key string always give the same
        ' bytes; DES's smallest legal key and block sizes are 64 bits, so 64 / 8 = 8 bytes each
        ' for key and IV.
        Dim passwordDeriveBytes As New Rfc2898DeriveBytes(key, salt)
        With ENC
            .Key = passwordDeriveBytes.GetBytes(CInt(.LegalKeySizes(0).MinSize / 8))
            .IV = passwordDeriveBytes.GetBytes(CInt(.LegalBlockSizes(0).MinSize / 8))
        End With
    End Sub

    ' 2 加密方法  
    Public Function EncSaveFile(txtText As String, encFile As String) As Boolean
        Try
            Dim fsStream As FileStream = Nothing
            Try
                fsStream = New FileStream(encFile, FileMode.OpenOrCreate)
            Catch ex As Exception

                fsStream.Close()
                Return False
            End Try
            ' OpenOrCreate keeps old content, so the length is cut to zero first; otherwise a
            ' shorter ciphertext would leave stale bytes behind.
            fsStream.SetLength(0)
            Dim csStream As CryptoStream = Nothing
            Try
                csStream = New CryptoStream(fsStream, ENC.CreateEncryptor(), CryptoStreamMode.Write)
                ' Text is stored as UTF-16, the same encoding EncGetFile decodes with.
                Dim bt As Byte() = Encoding.Unicode.GetBytes(txtText)
                csStream.Write(bt, 0, bt.Length)
                Return True
            Catch ex As Exception
                MsgBox(ex.Message)
                Return False
            Finally
                If (Not csStream Is Nothing) Then
                    ' Closing the CryptoStream writes the final padded block before the file
                    ' closes; if that fails, the outer Catch turns the result into False.
                    csStream.Close()
                End If
                fsStream.Close()
            End Try
        Catch ex As Exception
            Return False
        End Try

    End Function

    ' 3解密方法  
    Public Function EncGetFile(encFile As String) As String
        Dim fsStream As FileStream = Nothing
        Try

            fsStream = New FileStream(encFile, FileMode.Open)
            Dim csStream As New CryptoStream(fsStream, ENC.CreateDecryptor(), CryptoStreamMode.Read)
            Dim msText As New MemoryStream()
            csStream.CopyTo(msText)
            Dim bt As Byte() = msText.ToArray()
            Return Encoding.Unicode.GetString(bt)
        Catch ex As Exception
            ' A missing file, a wrong key or damaged data all end here with an empty string.
            Return ""
        Finally
            If (Not fsStream Is Nothing) Then
                fsStream.Close()
            End If
        End Try

    End Function
    Public Function EncGetImage(encFile As String, pic As PictureBox) As Boolean
        Dim fsStream As FileStream = Nothing
        Dim csStream As CryptoStream = Nothing
        Try
            fsStream = New FileStream(encFile, FileMode.Open)
            csStream = New CryptoStream(fsStream, ENC.CreateDecryptor(), CryptoStreamMode.Read)
            Dim msImage As New MemoryStream()
            csStream.CopyTo(msImage)
            ' The position is rewound so the image is decoded from the start; the memory stream
            ' stays open because the Image keeps reading from it.
            msImage.Position = 0
            pic.Image = Image.FromStream(msImage)
            Return True
        Catch ex As Exception
            Return False
        Finally
            If (Not fsStream Is Nothing) Then
                fsStream.Close()
            End If
        End Try
    End Function
End Class
End Namespace
