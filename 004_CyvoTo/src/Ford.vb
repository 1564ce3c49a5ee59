' Wraps file-system chores: walking folders and raising an event per file, listing and sorting a
' folder's files, hashing files with MD5 and saving those hashes through Myjson, creating nested
' folders, and showing open and save dialogs. The walkers GetFiles and 一级文件 report files only
' through the ReFile and 返回文件 events, so callers must attach handlers before calling them. The
' constructor path feeds ThPath and GetFiles, while 目录 and Spath default to the application base
' directory. Many methods catch exceptions and then stop silently or return an empty string.
Imports CyvoTo.MyJson
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows.Forms

Namespace CyvoTo
Public Class Ford
    ''' <summary>
    ''' Root folder given to the constructor; stays Nothing when the parameterless constructor is
    ''' used.
    ''' </summary>
    Private ReadOnly _path As String
    ''' <summary>
    ''' Folder scanned by 一级文件; it can be reassigned before that call.
    ''' </summary>
    Property 目录 As String = System.AppDomain.CurrentDomain.BaseDirectory
    Public Event ReFile(f As FileInfo)
    Public Event 返回文件(ByVal i As Integer, f As FileInfo)
    ''' <summary>
    ''' Suffix appended to the folder path to form the JSON file that GetAllFile(path, Sel) writes.
    ''' </summary>
    Private _FileTmp As String = ""
    Private ReadOnly Spath As String = System.AppDomain.CurrentDomain.BaseDirectory

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal path As String)
        MyBase.New
        Me._path = path
    End Sub

    ''' <summary>
    ''' Creates every level of _path in turn.
    ''' </summary>
    Public Sub ThPath()
        BulidMoreFord(_path)
    End Sub

    Public Property FileTmp As String
        Get
            Return _FileTmp
        End Get
        Set(ByVal value As String)
            _FileTmp = value
        End Set
    End Property

    Public Sub GetFiles()
        GetFiles(_path)
    End Sub

    ''' <summary>
    ''' Raises ReFile for each file in p, pausing 10 ms per file, and then recurses into each
    ''' subfolder depth-first. An exception stops only the folder it occurs in, because each
    ''' recursive call has its own Try, so sibling folders are still walked.
    ''' </summary>
    Private Sub GetFiles(ByVal p As String)
        Try
            Dim ChildOfPath As String() = Directory.GetDirectories(p)

            Dim val As New DirectoryInfo(p)
            Dim files As FileInfo() = val.GetFiles()
            For Each file As FileInfo In files
                Threading.Thread.Sleep(10)
                RaiseEvent ReFile(file)
            Next

            For i As Integer = 0 To ChildOfPath.Length - 1
                GetFiles(ChildOfPath(i))
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Walks only the top level of 目录, raising 返回文件 with a zero-based counter, so the third file
    ''' arrives with i = 2.
    ''' </summary>
    Public Sub 一级文件()
        Try
            Dim ChildOfPath As String() = Directory.GetDirectories(目录)

            Dim val As New DirectoryInfo(目录)
            Dim s = 0
            Dim files As FileInfo() = val.GetFiles()
            For Each file As FileInfo In files
                Threading.Thread.Sleep(10)
                RaiseEvent 返回文件(s, file)
                s = s + 1
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Ensures the folder exists if its parent does, then lists its files. When 正序 is True it
    ''' returns them in the listing order; when False it returns them newest CreationTime first.
    ''' </summary>
    Function GetAllFF(path As string,Optional 正序 as Boolean = true) as List(Of FileInfo) 
        BulidFord(path)
      dim val as DirectoryInfo = new DirectoryInfo(path)
      
      Dim srt = New List(Of FileInfo)
      Dim arr As FileInfo() = val.GetFiles()
      For Each f As FileInfo In arr
          srt.Add(f)
      Next
      dim rs as List(Of FileInfo) = srt.OrderByDescending(Function(p) p.CreationTime).ToList()
      if 正序 then return srt else return rs
    End Function
    ''' <summary>
    ''' Builds one string of entries sorted by LastWriteTime, newest first, each written as "|" +
    ''' name + "," + CreationTime. For a file a.csv this gives "|a,&lt;creation time&gt;". The
    ''' Replace calls remove ".csv" or ".txt" anywhere in the name, and any error returns "".
    ''' </summary>
    Function GetAllFile(path As String)
        Try
            Dim Result As String = ""
            Dim FileDirectory() As String = System.IO.Directory.GetDirectories(path) '获取文件夹
            Dim FileName() As String = System.IO.Directory.GetFiles(path) '获取当前文件夹下文件
            Dim val As New DirectoryInfo(path)
            Dim Sfiles = New List(Of FileInfo)
            Dim i = 0
            Dim arr As FileInfo() = val.GetFiles()
            For Each f2 As FileInfo In arr
                Sfiles.Add(f2)
            Next
            Dim sby = Sfiles.OrderByDescending(Function(file) file.LastWriteTime).ToList
            Dim FileInfo As FileInfo
            For Each FileInfo In sby
                i = i + 1
                Result = Result + "|" + Replace(Replace(FileInfo.Name, ".csv", ""), ".txt", "") + "," + FileInfo.CreationTime
            Next
            Return Result
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Hashes the files whose extension occurs in Sel and returns their hashes, each preceded by
    ''' vbCrLf. The name and check pairs are then saved as JSON at the folder path plus FileTmp,
    ''' keyed by the MD5 of the original path.
    ''' </summary>
    Function GetAllFile(path As String, Sel As String)
        Dim Result As String = ""
        Try
            Dim md As New id
            Dim oldP As String = path
            ' A file path is cut back to its folder with the trailing "\" kept, so FileTmp is
            ' joined straight after the separator. A folder path without a trailing "\" is joined
            ' with no separator.
            If System.IO.File.Exists(path) Then
                path = Microsoft.VisualBasic.Left(path, Microsoft.VisualBasic.InStrRev(path, "\"))
            End If

            Dim fsc = New List(Of FileSCheck)

            Dim FileDirectory() As String = System.IO.Directory.GetDirectories(path) '获取文件夹
            Dim FileName() As String = System.IO.Directory.GetFiles(path) '获取当前文件夹下文件
            Dim val As New DirectoryInfo(path)
            Dim Sfiles = New List(Of FileInfo)
            Dim i = 0
            Dim arr As FileInfo() = val.GetFiles()
            For Each f2 As FileInfo In arr
                Sfiles.Add(f2)
            Next
            Dim sby = Sfiles.OrderByDescending(Function(file) file.LastWriteTime).ToList
            Dim FileInfo As FileInfo
            For Each FileInfo In sby
                i = i + 1
                Dim x As String = FileInfo.Extension()
                ' InStr does a substring match, so Sel ".csv.txt" accepts both extensions. A file
                ' with no extension gives an empty x, which InStr reports as found whenever Sel is
                ' not empty.
                If InStr(Sel, x) Then
                    Result = Result + vbCrLf + Md5F(FileInfo.FullName)

                    fsc.Add(New FileSCheck With {.Name = FileInfo.Name, .Check = md.Md5F(FileInfo.FullName)})
                End If
            Next
            Dim ms As New Myjson
            ms.Path = path + Me.FileTmp
            ms.Obj = fsc
            ' Md5F copies oldP as a file. When oldP is a folder the copy throws, the catch skips
            ' the save, and Result still holds the hashes collected so far.
            ms.Key = md5f(oldP)
            ms.SaveJsonDes()
        Catch ex As Exception
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Hashes a copy named filePath + "e" rather than the file itself and deletes that copy in
    ''' Finally. The copy runs before the Try, so if the copy fails, including when a file with that
    ''' name already exists, nothing is deleted. The result is 32 lowercase hex characters.
    ''' </summary>
    Private Function Md5F(filePath As String) As String
        Dim sb As StringBuilder = New StringBuilder
        Using md5Hash As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()
            File.Copy(filePath, filePath + "e")
            Try
                Using fs As FileStream = New FileStream(filePath + "e", FileMode.Open)
                    Dim arrbytHashValue() As Byte = md5Hash.ComputeHash(fs)

                    For i As Integer = 0 To arrbytHashValue.Length - 1
                        sb.Append(arrbytHashValue(i).ToString("x2"))
                    Next
                End Using
            Finally
                File.Delete(filePath + "e")
            End Try
        End Using

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Checks whether the parent folder exists by dropping the text after the last "\". For
    ''' "C:\a\b" it tests "C:\a\", for "C:\a\" it tests the folder itself, and a path without "\"
    ''' tests "", which is False.
    ''' </summary>
    Function blnDirExist(strPath As String) As Boolean
        Dim strSplit() As String = strPath.Split("\")
        strPath = String.Empty
        For i As Integer = 0 To strSplit.Length - 2
            strPath += strSplit(i) + "\"
        Next
        Return Directory.Exists(strPath)
    End Function

    ''' <summary>
    ''' Creates the folder only when its parent already exists; an existing folder is left as it is.
    ''' </summary>
    Sub BulidFord(strPath As String)
        If blnDirExist(strPath) Then
            Directory.CreateDirectory(strPath)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the path one segment at a time so each parent exists before its child is created.
    ''' "C:\a\b" yields "C:\\a" and then "C:\\a\b", with a doubled separator after the drive.
    ''' </summary>
    Sub BulidMoreFord(strPath As String)
        Dim K As Array, StrMake As String
        K = Split(strPath, "\")
        StrMake = K(0) & "\"
        For I = 1 To UBound(K)
            StrMake = StrMake & "\" & K(I)
            BulidFord(StrMake)
        Next
    End Sub

    Function blnFileExist(strFile As String) As Boolean
        Return File.Exists(strFile)
    End Function

    Function SaveAs(tit As String) As String
        Try
            Dim saveF As SaveFileDialog = New SaveFileDialog With {
                .InitialDirectory = System.AppDomain.CurrentDomain.BaseDirectory
            }
            ' The filter has an empty pattern after "|".
            saveF.Filter = "csv files (*.csv)|"
            saveF.RestoreDirectory = True
            saveF.Title = tit + " 保存为："
            saveF.DefaultExt = ".csv"
            saveF.FileName = tit + "_" & checkTime()
            If (saveF.ShowDialog() = DialogResult.OK) Then
                ' Opening and closing the stream creates the chosen file, or empties an existing
                ' one, before its name is returned.
                saveF.OpenFile().Close()
                Dim s As String
                s = saveF.FileName.ToString()
                Return s
            Else
                Dim S As String = ""
                Return S
            End If
        Catch ex As Exception
            ex = Nothing
            Dim S As String = ""
            Return S
        End Try
    End Function
    Function GetAs(Optional f As String = "txt files (*.txt)|*.txt|All files (*.*)|*.*") As String
        Try
            Dim OpenF As OpenFileDialog = New OpenFileDialog With {
                .InitialDirectory = System.AppDomain.CurrentDomain.BaseDirectory
            }
            OpenF.Filter = f
            ' FilterIndex is one-based, so with the default filter this preselects "All files".
            OpenF.FilterIndex = 2
            OpenF.RestoreDirectory = True
            If (OpenF.ShowDialog() = DialogResult.OK) Then
                Dim s As String
                s = OpenF.FileName.ToString()
                Return s
            Else
                Dim S As String = ""
                Return S
            End If
        Catch ex As Exception
            ex = Nothing
            Dim S As String = ""
            Return S
        End Try
    End Function

    Function GetAs(P As String, Optional f As String = "txt files (*.txt)|*.txt|All files (*.*)|*.*") As String
        Try
            Dim OpenF As OpenFileDialog = New OpenFileDialog With {
                .InitialDirectory = IIf(P = "", Spath, P)
            }
            OpenF.Filter = f
            OpenF.FilterIndex = 2
            OpenF.RestoreDirectory = True
            If (OpenF.ShowDialog() = DialogResult.OK) Then
                Dim s As String
                s = OpenF.FileName.ToString()
                Return s
            Else
                Dim S As String = ""
                Return S
            End If
        Catch ex As Exception
            ex = Nothing
            Dim S As String = ""
            Return S
        End Try
    End Function

    ''' <summary>
    ''' Joins the seconds elapsed since 1970-1-1 in local time with a random number from 10000 to
    ''' 99999. For 1000 seconds and 12345 this gives "100012345", which SaveAs uses to make default
    ''' names unlikely to repeat.
    ''' </summary>
    Private Function checkTime()
        Randomize()
        Dim s = DateDiff("s", "1970-1-1 0:0:0", Now) & CInt(Rnd() * 89999 + 10000)
        checkTime = s
    End Function



End Class
End Namespace
