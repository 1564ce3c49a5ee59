Imports System.Net
Imports System.ComponentModel

''' <summary>
''' UpDate downloads the entries of Files one after another into BulidPath. Run starts the first
''' download, and each completion starts the next. After the last one it launches SoftMain and
''' raises ReAct "Over". A rejected path, a failed download or a cancelled download raises ReAct
''' "Error" and stops the sequence.
''' </summary>
Public Class UpDate
    Dim SoftName As String = ""
    Dim m_lngDocSize As Int64
    ''' <summary>
    ''' This is the index in Files of the file now downloading, and also the count of finished
    ''' downloads that is compared with Files.Count.
    ''' </summary>
    Dim RunNums As Integer = 0 '序列
    Dim RunTimes As Boolean = False '定时
    Dim FileName As String = "" '文件名
    Dim DiskPath As String = "" '目标地址
    Dim strURL As String = ""
    ''' <summary>
    ''' A single WebClient serves every file, so downloads run in sequence: the next
    ''' DownloadFileAsync is only issued from the previous completion.
    ''' </summary>
    Dim myWebclient As New WebClient '实例化调用WebClient对象
    Public Event ReAct(ByVal act As String)
    Public Event RePro(ByVal f As String, ByVal v As String)
    Sub New()
        ' The handlers are attached once here and then serve every file in the sequence.
        AddHandler myWebclient.DownloadProgressChanged, New DownloadProgressChangedEventHandler(AddressOf myWebclient_DownloadProgressChanged)
        AddHandler myWebclient.DownloadFileCompleted, New AsyncCompletedEventHandler(AddressOf myWebclient_DownloadFileCompleted)
    End Sub
    Public Property Files As List(Of String) '要下载文件 
    Public Property SoftMain As String = "" '主程序名带后缀
    Public Property Website As String = "" '更新文件地址
    Public Property BulidPath As String = AppDomain.CurrentDomain.BaseDirectory '根路径

    Public Sub Run()
        ' Files must hold at least one entry. An empty list or Nothing throws here, before any
        ' download starts, and the exception reaches the caller instead of ReAct.
        FileName = Files(0)
        UpdataStar(BulidPath) '开始更新
    End Sub
    Private Sub UpdataStar(path)
        Try
            ' Both paths are resolved to absolute form so that any "..\" segments in FileName
            ' collapse. A name such as "../x.exe" then lands outside basePath, fails the prefix
            ' test, and ends in ReAct "Error" through the Catch.
            Dim basePath As String = IO.Path.GetFullPath(path & "\")
            Dim targetPath As String = IO.Path.GetFullPath(path & "\" & FileName.Replace("/", "\"))
            If Not targetPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
                Throw New InvalidOperationException(FileName)
            End If
            ' For a name such as "a/b/c.dll" the loop visits "path\a" and then "path\a\b",
            ' skipping the last segment because that segment is the file itself.
            If InStr(FileName, "/") > 0 Then
                Dim ArrPath As Array = Split(FileName, "/")
                Dim strPath As String = path
                For d = 0 To UBound(ArrPath) - 1
                    Dim s As String = ArrPath(d)
                    strPath = strPath & "\" & s
                    ' blnDirExist checks the parent of strPath, so each folder is created only
                    ' after its parent exists; working from the root outward keeps that true.
                    If blnDirExist(strPath) Then
                        BulidFord(strPath)
                    End If
                Next d
            End If
            DiskPath = path & "\" & FileName.Replace("/", "\")
            Trace.WriteLine(RunNums & "=" & Files.Count & ">" & DiskPath & ">>" & FileName)
            ' The URL is Website and FileName joined with nothing in between, so any separator has
            ' to be part of one of them.
            strURL = Website & FileName
            ' This call returns at once. The outcome arrives in myWebclient_DownloadFileCompleted,
            ' which decides the next step.
            myWebclient.DownloadFileAsync(New Uri(strURL), DiskPath)
        Catch ex As Exception
            ' Any setup exception (a rejected path, a bad URI, folder creation) is reported only
            ' as "Error", and no later file is attempted.
            RaiseEvent ReAct("Error")
        End Try
    End Sub
    Private Sub myWebclient_DownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs)
        m_lngDocSize = e.BytesReceived
        Dim fValue As Integer = e.ProgressPercentage
        ' The percentage, from 0 to 100, is passed as a string together with the name of the
        ' current file.
        RaiseEvent RePro(FileName, fValue)
    End Sub
    Private Sub myWebclient_DownloadFileCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs)
        Try
            ' A failed or cancelled download stops everything: RunNums is not advanced and no
            ' further file is requested.
            If e.Error IsNot Nothing OrElse e.Cancelled Then
                RaiseEvent ReAct("Error")
                Exit Sub
            End If
            ' With three files, the completions bring RunNums to 1, 2 and then 3. At 3 the
            ' sequence ends; before that, Files(RunNums) names the next file.
            RunNums += 1 '执行序列颖增
            If RunNums >= Files.Count Then
                Try
                    ' A failed launch of the main program is swallowed so that "Over" is still
                    ' raised.
                    Process.Start(BulidPath & "\" & SoftMain)
                Catch ex As Exception
                End Try
                RaiseEvent ReAct("Over")
            Else
                FileName = Files(RunNums)
                UpdataStar(BulidPath)
            End If
        Catch ex As Exception
            ' If choosing or starting the next file throws, the handler still tries to launch the
            ' main program and reports "Over".
            Process.Start(BulidPath & "\" & SoftMain)
            RaiseEvent ReAct("Over")
        End Try
    End Sub

    Private Sub EndMySub()
        ' Every process matching SoftName is killed. Any error jumps to L0, where it is cleared,
        ' so the method never throws.
        On Error GoTo L0
        Dim Arr_apps() As Process = Process.GetProcessesByName(SoftName)
        If Arr_apps.Length > 1 Then
            For i As Integer = 0 To Arr_apps.Length - 1
                Dim st = Arr_apps(i).MainModule.FileName
                Arr_apps(i).Kill()
            Next
        ElseIf Arr_apps.Length = 0 Then
            Exit Sub
        ElseIf Arr_apps.Length = 1 Then
            Arr_apps(0).Kill()
        End If
L0:
        If Err.Description <> Nothing Then
            Err.Clear()
        End If
    End Sub

    Private Function Boo_FileExist(ByVal Str_File As String) As Boolean
        ' The result is the same as IO.File.Exists.
        Dim boo_fileEX As Boolean = IO.File.Exists(Str_File)
        If boo_fileEX = False Then
            Return False

        Else

            Return True
        End If

    End Function
    Public Function blnFileExist(ByVal strFile As String) As Boolean
        blnFileExist = IO.File.Exists(strFile)
    End Function
    '建立文件夹
    Sub BulidFord(ByVal strPath As String)
        ' strPath is created only when its parent folder already exists; otherwise nothing
        ' happens, so callers must create folders from the root down.
        If blnDirExist(strPath) Then
            IO.Directory.CreateDirectory(strPath)
        End If
    End Sub
    '判断文件夹存在
    Function blnDirExist(ByVal strPath As String) As Boolean
        ' The last "\"-separated segment is dropped and the remainder is tested. For "C:\app\a\b"
        ' the method tests "C:\app\a\", so it reports whether the parent exists.
        Dim Store As String() = strPath.Split("\")
        strPath = String.Empty
        For i As Integer = 0 To Store.Length - 2
            strPath &= Store(i) & "\"
        Next i
        Return IO.Directory.Exists(strPath)
    End Function
End Class
''' <summary>
''' WR writes FileValue to FileName by appending or recreating, or reads the file whole or line by
''' line. Results go out through MyEvent, tagged "RunList" for each line and "RunOver" at the end.
''' </summary>
Public Class WR
    Public Event MyEvent(ByVal ReType As String, ByVal nReturn As String)
    Public Property FileName As String = ""
    Public Property FileValue As String = ""
    Public Property Sleep As Integer = 0
    Public Sub Append()
        BulidFords() '创建文件夹
        writetext(1)
    End Sub
    Public Sub Create()
        BulidFords() '创建文件夹
        writetext(2)
    End Sub
    Public Sub GetAll()
        Try
            If Not Ford.blnFileExist(FileName) Then
                MsgBox("当前文件不存在，无法获取相关数据", vbOKCancel, "示例软件")
                Exit Sub
            End If
            Dim strTxt As String = GetTxt(FileName)
            RaiseEvent MyEvent("RunOver", strTxt)
        Catch ex As Exception
            Call Tlog.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub GetLine()
        Try
            Dim this_file As New System.IO.StreamReader(FileName) ' 获取文件句柄
            Dim this_string As String = ""
            Do
                ' Each line raises "RunList" and is followed by a pause of Sleep milliseconds. One
                ' more pause follows the final Nothing read, then "RunOver" is raised with empty
                ' text.
                this_string = this_file.ReadLine ' 返回值为文件内容的一行
                If this_string IsNot Nothing Then '循环输出
                    RaiseEvent MyEvent("RunList", this_string)
                End If
                System.Threading.Thread.Sleep(Sleep)
            Loop Until this_string Is Nothing ' 读取完毕则返回Nothing
            this_file.Close()
            RaiseEvent MyEvent("RunOver", "")
        Catch ex As Exception
            Call Tlog.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub BulidFords()
        If Not Ford.blnFileExist(FileName) Then
            Dim i As Integer = 1
            Dim x As Integer = 1
            ' Each "\" in FileName is walked in turn, and every prefix before it is passed to
            ' Ford. For "C:\a\b\c.txt" the prefixes are "C:", "C:\a" and "C:\a\b". The counter x
            ' caps the walk at 50 steps.
            Do Until i >= InStrRev(FileName, "\")
                i = InStr(i + 1, FileName, "\")
                Dim nowname = Left(FileName, i - 1)
                If Not Ford.blnFileExist(nowname) Then
                    Ford.BulidFord(nowname)
                End If
                x = x + 1
                If x > 50 Then
                    Exit Do
                End If
            Loop
        End If
    End Sub
    '写入txt
    Public Sub writetext(ByVal opi As Object)
        Try
            Dim txtPath As String = FileName
            If txtPath = "" Then
                Exit Sub
            End If
            Dim fileMode As System.IO.FileMode
            Dim fileS As System.IO.FileStream
            ' For opi, 1 appends, 3 opens an existing file and writes from its start, and 2 or any
            ' other value recreates the file. An empty FileName or any IO error is silently
            ' ignored.
            Select Case opi
                Case 1
                    fileMode = IO.FileMode.Append
                Case 2
                    fileMode = IO.FileMode.Create
                Case 3
                    fileMode = IO.FileMode.Open
                Case Else
                    fileMode = IO.FileMode.Create
            End Select
            fileS = New System.IO.FileStream(txtPath, fileMode)
            Dim s1 As System.IO.StreamWriter
            s1 = New System.IO.StreamWriter(fileS)
            s1.WriteLine(FileValue)
            s1.Close()
            fileS.Close()
            fileS = Nothing
            fileMode = Nothing
        Catch ex As Exception
            ex = Nothing
        End Try
    End Sub
    '读取txt
    Public Function GetTxt(ByVal FilePath As String)
        Dim strTxt As String = ""
        Try
            ' The whole text is returned, or an empty string after logging if the read fails.
            strTxt = System.IO.File.ReadAllText(FilePath)
        Catch ex As Exception
            Call Tlog.WriteLine(ex.ToString)
        End Try
        Return strTxt
    End Function
End Class
