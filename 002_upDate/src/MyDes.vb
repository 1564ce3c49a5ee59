' Encrypts text with DES into lowercase hex and decrypts it back, taking the 8-byte key from the
' first eight and the IV from the last eight characters of Skey. Skey starts as a 32-character MD5
' digest of a fixed seed and can be replaced raw through TheKay or hashed through TheKey. Encr
' draws a fresh 16-character key from the current Unix time, encrypts, and hides that key inside
' the hex output; Decr cuts it out, restores Skey and calls decrypt, which reads Skey.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Public Class MyDes
    '定义des加密对象
    Private Skey As String = ""
    Private InPutS As String = ""
    Private OutS As String = ""
    Public Property Fname As String = ""
    Public Event ReturnStr(ByVal str As String)


    Public Sub New()
        Skey = Me.GetLove
    End Sub

    Public Property TheKay As String
        Set(value As String)
            Skey = value
        End Set
        Get
            Return Skey
        End Get
    End Property
    ''' <summary>
    ''' Unlike TheKay, the value is hashed to 32 hex characters, so a string of any length yields a
    ''' usable key.
    ''' </summary>
    Public Property TheKey As String
        Set(value As String)
            Skey = MD5Y(value, 32)
        End Set
        Get
            Return Skey
        End Get
    End Property

    Public Function encrypt() As String
        Dim dP As New DESCryptoServiceProvider
        Dim byKey() As Byte
        Dim byIv() As Byte

        '窃取函数返回的对象
        Dim byEnc() As Byte = System.Text.Encoding.Default.GetBytes(InPutS)
        '窃取密钥
        byKey = System.Text.Encoding.ASCII.GetBytes(Left(Skey, 8))
        dP.Key = byKey
        Trace.WriteLine("DES.Key set")
        byIv = System.Text.Encoding.ASCII.GetBytes(Right(Skey, 8))
        dP.IV = byIv
        '窃取流对象
        Dim ms As New MemoryStream
        Dim cst As New CryptoStream(ms, dP.CreateEncryptor, CryptoStreamMode.Write)
        cst.Write(byEnc, 0, byEnc.Length)
        ' FlushFinalBlock writes the padded last block, so output is a multiple of 8 bytes: 5
        ' input bytes give 8 bytes and 16 hex characters.
        cst.FlushFinalBlock()

        Dim sb As New StringBuilder()
        For Each b As Byte In ms.ToArray()
            sb.AppendFormat("{0:x2}", b)
        Next
        Return sb.ToString()
    End Function

    Public Function encrypt(ByVal s As String) As String
        Dim dP As New DESCryptoServiceProvider
        Dim byKey() As Byte
        Dim byIv() As Byte

        ' Encoding.Default is the system code page, and decrypt decodes with the same one.
        Dim byEnc() As Byte = System.Text.Encoding.Default.GetBytes(s)

        byKey = System.Text.Encoding.ASCII.GetBytes(Left(Skey, 8))
        dP.Key = byKey
        byIv = System.Text.Encoding.ASCII.GetBytes(Right(Skey, 8))
        dP.IV = byIv
        '窃取流对象
        Dim ms As New MemoryStream
        Dim cst As New CryptoStream(ms, dP.CreateEncryptor, CryptoStreamMode.Write)
        cst.Write(byEnc, 0, byEnc.Length)
        cst.FlushFinalBlock()

        Dim sb As New StringBuilder()
        For Each b As Byte In ms.ToArray()
            sb.AppendFormat("{0:x2}", b)
        Next
        Return sb.ToString()
    End Function

    Private Function Unix(ByVal t As String) As Integer
        Dim uTime As DateTime = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1))
        Return CType((CDate(t) - uTime).TotalSeconds, Integer)
    End Function

    Public Function Encr(ByVal s) As String
        ' The Integer from Unix is hashed to 16 hex characters, digest bytes 4 to 11, so the key
        ' changes every second.
        Skey = MD5Y(Unix(Now.ToString), 16)
        Dim s1 = encrypt(s)
        ' The first hex character is 0-9 or a-f, so Asc gives 48 to 57 or 97 to 102, and the
        ' length caps it. Example: 32 characters starting with "a" give m = 32, so the key goes at
        ' the end; 64 characters starting with "3" give m = 51.
        Dim m As Integer = Math.Min(Asc(Left(s1, 1)), Len(s1))
        Return Left(s1, m) & Skey & Right(s1, Len(s1) - m)
    End Function

    Public Function Decr(ByVal s) As String
        Try
            If Len(s) <= 8 Then Return s
            ' Len(s) - 16 is the cipher hex length, so this recomputes Encr's m; the first
            ' character is untouched because m is at least 16.
            Dim m As Integer = Math.Min(Asc(Left(s, 1)), Len(s) - 16)
            Skey = Mid(s, m + 1, 16)
            Dim s1 As String
            s1 = Left(s, m) & Right(s, Len(s) - m - 16)
            Return decrypt(s1)
        Catch ex As Exception
            ' Any failure, such as text never wrapped by Encr, returns the input unchanged.
            Return s
        End Try
    End Function

    Public Function decrypt(ByVal s As String) As String
        ' Failing statements are skipped rather than raised, so bad hex does not throw out of this
        ' method.
        On Error Resume Next
        Dim s2 As String = ""
        Dim t1 As Integer = s.Length
        For i As Integer = 1 To t1
            Dim temp As String = Mid(s, i, 1)
            If Asc(temp) = 0 Then Exit For
            s2 = s2 & temp
        Next

        Dim DES As New DESCryptoServiceProvider
        ' Two hex characters make one byte; 16 characters give s3 = 7 and eight bytes.
        Dim s3 As Integer = s2.Length / 2 - 1
        Dim bt(s3) As Byte
        For i As Integer = 0 To s3
            Dim temp As Integer
            temp = System.Convert.ToInt32(s2.Substring(i * 2, 2), 16)
            bt(i) = CByte(temp)
        Next
        DES.Key = System.Text.Encoding.ASCII.GetBytes(Left(Skey, 8))
        DES.IV = System.Text.Encoding.ASCII.GetBytes(Right(Skey, 8))

        Dim ms As New MemoryStream
        Dim objcs As New CryptoStream(ms, DES.CreateDecryptor, CryptoStreamMode.Write)
        objcs.Write(bt, 0, bt.Length)
        objcs.FlushFinalBlock()

        Dim s4 = System.Text.Encoding.Default.GetString(ms.ToArray())
        Return s4
    End Function

    ''' <summary>
    ''' The whole sKey serves as both key and IV, so it must be exactly eight ASCII characters.
    ''' </summary>
    Public Shared Function decrypt(ByVal pToDecrypt As String, ByVal sKey As String) As String

        Dim des As New DESCryptoServiceProvider
        Dim s As Integer = pToDecrypt.Length / 2 - 1
        Dim bt(s) As Byte
        For x As Integer = 0 To s
            Dim [i] As Integer = System.Convert.ToInt32(pToDecrypt.Substring(x * 2, 2), 16)
            bt(x) = CType([i], Byte)
        Next
        des.Key = System.Text.Encoding.ASCII.GetBytes(sKey)
        des.IV = System.Text.Encoding.ASCII.GetBytes(sKey)

        Dim ms As New MemoryStream
        Dim cs As New CryptoStream(ms, des.CreateDecryptor, CryptoStreamMode.Write)
        cs.Write(bt, 0, bt.Length)
        cs.FlushFinalBlock()

        Return Encoding.Default.GetString(ms.ToArray())
    End Function

    Public Function MD5Y(ByVal strSource As String, ByVal Code As Short) As String
        Dim bytSource() As Byte
        Dim bytResult() As Byte
        Dim result As String = ""
        Dim Res As Integer
        Dim Num As Short = Code
        bytSource = New System.Text.ASCIIEncoding().GetBytes(strSource)
        bytResult = DirectCast(System.Security.Cryptography.CryptoConfig.CreateFromName("MD5"), System.Security.Cryptography.HashAlgorithm).ComputeHash(bytSource)
        Select Case Num
            ' Mode 16 keeps digest bytes 4 to 11, the middle 16 of the 32 hex characters; any
            ' other value keeps all 16 bytes.
            Case 16  '16位
                For Res = 4 To 11
                    ' Hex drops leading zeros and is uppercase, so byte 10 becomes "A", then "0a".
                    result = result & Hex(bytResult(Res)).PadLeft(2, "0").ToLower
                Next
            Case 32 '32位

                For Res = 0 To 15
                    result = result & Hex(bytResult(Res)).PadLeft(2, "0").ToLower
                Next
            Case Else
                For Res = 0 To 15
                    result = result & Hex(bytResult(Res)).PadLeft(2, "0").ToLower
                Next
        End Select
        Return result
    End Function
    Private Function GetLove()
        Return MD5Y("YOUR_KEY_SEED", 32)
    End Function
End Class
