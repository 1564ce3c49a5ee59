' Reads and writes one text file named at construction, and reports results through events rather
' than return values. MyEvent carries a tag such as "GetStr", "RunOver", "CreatFile" or
' "AppendFile" with a text payload, Restr carries one line, and ReCh carries a Hanzi. FileName is
' the target for most methods, and FileValue is the text that writetext writes. The line readers
' pause ThSleep milliseconds per line and test StopRun on each pass, so another thread can end
' them through _IsStop. The creating methods first build each missing parent folder along the
' backslash-separated path, then write.
Namespace CyvoTo
Public Class Text
    Private FileName As String
    Private FileValue As String = ""
    ''' <summary>
    ''' Pause in milliseconds after each line in GetStrL and GetByL; it is 100 by default.
    ''' </summary>
    Private ThSleep As String = 100
    Private StrLen As String = 5
    Private StrTyp As String = 0
    Private StrSuf As String = "全部"
    ''' <summary>
    ''' The line loops read this before each ReadLine. Setting it true ends them after at most one
    ''' more pause, and "RunOver" is still raised.
    ''' </summary>
    Private StopRun As Boolean = False
    Private IsDomain As Boolean = False
    Private FordFn As New Ford
    Public Event MyEvent(ByVal ReType As String, ByVal nReturn As String)
    Public Event ReturnList(ByVal L As List(Of String))
    Public Event Restr(ByVal s As String)
    Public Event ReCh(ByVal z As Hanzi)
    Private FilePath As String = System.AppDomain.CurrentDomain.BaseDirectory
    Private PushFile As String = ""
    Private Dolist As New List(Of String)
    Public Property _ThSleep As Integer
        Get
            Return ThSleep
        End Get
        Set(ByVal value As Integer)
            ThSleep = value
        End Set
    End Property
    Public Property _IsStop As Boolean
        Get
            Return StopRun
        End Get
        Set(ByVal value As Boolean)
            StopRun = value
        End Set
    End Property
    Public Property _FileValue As String
        Get
            Return FileValue
        End Get
        Set(ByVal value As String)
            FileValue = value
        End Set
    End Property
    Public Property _FilePath As String
        Get
            Return FilePath
        End Get
        Set(ByVal value As String)
            FilePath = value
        End Set
    End Property
    Public Property _PushFile As String
        Get
            Return PushFile
        End Get
        Set(ByVal value As String)
            PushFile = value
        End Set
    End Property
    ''' <summary>
    ''' Leaves FileName as Nothing. writetext then exits at once, because VB's string = treats
    ''' Nothing as "".
    ''' </summary>
    Sub New()
    End Sub
    Sub New(Files As String)
        FileName = Files
    End Sub
    Sub New(Files As String, ByVal Str As String)
        FileName = Files
        FileValue = Str
    End Sub
    Public Sub GetStr()
        ' GetTxt yields "" for a missing or unreadable file, so the event fires either way and
        ' listeners cannot tell a failure from an empty file.
        Dim Str As String = GetTxt(FileName)
        RaiseEvent MyEvent("GetStr", Str)
    End Sub
    Public Sub GetCh()

        Dim Str As String = GetTxt(FileName)
        Dim C As New Hanzi
        ' Takes the one character after the last backslash. For "D:\fonts\永.txt", InStrRev gives 9
        ' and Mid(...,10,1) is "永". With no backslash, it is the name's first character.
        C.Han = Mid(FileName, InStrRev(FileName, "\") + 1, 1)
        C.Path = Str
        RaiseEvent ReCh(C)
    End Sub
    Public Sub CreatNewFile(Fname As String, Value As String)
        ' Both branches write Value in mode 2 (Create), so an existing file is overwritten, not
        ' appended to.
        If Not FordFn.blnFileExist(Fname) Then
            Dim F1 = 1
            Dim a = 1

            ' Each pass moves F1 to the next backslash and makes sure the prefix before it exists.
            ' For "C:\a\b\f.txt" the prefixes are "C:", "C:\a" and "C:\a\b", and the loop stops
            ' once F1 reaches the last backslash at 7. A name without backslashes skips the loop.
            Do Until F1 >= InStrRev(Fname, "\")
                F1 = InStr(F1 + 1, Fname, "\")

                Dim MD As String = Left(Fname, F1 - 1)
                If Not FordFn.blnFileExist(MD) Then FordFn.BulidFord(MD)
                a += 1
                ' Caps the walk at 50 folder levels.
                If a > 50 Then Exit Do
            Loop
            writeNewtext(Fname, 2, Value)
        Else
            writeNewtext(Fname, 2, Value)

        End If
    End Sub

    Public Sub GetStrL()
        Try
            ' A missing file returns silently with no "RunOver", unlike GetStrAll, which shows a
            ' message box.
            If Not FordFn.blnFileExist(FileName) Then Exit Sub
            Using sr As System.IO.StreamReader = New System.IO.StreamReader(FileName)
                Dim chars As String = ""
                Do

                    System.Threading.Thread.Sleep(1)
                    If StopRun Then Exit Do
                    chars = sr.ReadLine
                    If Not chars Is Nothing Then
                        RaiseEvent Restr(chars)

                    End If
                    ' The last pass, whose ReadLine returned Nothing, still waits ThSleep before
                    ' the loop ends.
                    System.Threading.Thread.Sleep(ThSleep)

                Loop Until chars Is Nothing
            End Using
            RaiseEvent MyEvent("RunOver", "")
        Catch ex As Exception
            ' On an exception only the trace gets the error, and "RunOver" is not raised.
            System.Diagnostics.Trace.WriteLine(ex.ToString)

        End Try
    End Sub
    Public Sub GetStrAll()
        Try
            If Not FordFn.blnFileExist(FileName) Then
                MsgBox("当前文件不存在，无法获取相关数据", MsgBoxStyle.OkCancel, "示例工作室")
                Exit Sub
            End If
            ' The whole text arrives in one "RunOver" event, the same tag GetStrL sends with an
            ' empty payload when it finishes.
            Dim It As String = GetTxt(FileName)
            RaiseEvent MyEvent("RunOver", It)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same loop as GetStrL, but without the existence check or the 1 ms pause. A missing file
    ''' makes the StreamReader throw, which is caught silently, so no event is raised.
    ''' </summary>
    Public Sub GetByL()
        Try
            Using sr As System.IO.StreamReader = New System.IO.StreamReader(FileName)

                Dim chars As String = ""
                Do


                    If StopRun Then Exit Do
                    chars = sr.ReadLine
                    If Not chars Is Nothing Then
                        RaiseEvent Restr(chars)

                    End If
                    System.Threading.Thread.Sleep(ThSleep)

                Loop Until chars Is Nothing
            End Using
            RaiseEvent MyEvent("RunOver", "")
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Any read exception becomes an empty string.
    ''' </summary>
    Public Function GetTxt(ByVal FilePath As String)
        Try
            Dim MyText = System.IO.File.ReadAllText(FilePath)
            Return MyText
        Catch ex As Exception
            Dim a As String = ""
            Return a
        End Try
    End Function
    Public Sub GetFiles()
        ' The result goes out under "GetStr", the same tag GetStr uses for file content, so
        ' listeners must know which call they made.
        Dim ShuZu As String = New Ford().GetAllFile(FileName)
        RaiseEvent MyEvent("GetStr", ShuZu)
    End Sub
    Public Sub CreatFile()
        ' Unlike WriteFile, an existing file is left untouched and only "AppendFile" is reported.
        If Not FordFn.blnFileExist(FileName) Then

            Dim F1 = 1
            Dim a = 1
            Do Until F1 >= InStrRev(FileName, "\")
                F1 = InStr(F1 + 1, FileName, "\")

                Dim MD As String = Left(FileName, F1 - 1)
                If Not FordFn.blnFileExist(MD) Then FordFn.BulidFord(MD)
                Threading.Thread.Sleep(10)
                a += 1
                If a > 50 Then Exit Do
            Loop

            writetext(2)


            RaiseEvent MyEvent("CreatFile", "OK")
        Else
            RaiseEvent MyEvent("AppendFile", "OK")

        End If
    End Sub
    Public Sub WriteFile()
        If Not FordFn.blnFileExist(FileName) Then

            Dim F1 = 1
            Dim a = 1
            Do Until F1 >= InStrRev(FileName, "\")
                F1 = InStr(F1 + 1, FileName, "\")

                Dim MD As String = Left(FileName, F1 - 1)
                If Not FordFn.blnFileExist(MD) Then FordFn.BulidFord(MD)
                System.Threading.Thread.Sleep(10)
                a += 1
                If a > 50 Then Exit Do
            Loop

            writetext(2)
        Else
            Dim s1 As String = GetTxt(FileName)
            ' Appends only when no whole line of the current text equals FileValue. A duplicate
            ' shows a message box and writes nothing.
            If Inline(s1, FileValue) Then
                MsgBox("该数据已经存在无需添加", MsgBoxStyle.OkCancel, "示例工作室")
                Exit Sub
            End If

            writetext(1)
        End If
    End Sub
    ''' <summary>
    ''' Exact, case-sensitive line match. A trailing newline leaves an empty last element, so for
    ''' "a\r\nb\r\n" the lines are "a", "b" and "", and d = "b" or d = "" both return True. Any
    ''' error returns False.
    ''' </summary>
    Public Function Inline(All As String, d As String) As Boolean

        Try
            ' CRLF is made LF first, so lines written with either ending compare without a CR.
            Dim A() = Split(All.Replace(vbCrLf, vbLf), vbLf)
            Dim R As Boolean = False
            For I = 0 To UBound(A)
                If A(I) = d Then
                    R = True
                    Exit For
                End If
            Next
            Return R
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function writeNewtext(ByVal path As String, ByVal opi As Integer, ByVal msg As String) As String 'opi: 1 Append 2: Create 3:Other


        Dim strResult As String = "Fail"


        If path = "" Then
            Return strResult
        End If


        Dim fileMode As System.IO.FileMode
        ' opi 1 appends. 2, or any value other than 1 or 3, creates or truncates. 3 opens an
        ' existing file and throws if it is missing, which the Catch absorbs.
        Select Case opi
            Case 1
                fileMode = System.IO.FileMode.Append
            Case 2
                fileMode = System.IO.FileMode.Create
            Case 3
                fileMode = System.IO.FileMode.Open
            Case Else
                fileMode = System.IO.FileMode.Create

        End Select
        Try

            Dim fs As New System.IO.FileStream(path, fileMode)

            Dim sw As New System.IO.StreamWriter(fs)

            sw.WriteLine(msg)

            sw.Close()

            fs.Close()
            fs = Nothing


            strResult = "Fail"


        Catch ex As Exception

            strResult = "Fail"
            ex = Nothing
        End Try


        fileMode = Nothing


        Return strResult
    End Function
    Public Sub ReCreatFile()
        writetext(2)
    End Sub

    ''' <summary>
    ''' Lowercases, then deletes every character outside ASCII letters, digits, "-" and ".". For
    ''' example, "Ab_C 1.x" becomes "abc1.x".
    ''' </summary>
    Private Function ReplaceNoStr(ByVal str As String)


        Dim strPattern As String


        strPattern = ""



        strPattern = strPattern & "[^a-zA-Z0-9\-\.]"


        Return System.Text.RegularExpressions.Regex.Replace(LCase(str), strPattern, "")


    End Function

    ''' <summary>
    ''' Lowercases and folds whitespace runs to one space, then turns each run of other disallowed
    ''' characters into one space. For example, "Foo  Bar!!x" becomes "foo bar x".
    ''' </summary>
    Private Function ReplaceTrimStr(ByVal str As String)


        Dim strPattern As String


        strPattern = ""


        strPattern = strPattern & "[^a-zA-Z0-9\-\.]+"


        str = System.Text.RegularExpressions.Regex.Replace(LCase(str), "(\s)+", " ")



        Return System.Text.RegularExpressions.Regex.Replace(str, strPattern, " ")


    End Function

    Public Sub writetext(ByVal opi As Object) 'opi: 1 Append 2: Create 3:Other
        Try
            Dim path As String = FileName
            ' Nothing also passes this test, since VB's string = treats Nothing as "".
            If path = "" Then
                Exit Sub
            End If


            Dim fileMode As System.IO.FileMode
            ' Same opi mapping as writeNewtext: WriteFile calls 1 to append and 2 to create or
            ' replace the file.
            Select Case opi
                Case 1
                    fileMode = System.IO.FileMode.Append
                Case 2
                    fileMode = System.IO.FileMode.Create
                Case 3
                    fileMode = System.IO.FileMode.Open
                Case Else
                    fileMode = System.IO.FileMode.Create
            End Select

            Dim fs As New System.IO.FileStream(path, fileMode)

            Dim sw As New System.IO.StreamWriter(fs)
            ' With an empty FileValue the file is still created or truncated, but left empty.
            If FileValue <> "" Then
                ' WriteLine ends the entry with a line break, so appended values stay one per
                ' line, the layout Inline checks against.
                sw.WriteLine(FileValue)
            End If
            sw.Close()
            sw = Nothing

            fs.Close()
            fs = Nothing
            fileMode = Nothing
        Catch ex As Exception

            ex = Nothing
        End Try
    End Sub
End Class
End Namespace
