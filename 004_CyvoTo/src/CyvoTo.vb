Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft.JScript

Namespace CyvoTo
Public Class MyDes
    ''' <summary>
    ''' Holds the key text that drives every cipher step: its first 8 characters become the DES key,
    ''' its last 8 the IV, and 8 characters from its middle go to Encryptor. Encr, Decr and 解密(s)
    ''' overwrite it, so later calls on the same instance use the replaced key.
    ''' </summary>
    Private mSkey As String = ""
    ''' <summary>
    ''' 输入
    ''' </summary>
    Public Property InPutS As String = ""
    ''' <summary>
    ''' 输出
    ''' </summary>
    Private OutS As String = ""
    ''' <summary>
    ''' Path used by WriteStr and the Read methods, and the name reported with 解密结果.
    ''' </summary>
    Public Property Fname As String = ""
    Public Event 解密结果(名称 As String, 数据 As String)
    Public Event ReturnStr(ByVal str As String)
    Public Event ReCh(ByVal Zi As Hanzi)
    Public Event ReSt(ByVal St As Spage)

    ''' <summary>
    ''' The default key is the 32-character lowercase hex MD5 of a fixed seed. Every new instance
    ''' therefore starts with the same key until TheKay, TheKey or Encr/Decr replace it.
    ''' </summary>
    Sub New()
        mSkey = GetLove()
    End Sub

    ''' <summary>
    ''' Stores the text to encrypt and the target path, then calls CreatFile on Text for that path
    ''' before any read or write.
    ''' </summary>
    Sub New(str As String, f As String)
        mSkey = GetLove()
        InPutS = str
        Fname = f
        Dim t As New Text(f)
        t.CreatFile()
    End Sub
    ''' <summary>
    ''' Stores the value as given. Left and Right must each yield 8 ASCII bytes for DES. For a
    ''' 10-character key, the key is characters 1–8 and the IV is characters 3–10.
    ''' </summary>
    Public Property TheKay As String
        Get
            Return mSkey
        End Get
        Set(value As String)
            mSkey = value
        End Set
    End Property
    ''' <summary>
    ''' Hashes the value to 32 hex characters with MD5Y, so a value of any length gives a usable
    ''' key.
    ''' </summary>
    Public Property TheKey As String
        Get
            Return mSkey
        End Get
        Set(value As String)
            mSkey = MD5Y(value, 32)
        End Set
    End Property

    Public Sub WriteStr()
        ' Start position (Len − 8) / 2 picks the middle 8 characters. With a 32-character key it
        ' is (32 − 8) / 2 = 12, so characters 12–19 are used.
        Dim MyEnc As New Encryptor(Mid(mSkey, (Len(mSkey) - 8) / 2, 8))
        ' Two layers are applied: encrypt() turns InPutS into hex with the key and IV from mSkey,
        ' and Encryptor then writes that hex with its own 8-character key.
        MyEnc.EncSaveFile(encrypt, Fname)
        RaiseEvent ReturnStr("SaveOk")
    End Sub
    Public Sub ReadStr()
        Try
            Dim MyEnc As New Encryptor(Mid(mSkey, (Len(mSkey) - 8) / 2, 8))
            ' Reverses WriteStr: Encryptor reads the file back to hex, and decrypt turns it into
            ' text. Any failure is traced and no event is raised.
            RaiseEvent ReturnStr(decrypt(MyEnc.EncGetFile(Fname)))
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub ReadCh()
        Try
            Dim MyEnc As New Encryptor(Mid(mSkey, (Len(mSkey) - 8) / 2, 8))
            Dim z As New Hanzi
            ' Takes the first character after the last backslash. For "C:\data\字abc.dat" Han is
            ' "字".
            z.Han = Mid(Fname, InStrRev(Fname, "\") + 1, 1)
            z.Path = decrypt(MyEnc.EncGetFile(Fname))
            RaiseEvent ReCh(z)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub ReadSty()
        Try
            Dim MyEnc As New Encryptor(Mid(mSkey, (Len(mSkey) - 8) / 2, 8))
            Dim z As New Spage()
            ' The decrypted text is reported through ReturnStr.
            Dim s As String = decrypt(MyEnc.EncGetFile(Fname))
            RaiseEvent ReturnStr(s)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the Read subs it has no Try, so errors from Encryptor reach the caller.
    ''' </summary>
    Public Function ReadStrFn()
        Dim MyEnc As New Encryptor(Mid(mSkey, (Len(mSkey) - 8) / 2, 8))
        Return decrypt(MyEnc.EncGetFile(Fname))
    End Function

    ''' <summary>
    ''' Encrypts InPutS with the system default encoding and returns lowercase hex, two characters
    ''' per byte.
    ''' </summary>
    Function encrypt() As String
        Dim DES As New DESCryptoServiceProvider
        Dim inputByteArray() As Byte = Encoding.Default.GetBytes(InPutS)
        DES.Key = Encoding.ASCII.GetBytes(Left(mSkey, 8))
        DES.IV = Encoding.ASCII.GetBytes(Right(mSkey, 8))
        Dim ms As New MemoryStream
        Dim cs As New CryptoStream(ms, DES.CreateEncryptor, CryptoStreamMode.Write)
        cs.Write(inputByteArray, 0, inputByteArray.Length)
        ' Flushing writes the final padded block. DES works in 8-byte blocks, so 5 input bytes
        ' give 8 cipher bytes and 16 hex characters, and empty input still gives one 8-byte block.
        cs.FlushFinalBlock()
        Dim ret As New System.Text.StringBuilder
        Dim b As Byte
        For Each b In ms.ToArray()
            ret.AppendFormat("{0:x2}", b)
        Next
        Return ret.ToString
    End Function

    ''' <summary>
    ''' 默认 reads and writes the text in the system encoding, the others in UTF-8. The ciphertext is
    ''' hex, or Base64 with Base64.
    ''' </summary>
    Enum 编码类型
        默认
        UTF8
        ASCII
        Unicode
        Base64
        十六进制
    End Enum
    Function encrypt(ByVal s As String, Optional ByVal u As 编码类型 = 编码类型.默认) As String
        Dim DES As New DESCryptoServiceProvider
        Dim inputByteArray() As Byte
        ' Only 默认 uses the system encoding. Every other choice, including Base64 and 十六进制, reads
        ' the text as UTF-8.
        inputByteArray = IIf(u = 编码类型.默认, Encoding.Default.GetBytes(s), Encoding.UTF8.GetBytes(s))
        DES.Key = Encoding.ASCII.GetBytes(Left(mSkey, 8))
        DES.IV = Encoding.ASCII.GetBytes(Right(mSkey, 8))
        Dim ms As New MemoryStream
        Dim cs As New CryptoStream(ms, DES.CreateEncryptor, CryptoStreamMode.Write)
        cs.Write(inputByteArray, 0, inputByteArray.Length)
        cs.FlushFinalBlock()
        If u = 编码类型.Base64 Then Return System.Convert.ToBase64String(ms.ToArray())
        Dim ret As New System.Text.StringBuilder
        Dim b As Byte
        For Each b In ms.ToArray()
            ret.AppendFormat("{0:x2}", b)
        Next
        Return ret.ToString
    End Function
    ''' <summary>
    ''' Converts a date string to whole seconds since 1970-01-01 after that start has been shifted
    ''' to local time.
    ''' </summary>
    Private Function Unix(ByVal t As String) As Integer
        Dim st As New DateTime(1970, 1, 1)
        st = TimeZone.CurrentTimeZone.ToLocalTime(st)
        Return (CDate(t) - st).TotalSeconds
    End Function
    Public Function Encr(ByVal s) As String
        ' The key becomes a 16-character MD5 fragment of the current second. That gives 8
        ' characters of key and 8 of IV with no overlap, and the key travels inside the result.
        mSkey = MD5Y(Unix(Now().ToString), 16)
        Dim dt = encrypt(s)
        ' The hex text's first character sets where the key is inserted. For '3' (code 51) and 128
        ' hex characters, the key goes after character 51. For 'a' (97) and 64 characters, the cap
        ' gives 64 and the key is appended at the end.
        Dim head = Math.Min(Asc(Left(dt, 1)), Len(dt))
        Return Left(dt, head) + mSkey + Right(dt, Len(dt) - head)
    End Function
    Public Function Decr(s) As String
        Try
            ' Text of 8 characters or fewer is returned as is, and so is any input whose unpacking
            ' throws.
            If Len(s) <= 8 Then
                Return s
            Else
                Dim dt As String
                ' Since the insertion point was at least 1, the first character is unchanged.
                ' Capping at Len − 16 recovers the same position Encr used, and the 16 characters
                ' after it are the key.
                Dim head = Math.Min(Asc(Left(s, 1)), Len(s) - 16)
                mSkey = Mid(s, head + 1, 16)
                dt = Left(s, head) + Right(s, Len(s) - head - 16)
                Return decrypt(dt)
            End If
        Catch ex As Exception
            Return s
        End Try
    End Function
    ''' <summary>
    ''' Same unpacking as Decr, also replacing mSkey with the embedded key.
    ''' </summary>
    Public Function 解密(ByVal s) As String
        Try
            If Len(s) <= 8 Then
                Return s
            Else
                Dim dt As String
                Dim head = Math.Min(Asc(Left(s, 1)), Len(s) - 16)
                mSkey = Mid(s, head + 1, 16)
                dt = Left(s, head) + Right(s, Len(s) - head - 16)
                Return decrypt(dt)
            End If
        Catch ex As Exception
            Return s
        End Try
    End Function
    Public Sub 解密()
        Trace.WriteLine(Tlog.类名() + "INPUTS==" + InPutS)
        ' Decrypts InPutS with the current mSkey and reports it under Fname through 解密结果.
        Dim ou = decrypt(InPutS)
        Trace.WriteLine(Tlog.类名() + "OUTS.Length==" + CStr(Len(ou)))

        RaiseEvent 解密结果(Fname, ou)
    End Sub
    Public Sub 线程解密()
        Trace.WriteLine(Tlog.类名() + "INPUTS==" + InPutS)
        Dim ou = decrypt(InPutS)
        Trace.WriteLine(Tlog.类名() + "OUTS.Length==" + CStr(Len(ou)))
        RaiseEvent 解密结果(Fname, ou)
    End Sub
    Public Function decrypt(ByVal s As String, Optional ByVal u As 编码类型 = 编码类型.默认) As String
        ' With On Error Resume Next, a failing statement is skipped and execution continues, so
        ' errors are not raised to the caller.
        On Error Resume Next
        Dim ss As String = ""
        ' Keeps only the characters before the first NUL character, so trailing zero padding in
        ' the input is ignored.
        For i As Integer = 1 To s.Length
            Dim str1 As String = Mid(s, i, 1)
            If Asc(str1) = 0 Then
                Exit For
            Else
                ss = ss & str1
            End If
        Next
        Dim DES As New DESCryptoServiceProvider
        ' For hex input each pair of characters is one byte. For example, 32 characters give bytes
        ' 0–15.
        Dim uBound As Integer = ss.Length / 2 - 1
        Dim rgbInput(uBound) As Byte
        If u = 编码类型.Base64 Then
            rgbInput = System.Convert.FromBase64String(ss)
        Else
            For x As Integer = 0 To uBound
                Dim i As Integer = System.Convert.ToInt32(ss.Substring(x * 2, 2), 16)
                rgbInput(x) = CType(i, Byte)
            Next
        End If
        DES.Key = Encoding.ASCII.GetBytes(Left(mSkey, 8))
        DES.IV = Encoding.ASCII.GetBytes(Right(mSkey, 8))
        Dim ms As New MemoryStream
        Dim cs As New CryptoStream(ms, DES.CreateDecryptor, CryptoStreamMode.Write)
        cs.Write(rgbInput, 0, rgbInput.Length)
        cs.FlushFinalBlock()
        Return IIf(u = 编码类型.默认, Encoding.Default.GetString(ms.ToArray), Encoding.UTF8.GetString(ms.ToArray))
    End Function

    ''' <summary>
    ''' Decrypts hex with sKey as both key and IV, so sKey must be exactly 8 ASCII characters. The
    ''' output is read in the system encoding.
    ''' </summary>
    Public Shared Function decrypt(ByVal pToDecrypt As String, ByVal sKey As String, Optional ByVal Ucode As 编码类型 = 编码类型.默认) As String
        Dim des As New DESCryptoServiceProvider
        Dim uBound As Integer = pToDecrypt.Length / 2 - 1
        Dim rgbInput(uBound) As Byte
        For x As Integer = 0 To uBound
            Dim i As Integer = System.Convert.ToInt32(pToDecrypt.Substring(x * 2, 2), 16)
            rgbInput(x) = CType(i, Byte)
        Next
        des.Key = ASCIIEncoding.ASCII.GetBytes(sKey)
        des.IV = ASCIIEncoding.ASCII.GetBytes(sKey)
        Dim ms As New MemoryStream
        Dim cs As New CryptoStream(ms, des.CreateDecryptor, CryptoStreamMode.Write)
        cs.Write(rgbInput, 0, rgbInput.Length)
        cs.FlushFinalBlock()
        Return Encoding.Default.GetString(ms.ToArray())
    End Function

    ''' <summary>
    ''' MD5摘要
    ''' </summary>
    Public Function MD5Y(ByVal strSource As String, ByVal Code As Short) As String
        ' Non-ASCII characters become '?' before hashing, so such inputs can share a digest.
        Dim DataByte As Byte() = New ASCIIEncoding().GetBytes(strSource)
        Dim CrypeByte As Byte() = CType(CryptoConfig.CreateFromName("MD5"), HashAlgorithm).ComputeHash(DataByte)
        Dim Str As String = ""
        Dim Index As Int32
        ' Code 16 keeps bytes 4–11 (16 hex characters), and 32 or any other value keeps all 16
        ' bytes (32 characters). Hex gives "A" for 10, which PadLeft and ToLower turn into "0a".
        Select Case Code
            Case 16
                For Index = 4 To 11
                    Str += Hex(CrypeByte(Index)).PadLeft(2, "0").ToLower()
                Next
            Case 32
                For Index = 0 To 15
                    Str += Hex(CrypeByte(Index)).PadLeft(2, "0").ToLower()
                Next
            Case Else
                For Index = 0 To 15
                    Str += Hex(CrypeByte(Index)).PadLeft(2, "0").ToLower()
                Next
        End Select
        Return Str

    End Function
    Private Function GetLove()
        Return MD5Y("KEY_SEED_PLACEHOLDER", 32)
    End Function
End Class
''' <summary>
''' Wraps one object with JSON serialization to and from Path, either as plain text or through
''' MyDes.
''' </summary>
Public Class MyJson
    Public Event ReObj(ByVal obj As Object)
    ''' <summary>
    ''' JSON对象
    ''' </summary>
    Public Property Obj As Object
    ''' <summary>
    ''' JSON文件路径
    ''' </summary>
    Public Property Path As String
    ''' <summary>
    ''' JSON密钥
    ''' </summary>
    Public Property Key As String = ""
    ''' <summary>
    ''' 输出字符串
    ''' </summary>
    Public Function Tostr()
        Return Newtonsoft.Json.JsonConvert.SerializeObject(Obj)
    End Function

    ''' <summary>
    ''' 保存JSON
    ''' </summary>
    Public Sub SaveJson()
        Dim json = Newtonsoft.Json.JsonConvert.SerializeObject(Obj)
        writeNewtext(_Path, 2, json)
    End Sub
    Public Function SJ() As String
        ' Encrypted with a fresh MyDes, so always with the default key and returned as hex.
        Dim json = Newtonsoft.Json.JsonConvert.SerializeObject(Obj)
        Dim a As New MyDes
        Return a.encrypt(json)
    End Function

    ''' <summary>
    ''' 保存加密JSON
    ''' </summary>
    Public Sub SaveJsonDes()
        Dim json = Newtonsoft.Json.JsonConvert.SerializeObject(Obj)
        Dim a As New MyDes(json, _Path)
        ' Key is assigned through TheKay, so it is used unhashed and must be at least 8
        ' characters.
        If Key <> "" Then
            a.TheKay = Key
        End If
        a.WriteStr()
    End Sub

    ''' <summary>
    ''' 读取JSON
    ''' </summary>
    Public Sub ReadJson()
        Try
            ' Text that GetTxt cannot read comes back as an empty string before deserializing.
            ' DeserializeObject(Of Object) yields Newtonsoft's JSON token types, not a typed
            ' object.
            Dim obj1 = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Object)(GetTxt())
            RaiseEvent ReObj(obj1)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub ReadJsonDes()
        Try
            ' The input text is empty because only reading follows.
            Dim a As New MyDes("", _Path)
            If Key <> "" Then
                a.TheKay = Key
            End If
            Dim obj1 = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Object)(a.ReadStrFn)
            RaiseEvent ReObj(obj1)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Function ReadJsonD() As String
        Dim sff As String = ""
        Try
            ' On failure the message is shown and an empty string is returned.
            Dim a As New MyDes("", _Path)
            If Key <> "" Then
                a.TheKay = Key
            End If
            sff = a.ReadStrFn
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return sff
    End Function
