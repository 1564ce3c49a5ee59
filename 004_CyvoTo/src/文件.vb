' Gathers static file helpers for a desktop app: classifying paths by extension, reading and
' saving text through WR, picking files with an OpenFileDialog, listing a folder's files by kind,
' and building nested folders. Saving and two-argument reading first call 多级文件夹, which walks each
' path prefix so that 新文件夹 creates one level at a time. This matters because 新文件夹 only creates a
' folder whose parent already exists. The nested 散点 and 区块 classes keep JSON point lists under
' fixed folders below the app directory and turn them into path-geometry strings. Many read and
' save methods swallow exceptions and fall back to "", -1 or an empty list.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Newtonsoft.Json

Namespace CyvoTo
Public Class 文件
    ''' <summary>
    ''' Values 0 to 7 name single extensions. 字体, 图片 and 文本 each stand for a group of extensions in
    ''' 路径 and 获取所有文件.
    ''' </summary>
    Public Enum 后缀类型
        未知 = 0
        JPG = 1
        PNG = 2
        TXT = 3
        EZT = 4
        TZT = 5
        TTF = 6
        BLI = 7

        字体 = 8
        图片 = 9
        文本 = 10
        Html = 11
        模板 = 12
        矢图 = 13
    End Enum

    Public Property 地址 As String = ""
    Public Property 临时文件 As String = ""

    Public Shared Function 后缀(PATH As String) As 后缀类型
        Try
            UCase(PATH)
            ' The match ignores case, so "a.Png" gives PNG. A path with no extension gives "" and
            ' falls to 未知.
            Select Case UCase(IO.Path.GetExtension(PATH).Replace(".", ""))
                Case "JPG"
                    Return 后缀类型.JPG
                Case "PNG"
                    Return 后缀类型.PNG
                Case "TXT"
                    Return 后缀类型.TXT
                Case "EZT"
                    Return 后缀类型.EZT
                Case "TZT"
                    Return 后缀类型.TZT
                Case "BLI"
                    Return 后缀类型.BLI
                Case Else
                    Return 后缀类型.未知
            End Select

        Catch ex As Exception
            Return 后缀类型.未知
        End Try
    End Function

    Public Event ReTxt(S As String)

    ''' <summary>
    ''' The text from WR.GetTxt(地址) is passed through ReTxt. ReTxt is raised even when reading
    ''' fails, with "" in that case.
    ''' </summary>
    Public Sub 线程读取()
        Dim S = ""
        Try
            Dim WR As WR = New WR
            S = WR.GetTxt(地址)
        Catch ex As Exception

        End Try
        RaiseEvent ReTxt(S)
    End Sub

    Public Shared Function 读取(path As String) As String
        Dim S = ""
        Try
            Dim WR As WR = New WR
            S = WR.GetTxt(path)
        Catch ex As Exception
            S = ""
        End Try
        Return S
    End Function

    ''' <summary>
    ''' 路径 and 文件 are joined directly, so 路径 must end with "\". The folder chain is created before
    ''' reading.
    ''' </summary>
    Public Shared Function 读取(路径 As String, 文件 As String) As String
        Dim S = ""
        Call 多级文件夹(路径)
        Try
            Dim WR As WR = New WR
            S = WR.GetTxt(路径 & 文件)
        Catch ex As Exception
            S = ""
        End Try
        Return S
    End Function


    ''' <summary>
    ''' Errors while writing are swallowed, so callers get no sign of a failed save.
    ''' </summary>
    Public Shared Sub 保存(路径 As String, 文件 As String, 内容 As String)
        Call 多级文件夹(路径)
        Try
            Dim WR As WR = New WR
            WR.CreatNewFile(路径 & 文件, 内容)
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub 保存(文件 As String, 内容 As String)
        Try
            Dim WR As WR = New WR
            WR.CreatNewFile(文件, 内容)
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Function 路径(ByVal 初始目录 As String, 缀 As String) As String
        Dim FilePath As String = ""

        ' With a caller filter such as "Data(*.bin)|*.bin", the ".bin" check appends an all-files
        ' option, giving two choices in the dialog.
        Dim sFilter As String = If(缀 Is Nothing, "所有文件(*.*)|*.*", 缀)
        If sFilter.Contains(".bin") Then sFilter += "|所有文件(*.*)|*.*"
        Dim fileDialog As OpenFileDialog = New OpenFileDialog() With {
            .Title = "请选择文件",
            .Filter = sFilter,
            .InitialDirectory = AppDomain.CurrentDomain.BaseDirectory & 初始目录,
            .AutoUpgradeEnabled = True
        }
        ' Cancelling the dialog returns "".
        If fileDialog.ShowDialog() = DialogResult.OK Then

            FilePath = fileDialog.FileName
        End If
        Return FilePath
    End Function

    ''' <summary>
    ''' Kinds without a case here, such as TXT, fall back to the all-files filter.
    ''' </summary>
    Public Shared Function 路径(Optional ByVal 初始目录 As String = "", Optional 缀 As 后缀类型 = 后缀类型.未知) As String
        Dim FilePath As String = ""
        Dim filter As String = ""
        Select Case 缀
            Case 后缀类型.TTF
                filter = "字体文件(*.ttf)|*.ttf"
            Case 后缀类型.字体
                filter = "字体文件(*.ttf, *.otf)|*.ttf;*.otf"
            Case 后缀类型.PNG
                filter = "字帖文件(*.png)|*.png"
            Case 后缀类型.BLI
                filter = "笔顺文件(*.bli)|*.bli"
            Case 后缀类型.图片
                filter = "图像文件(*.bmp,*.jpg,*.png)|*.bmp;*.jpg;*.png|所有文件(*.*)|*.*"
            Case Else
                filter = "所有文件(*.*)|*.*"
        End Select
        Dim fileDialog As OpenFileDialog = New OpenFileDialog() With {
            .Title = "请选择文件",
            .Filter = filter,
            .InitialDirectory = AppDomain.CurrentDomain.BaseDirectory & 初始目录,
            .AutoUpgradeEnabled = True
        }
        If fileDialog.ShowDialog() = DialogResult.OK Then

            FilePath = fileDialog.FileName
        End If
        Return FilePath
    End Function


    Public Shared Function 获取所有文件(路径 As String, 后缀 As 文件.后缀类型) As List(Of IO.FileInfo)
        Dim L = New List(Of IO.FileInfo)
        Try
            Dim 编号 = New id
            ' Passing a file path lists that file's folder. The path is cut after its last "\", so
            ' "C:\a\b.txt" becomes "C:\a\".
            If File.Exists(路径) Then
                路径 = Microsoft.VisualBasic.Left(路径, InStrRev(路径, "\"))
            End If
            Dim DD = Directory.GetDirectories(路径)
            Dim f = Directory.GetFiles(路径)

            Dim dir = New IO.DirectoryInfo(路径)

            Dim LL = New List(Of FileInfo)

            For Each NextFile As FileInfo In dir.GetFiles
                LL.Add(NextFile)
            Next

            ''时间排序
            Dim fileInfoList = LL.OrderByDescending(Function(file) file.LastWriteTime).ToList()

            ' 图片, 字体 and 文本 stand for several extensions.
            Dim 扩展名 As String = If(后缀 = 后缀类型.图片, "BMP,JPG,JPEG,PNG", If(后缀 = 后缀类型.字体, "TTF,OTF", If(后缀 = 后缀类型.文本, "TXT", 后缀.ToString)))
            For Each NextFile In fileInfoList
                Dim ext = NextFile.Extension.ToUpper.Trim(New Char() {"."})
                ' The extension is matched as a substring of the kind's extensions. For example, with
                ' 后缀类型.TXT a ".txt" file gives "TXT" and is kept.
                If InStr(扩展名, ext) <> 0 Then
                    L.Add(NextFile)
                End If
            Next

        Catch ex As Exception
            ' On any error the list gathered so far is returned, which may be empty.
            Trace.WriteLine(ex.ToString)
        End Try
        Return L
    End Function

    Public Shared Function 存在(strFile As String) As Boolean

        Return File.Exists(strFile)
    End Function

    Public Shared Sub 删除(文件 As String)
        Call File.Delete(文件)
    End Sub
    ''' <summary>
    ''' Returns -1 when the file is missing or the path is invalid, since FileInfo.Length throws in
    ''' those cases.
    ''' </summary>
    Public Shared Function 大小(p As String) As Long
        Try
            Dim t = New FileInfo(p)
            Return t.Length
        Catch ex As Exception
            Return -1
        End Try

    End Function

    Public Shared Function 图片(P As String) As Image
        ' Image.FromFile keeps the file open until the image is disposed.
        Return Image.FromFile(P)
    End Function

    Public Shared Function 全名(P As String) As String
        Return IO.Path.GetFileName(P)
    End Function

    Public Shared Function 扩展(P As String) As String
        Return UCase(IO.Path.GetExtension(P).Replace(".", ""))
    End Function
    Public Shared Function 名称(P As String) As String

        Return IO.Path.GetFileNameWithoutExtension(P)
    End Function

    Public Shared Function 提取(P As String) As String
        ' A path without a drive prefix like "C:\" is taken as relative to the app directory.
        ' Missing files fall back to a fixed component resource path.
        If (Not System.Text.RegularExpressions.Regex.IsMatch(P, "(^[A-Za-z]:\\)")) Then
            P = AppDomain.CurrentDomain.BaseDirectory & P
        End If
        If 存在(P) Then
            Return P
        Else
            Return "/RalnoLio;component/Resources/Elogo.png"
        End If

    End Function

    Public Shared Function 内嵌(P As String) As Boolean
        ' InStr returns the 1-based position or 0, so any occurrence of ";component" gives True.
        If InStr(P, ";component") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Each loop pass adds one more segment to the prefix and creates that level. This way every
    ''' ancestor exists before its child is made.
    ''' </summary>
    Public Shared Sub 多级文件夹(strPath As String)
        Dim ArrPath As Array = Split(strPath, "\")
        Dim strPath1 As String = ArrPath(0) & "\"

        For i = 1 To UBound(ArrPath)
            strPath1 = strPath1 & "\" & ArrPath(i)
            新文件夹(strPath1)
        Next

    End Sub

    Public Shared Sub 新文件夹(strPath As String)
        If 文件夹(strPath) Then
            Directory.CreateDirectory(strPath)
        End If
    End Sub

    Public Shared Function 文件夹(strPath As String) As Boolean
        ' Drops the last segment to get the parent folder. For "C:\a\b" the check is on "C:\a\".
        Dim nums() As String = strPath.Split("\")
        strPath = String.Empty
        For i As Integer = 0 To nums.Length - 2
            strPath += nums(i) & "\"
        Next
        Return Directory.Exists(strPath)
    End Function

#Region "专用"

    Public Class 散点
        ''' <summary>
        ''' 写入 creates this folder chain through 保存 if it is missing.
        ''' </summary>
        Public Shared ReadOnly Property 路径 As String = AppDomain.CurrentDomain.BaseDirectory & "Fonts\散点区\"
        Public Shared ReadOnly Property 后缀 As String = ".SDZ"


        Public Shared Sub 写入(名称 As String, 数据 As String)
            Call 保存(路径, 名称 & 后缀, 数据)
        End Sub
        Public Shared Function 读取(名称 As String) As String

            Return 文件.读取(路径 & 名称 & 后缀)

        End Function

        ''' <summary>
        ''' Each stored point becomes a near-full circle of radius 半径, drawn as an arc from its left
        ''' edge to 0.1 below the start. For example, point (50,40) with 半径 16 gives "M 34 40a16,16
        ''' 45 1 1 0,0.1Z". The string starts with "F1", the nonzero fill rule.
        ''' </summary>
        Public Shared Function 提取(名称 As String, Optional 半径 As Integer = 16) As String
            Dim s As String = ""
            Try

                Dim P = 读取(名称)
                Dim Points = New List(Of Point)
                If P <> "" Then
                    Points = JsonConvert.DeserializeObject(Of List(Of Point))(P)
                End If

                Dim D As String = "F1"
                For i = 0 To Points.Count - 1
                    Dim p0 = Points(i)
                    D += "M " & (p0.X - 半径) & " " & p0.Y & "a" & 半径 & "," & 半径 & " 45 1 1 0,0.1Z"
                Next
                ' With no points, D is still just "F1", so "" is returned. Errors in reading or
                ' parsing the JSON also end with "".
                If D.Length <= 2 Then
                    D = ""
                End If
                s = D
            Catch ex As Exception
                Tlog.输出(ex)
            End Try
            Return s
        End Function
    End Class

    Public Class 区块
        Public Shared ReadOnly Property 路径 As String = AppDomain.CurrentDomain.BaseDirectory & "Fonts\区块区\"
        Public Shared ReadOnly Property 后缀 As String = ".QKZ"


        Public Shared Sub 写入(名称 As String, 数据 As String)
            Call 保存(路径, 名称 & 后缀, 数据)
        End Sub
        Public Shared Function 读取(名称 As String) As String

            Return 文件.读取(路径 & 名称 & 后缀)

        End Function

        ''' <summary>
        ''' Joins points into line figures, starting with "M" and then "L" for each following point.
        ''' A point equal to the current figure's start closes that figure with "Z", and the next
        ''' point begins a new figure. For example, (0,0),(10,0),(0,10) gives "F1M0 0L10 0L0 10Z".
        ''' </summary>
        Public Shared Function 提取(名称 As String) As String
            Dim s As String = ""
            Try

                Dim P = 读取(名称)
                Dim Points = New List(Of Point)
                If P <> "" Then
                    Points = JsonConvert.DeserializeObject(Of List(Of Point))(P)
                End If


                Dim D As String = "F1"
                Dim p0 As New Point
                If Points.Count > 0 Then
                    p0 = Points(0)
                Else
                    p0 = New Point(-100, -100)
                End If
                For i = 0 To Points.Count - 1
                    Dim p1 = Points(i)
                    If i = 0 Then
                        D += "M" & p0.X & " " & p0.Y
                    Else
                        If p1 = p0 Then
                            D += "Z"
                            p0.X = -1000
                            If i < Points.Count - 1 Then
                                p0 = Points(i + 1)
                                D += "M" & p0.X & " " & p0.Y
                            End If
                            ' Changing the For counter skips the point just used as the new "M",
                            ' so it is not also emitted as an "L".
                            i += 1
                        Else
                            D += "L" & p1.X & " " & p1.Y
                        End If

                    End If
                Next
                ' An empty point list leaves only "F1", which becomes "". Otherwise a final "Z"
                ' closes the last figure.
                D = IIf(D.Length <= 2, "", D & "Z")
                s = D
            Catch ex As Exception
                Tlog.输出(ex)
            End Try
            Return s
        End Function
    End Class

#End Region

End Class
End Namespace
