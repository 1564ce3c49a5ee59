Imports System.Net
Imports System.IO
Imports System.Diagnostics
Imports System.ComponentModel
Namespace CyvoTo
''' <summary>
''' Copies the files named in Files from Website into matching paths under the application
''' directory; only one WebClient is used, and each further download is started from the completion
''' handler of the one before.
''' </summary>
Public Class UpData

    Event ReAct(ByVal act As String)


    Dim SoftName As String = ""
    ''' <summary>
    ''' Bytes received so far for the current download, updated by the progress handler.
    ''' </summary>
    Dim m_lngDocSize As Long
    Dim RunNums As Integer = 0
    ''' <summary>
    ''' Set once SoftMain has been launched, so the launch and the ReAct("Over") event happen at
    ''' most once.
    ''' </summary>
    Dim RunTimes As Boolean = False
    Dim FileName As String = ""
    Dim DiskPath As String = ""
    Dim strURL As String = ""

    Dim myWebclient As New WebClient
    Public Property SoftMain As String = ""
    Public Property Files As List(Of String)
    Public Property Website As String = ""

    Sub New()
        ' Handlers are wired once here; every DownloadFileAsync on this shared WebClient reports
        ' to them.
        AddHandler myWebclient.DownloadProgressChanged, AddressOf MyWebclient_DownloadProgressChanged
        AddHandler myWebclient.DownloadFileCompleted, AddressOf myWebclient_DownloadFileCompleted
    End Sub
    Private Sub UpdataStar()
        ' Creates each folder of the relative path in order before downloading, e.g. "a/b/c.txt"
        ' creates base\a and then base\a\b; the last segment is the file name and is skipped.
        If InStr(FileName, "/") > 0 Then
            Dim b As Array
            b = Split(FileName, "/")
            Dim MasDL As String = AppDomain.CurrentDomain.BaseDirectory
            For i As Integer = 0 To UBound(b) - 1
                Dim m As String = b(i)
                MasDL &= "\" & m
                If blnDirExist(MasDL) Then
                    BulidFord(MasDL)
                End If
            Next
        End If

        DiskPath = AppDomain.CurrentDomain.BaseDirectory & "\" & FileName.Replace("/", "\")

        ' Website is joined to FileName directly, so it must end with its own slash.
        strURL = Website & FileName
        myWebclient.DownloadFileAsync(New Uri(strURL), DiskPath)
    End Sub
    Private Sub MyWebclient_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        m_lngDocSize = e.BytesReceived

    End Sub
    Private Sub myWebclient_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        ' Any exception in this handler is swallowed by the empty Catch, and no further download
        ' is started.
        Try
            FileName = Files(RunNums)
            If RunNums > Files.Count - 1 And Not RunTimes Then
                RunTimes = True
                Process.Start(AppDomain.CurrentDomain.BaseDirectory & SoftMain)
                RaiseEvent ReAct("Over")
                RunNums += 1
            Else
                UpdataStar()
            End If


        Catch ex As Exception
        End Try
    End Sub
    Private Sub EndMySub()   'xEnd My Software
        ' Errors such as denied access jump to XX and are cleared, so a process that cannot be
        ' killed is ignored.
        On Error GoTo XX
        Dim Ps() As Process = System.Diagnostics.Process.GetProcessesByName(SoftName)
        Dim Pscout As Integer
        Pscout = Ps.Length
        If Pscout > 1 Then
            For i As Integer = 0 To Pscout - 1
                Dim sss As String = Ps(i).MainModule.FileName
                Ps(i).Kill()
            Next
        ElseIf Pscout = 0 Then
            Exit Sub
        Else
            Ps(0).Kill()
        End If
XX:     If Err.Description <> Nothing Then
            Err.Clear()
        End If
    End Sub
    Private Function Boo_FileExist(ByVal Str_File As String) As Boolean
        Boo_FileExist = System.IO.File.Exists(Str_File)
    End Function

    Public Function blnFileExist(ByVal strFile As String) As Boolean
        blnFileExist = File.Exists(strFile)
    End Function
    ''' <summary>
    ''' Creates strPath only when its parent folder already exists, which is why UpdataStar builds
    ''' nested folders from the top down.
    ''' </summary>
    Public Sub BulidFord(ByVal strPath As String)
        If blnDirExist(strPath) Then Directory.CreateDirectory(strPath)
    End Sub
    ''' <summary>
    ''' Checks the parent folder, not strPath itself: the part after the last backslash is dropped,
    ''' so "C:\x\y" tests "C:\x\".
    ''' </summary>
    Public Function blnDirExist(ByVal strPath As String) As Boolean
        Dim i As Integer
        Dim a() As String = strPath.Split("\"c)
        strPath = String.Empty
        For i = 0 To a.Length - 2
            strPath += a(i) + "\"
        Next
        blnDirExist = Directory.Exists(strPath)
    End Function
End Class
End Namespace