#Region "ReadStr"
    ''' <summary>
    ''' opi selects the file mode: 1 appends, 2 and any unknown value create or overwrite, and 3
    ''' opens an existing file and writes from its start. An empty path touches no file.
    ''' </summary>
    Private Function writeNewtext(ByVal fpath As String, ByVal opi As Integer, ByVal msg As String) As String
        Dim fmod As System.IO.FileMode     '文件流模式
        Dim fstr As System.IO.FileStream
        Dim getstr As String
        If fpath = "" Then

            getstr = "Fail"
        Else


            Select Case opi
                Case 1
                    fmod = FileMode.Append '追加
                Case 2
                    fmod = FileMode.Create
                Case 3
                    fmod = FileMode.Open '打开文件
                Case Else
                    fmod = FileMode.Create
            End Select

            Try
                fstr = New FileStream(fpath, fmod)       'fpath是文件路径，fmod为模式
                Dim sw As New StreamWriter(fstr)
                ' StreamWriter writes UTF-8 by default, and WriteLine adds a line break after the
                ' JSON.
                sw.WriteLine(msg)
                sw.Close()
                fstr.Close()

                fstr = Nothing
                getstr = "Fail"
            Catch e As Exception
                getstr = "Fail"
                e = Nothing

            End Try
            fmod = Nothing
        End If
        Return (getstr)
    End Function

    Private Function GetTxt() As String

        Dim str As String = ""
        Try
            str = IO.File.ReadAllText(_Path)
            ' JScript's unescape decodes %XX and %uXXXX sequences in the file text.
            str = GlobalObject.unescape(str)
        Catch ex As Exception
            str = ""
            ex = Nothing
        End Try

        Return str
    End Function
