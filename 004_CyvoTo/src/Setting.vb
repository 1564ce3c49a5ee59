Namespace CyvoTo
Public Class Setting
  Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Long


  Private Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Long) As Long


  Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lplFilename As String) As Long


  ''' <summary>
  ''' Reads setting.ini in the program's base directory. The 1000-character buffer limits values to
  ''' 999 characters.
  ''' </summary>
  Public Shared Function Read(ByVal section As String, ByVal key As String, Optional ByVal def As String = "") As String
    Try
      Dim path As String = AppDomain.CurrentDomain.BaseDirectory + "setting.ini"

      Dim i As Integer
      Dim strText As String = New String(" ", 1000)
      'Buffer string

      GetPrivateProfileString(section, key, def, strText, 1000, path)
      '读取INI文件内容，如果没有找到指定的内容，则采用默认值Default


      i = InStr(strText, Chr(0))
      Dim v = Trim(Left(strText, i - 1))
      ' Reached when the stored value is blank, or the key is missing and def is blank. The key is
      ' then written empty so it shows in the file, and def is returned.
      If v = "" Or v Is Nothing Then
        Write(section, key, "")
        v = def
      End If
      Return v
      '以上三行去掉了chr(0)等无关字符，只取需要的字符串


    Catch ex As Exception

      ' Any failure also writes the key empty and returns an empty string, not def.
      Tlog.写日志(ex)
      Write(section, key, "")
      Return ""
    End Try
  End Function

  Public Shared Sub Write(ByVal section As String, ByVal key As String, ByVal value As String)
    Try
      Dim path As String = AppDomain.CurrentDomain.BaseDirectory + "setting.ini"

      WritePrivateProfileString(section, key, value, path)

    Catch ex As Exception

      Trace.WriteLine(ex.ToString)
    End Try
  End Sub


  Public Shared Sub DeleteSection(ByVal section As String, ByVal filePath As String)
    Try
      ' A null key makes the API remove the whole section.
      Write(section, Nothing, Nothing)
    Catch ex As Exception

    End Try
  End Sub
  Public Shared Sub DeleteKey(ByVal section As String, ByVal key As String)
    Try
      ' A null value removes only this key.
      Write(section, key, Nothing)
    Catch ex As Exception

    End Try
  End Sub

End Class

End Namespace
