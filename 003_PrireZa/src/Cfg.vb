' Loads the font list and computes file digests. GetJsonFont hands CyvoTo.MyJson a key made from
' the MD5 of the file named by Com.CheckF, reads the Com.FontMdb file through it, and deserializes
' the result into Com.FontLibTmp. It then rebases each entry's Path onto the application
' directory. GetFileMd5Code supplies that key as lowercase hex.
Imports Newtonsoft.Json
Module Cfg
    Private Sub GetJsonFont()
        Try
            ' Any exception from reading, deserializing or rebasing goes to a message box; if
            ' deserializing fails, FontLibTmp keeps its previous list.
            Com.FontLibTmp = JsonConvert.DeserializeObject(Of List(Of RalnoLio.Ziti))(New CyvoTo.MyJson With {.Key = GetFileMd5Code(AppDomain.CurrentDomain.BaseDirectory & "\" & Com.CheckF), .Obj = Com.FontLib, .Path = AppDomain.CurrentDomain.BaseDirectory & "\" & Com.FontMdb}.ReadJsonD)
            For i As Integer = 0 To Com.FontLibTmp.Count - 1
                ' A fixed absolute folder prefix in each stored path is replaced by the
                ' application base directory; paths without that prefix stay unchanged.
                Com.FontLibTmp(i).Path = Com.FontLibTmp(i).Path.Replace("D:\VS2017\WPF\RennoVex\RennoVex\bin\Release\", AppDomain.CurrentDomain.BaseDirectory)
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Function GetFileMd5Code(filePath As String) As String
        Dim strb As New Text.StringBuilder
        Using Md5Hash As System.Security.Cryptography.MD5CryptoServiceProvider = New System.Security.Cryptography.MD5CryptoServiceProvider
            ' The digest is taken from a temporary copy named path plus "e", overwritten if it
            ' exists; the copy is made before the Try, so a failed copy leaves nothing to delete.
            System.IO.File.Copy(filePath, filePath & "e", True)
            Try
                Using fs As New System.IO.FileStream(filePath & "e", System.IO.FileMode.Open)
                    Dim btData As Byte() = Md5Hash.ComputeHash(fs)
                    For i As Integer = 0 To btData.Length - 1
                        ' Each byte becomes two lowercase hex digits, so the 16-byte MD5 gives 32
                        ' characters.
                        strb.Append(btData(i).ToString("x2"))
                    Next
                End Using
            Finally
                System.IO.File.Delete(filePath & "e")
            End Try
        End Using
        Return strb.ToString
    End Function
End Module