#End Region

End Class

Public Class MyEval

    Sub Run()
        Dim objVBCodePrivoder As New VBCodeProvider
        Dim objCompileParams As New CodeDom.Compiler.CompilerParameters
        Dim objResults As CodeDom.Compiler.CompilerResults
        Dim objAssembly As Reflection.Assembly
        ' The source is fixed, so Eval always returns 7 and the final box reads "method 2: 7".
        Dim strCode As String = "Public Class MainClass " & vbCrLf & _
                                    "   Public Shared Function Eval() As Integer" & vbCrLf & _
                                    "      Return 3 + 4" & vbCrLf & _
                                    "   End Function" & vbCrLf & _
                                "End Class"
        ' Compiling as a library held in memory means no file is written, and the assembly is
        ' taken from CompiledAssembly.
        objCompileParams.CompilerOptions = "/t:library"
        objCompileParams.GenerateInMemory = True ' Compile to Memory
        objResults = objVBCodePrivoder.CompileAssemblyFromSource(objCompileParams, strCode)
        ' Inspect the results to verify successful compilation, else display errors in a msgbox
        If objResults.Errors.Count() <> 0 Then
            ' Error Encountered while compiling
            MsgBox("Error")
        End If

        objAssembly = objResults.CompiledAssembly ' Get a reference to the compiled assembly
        Dim objMemberInfo As Type = objAssembly.GetType("MainClass")
        ' The target argument is Nothing because Eval is Shared.
        Dim objRetVal = objMemberInfo.InvokeMember("Eval", Reflection.BindingFlags.InvokeMethod, Nothing, Nothing, Nothing)
        MsgBox("method 2: " & objRetVal)
    End Sub

End Class


End Namespace
