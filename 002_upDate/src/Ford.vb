Imports System.IO
Imports System.Security.Cryptography

'文件夹与文件
Public Class Ford
    '建立日志等文件夹
    Public Sub New(ByVal path As String)
        BulidFord(path)
    End Sub

    '清单中本地缺少或校验值不同的文件
    Public Shared Function DownF(ByVal list As List(Of MFLI), ByVal path As String) As List(Of String)
        Dim fs As New List(Of String)
        For Each f In list
            Dim diskPath As String = path & "\" & f.Name.Replace("/", "\")
            If Not blnFileExist(diskPath) OrElse Not String.Equals(Md5F(diskPath), f.Check, StringComparison.OrdinalIgnoreCase) Then
                fs.Add(f.Name)
            End If
        Next
        Return fs
    End Function

    Private Shared Function Md5F(ByVal strFile As String) As String
        Using md As MD5 = MD5.Create(), s As New FileStream(strFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Return BitConverter.ToString(md.ComputeHash(s)).Replace("-", "")
        End Using
    End Function

    Public Shared Function blnDirExist(ByVal strPath As String) As Boolean
        Return Directory.Exists(strPath)
    End Function

    Public Shared Function blnFileExist(ByVal strFile As String) As Boolean
        Return File.Exists(strFile)
    End Function

    '上一级文件夹，已到盘符时回到程序目录
    Public Shared Function 上级目录(ByVal strPath As String) As String
        Dim i As Integer = InStrRev(strPath.TrimEnd("\"c), "\")
        Return If(i > 0, Left(strPath, i), AppDomain.CurrentDomain.BaseDirectory)
    End Function

    '最后一级文件夹名
    Public Shared Function 尾文件夹(ByVal strPath As String) As String
        strPath = strPath.TrimEnd("\"c)
        Return Mid(strPath, InStrRev(strPath, "\") + 1)
    End Function

    Public Shared Function 加文件夹(ByVal strPath As String, ByVal name As String) As String
        Return strPath.TrimEnd("\"c) & "\" & name
    End Function

    Public Shared Function OpenFolderButtonClick(ByVal strPath As String) As String
        Using fb As New System.Windows.Forms.FolderBrowserDialog With {.SelectedPath = strPath}
            If fb.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Return fb.SelectedPath
        End Using
        Return strPath
    End Function

    Public Shared Sub BulidFord(ByVal strPath As String)
        Directory.CreateDirectory(strPath)
    End Sub

    '建立文件所在的各级文件夹
    Public Shared Sub BulidMoreFord(ByVal strFile As String)
        BulidFord(Left(strFile, InStrRev(strFile, "\")))
    End Sub
End Class
