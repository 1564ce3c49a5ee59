' Reads and writes one INI entry, chosen by isection and iKey, in the file FName through the ANSI
' kernel32 profile functions, and reports results through the ReIni event. A read falls back to
' iValue whenever the stored text is empty or the read throws. In that case it also writes iValue
' to the file, so reading can create the key.
Imports System.Runtime.InteropServices
Namespace CyvoTo
Public Class Profiles
    Public Property FName As String = AppDomain.CurrentDomain.BaseDirectory & "setting.ini"   '配置文件路径
    Public Property isection As String '节点
    Public Property iKey As String '关键字
    Public Property iValue As String '关键值
    Public Event ReIni(ByVal A As String, ByVal s As String) '事件
    Public Sub New()
    End Sub
    Public Sub New(ByVal f As String)
        FName = f
    End Sub
    Public Sub New(ByVal f As String, ByVal s As String, ByVal k As String, ByVal v As String)
        FName = f
        isection = s
        iKey = k
        iValue = v
    End Sub
    ''' <summary>
    ''' Raises ReIni("Write", "ok") whatever the API call returned.
    ''' </summary>
    Public Sub WriteIni()
        WriteOneString()
        RaiseEvent ReIni("Write", "ok")
    End Sub
    Public Sub ReadIni()
        Dim s As String = ""
        Try
            s = ReadOneString()
        Catch ex As Exception
            s = iValue
        End Try
        ' The event name joins section and key with an underscore: section View and key Zoom give
        ' View_Zoom.
        RaiseEvent ReIni(isection & "_" & iKey, s)
    End Sub
    Public Function Rini() As String
        Return ReadOneString()
    End Function
#Region " cz_dll "
    Private Declare Ansi Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Long) As Long
    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lplFilename As String) As Long
    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Long
#End Region
#Region " cz_Function "
    Private Function WriteOneString() As Long
        Dim idate As String = New String(Chr(32), 1000)
        idate = iValue & Chr(0)
        ' The trailing Chr(0) ends the ANSI string. CBool converts back to Long, so a nonzero API
        ' result returns -1 and zero returns 0.
        Return CBool(WritePrivateProfileString(isection, iKey, idate, FName))
    End Function
    Private Function ReadOneString() As String
        Try
            Dim inifilepath As String = FName
            Dim i As Integer
            ' The API fills this 1000-character buffer and null-terminates the text, so it keeps
            ' at most 999 characters of a value.
            Dim buf As String = New String(Chr(32), 1000)
            Dim readLen As Long = GetPrivateProfileString(isection, iKey, "", buf, 1000, inifilepath)
            i = InStr(buf, Chr(0)) '将所读内容最后的Chr(0)删除
            ' If no Chr(0) is found, i is 0 and Left gets -1, which throws and falls to the Catch
            ' default path.
            Dim Sd As String = Trim(Microsoft.VisualBasic.Left(buf, i - 1))
            If Sd = "" Or Sd Is Nothing Then
                WriteOneString()
                Sd = iValue
            End If
            Return Sd
        Catch ex As Exception
            WriteOneString()
            Return iValue
        End Try
    End Function
#End Region
End Class
End Namespace
