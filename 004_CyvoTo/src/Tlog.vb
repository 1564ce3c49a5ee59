' Shared logging helpers on two paths. WriteLine stamps text with Now and a tab and writes it on a
' new thread through a fresh TraceLog. The 类名, 输出, 类 and 时间类名 family writes straight to
' System.Diagnostics.Trace, labelling lines with the class and method found at stack frame 1.
' Several file-writing helpers are gated by Setting.Read: "Tlog"/"Debug" equal to "1" for debug
' logging, "2" for the message-box path, and per-label "TLog" entries for Write. Because each line
' gets its own thread, lines reach the file in scheduling order, not call order.
Imports Newtonsoft.Json
Namespace CyvoTo
Public Class Tlog

    Public Shared Sub Write(标签, 内容)

        ' A label logs only when its setting converts to the number 1; a missing entry reads as
        ' "".
        If 替换.转数字(Setting.Read("TLog", 标签, "")) = 1 Then
            WriteLine(内容)
        End If
    End Sub

    Public Shared Sub WriteLine(S As String)
        Dim MyTraceLog As New TraceLog
        With MyTraceLog
            .LogStr = Now() & vbTab & S
            ' One thread per line, so the caller does not wait for the file write. Run reads
            ' LogStr, which is set just before.
            Dim msgTh As New Threading.Thread(AddressOf .Run)
            msgTh.Start()
        End With

    End Sub

    ''' <summary>
    ''' Ungated: the exception always goes both to the trace and to the daily log file.
    ''' </summary>
    Public Shared Sub WriteEX(ex As Exception)
        System.Diagnostics.Trace.WriteLine(ex.ToString)

        WriteLine(ex.ToString)
    End Sub

    Public Shared Sub Msg(M As String, L As String)
        WriteLine(L)
    End Sub


    ''只在debug 模式下输出
    Public Shared Sub 测试(s As String)
        ' Only "1" enables this. Msg(Exception) below needs "2", so the two debug levels do not
        ' overlap.
        If Setting.Read("Tlog", "Debug", "") = "1" Then
            WriteLine(s)
        End If
    End Sub
    ''只在debug 模式下输出
    Public Shared Sub DeBug(e As Exception, Optional msgFrom As String = "易字帖")
        If Setting.Read("Tlog", "Debug", "") = "1" Then


            WriteLine(e.ToString)
        End If
    End Sub
    ''弹框显示
    Public Shared Sub Msg(e As Exception, Optional msgFrom As String = "易字帖")
        If Setting.Read("Tlog", "Debug", "") = "2" Then


            MsgBox(e.Message & vbCrLf & "更多详情请查看日志文件", MsgBoxStyle.OkOnly, msgFrom)
            WriteLine(e.ToString)
        End If


    End Sub
    '放在函数首行 输出   在哪个类哪个函数
    Public Shared Function 类名() As String
        ' GetFrame(1) is the method that called this one. Called from Foo in class Bar, it returns
        ' "<Bar>Foo".
        Dim MB As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
        Dim clsName As String = MB.ReflectedType.Name
        Return "<" + clsName + ">" + MB.Name

    End Function

    '放在函数首行 输出   在哪个类哪个函数
    Public Shared Sub 类名(Optional S As String = "")
        Dim MB As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
        Dim clsName As String = MB.ReflectedType.Name
        System.Diagnostics.Trace.WriteLine("<" + clsName + ">" + MB.Name + "===" + S)


    End Sub

    Public Shared Sub 类名(O As Object)

        Dim MB As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
        Dim clsName As String = MB.ReflectedType.Name
        System.Diagnostics.Trace.WriteLine("<" + clsName + ">" + MB.Name + "===" + JsonConvert.SerializeObject(O))


    End Sub

    Public Shared Function 时间类名() As String
        Dim MB As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
        Dim clsName As String = MB.ReflectedType.Name
        Return "[" + Now() + "]<" + clsName + ">" + MB.Name + ":"

    End Function

    ' 在哪个类哪个函数
    Public Shared Sub 时间类名(s As String)
        Dim MB As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
        Dim clsName As String = MB.ReflectedType.Name
        System.Diagnostics.Trace.WriteLine("[" + Now() + "]<" + clsName + ">" + MB.Name + ":" + s)

    End Sub


    '类中直接引用 只输出类和函数
    Public Shared Sub 写日志(e As Exception)
        If Setting.Read("Tlog", "Debug", "") = "1" Then

            ' Here 类名() is called from 写日志 itself, so the prefix is always "<Tlog>写日志", not the
            ' original caller.
            WriteLine(类名() + e.ToString)

        End If

    End Sub
    '自定义输出
    Public Shared Sub 写日志(类 As String, Optional e As String = "")

        If Setting.Read("Tlog", "Debug", "") = "1" Then

            ' e is already a String, so ToString adds nothing; the default "" logs just 类.
            WriteLine(类 + e.ToString)

        End If

    End Sub


    '保留之前系统的  只放这
    Public Shared Sub 输出(e As Exception)
        System.Diagnostics.Trace.WriteLine(e.ToString)
    End Sub
    '当字符串 抛出异常使用
    Public Shared Sub 抛出(e As Exception)
        System.Diagnostics.Trace.WriteLine(e.ToString)

    End Sub

    Public Shared Sub 输出(s As String, Optional 类名 As Boolean = False)
        Dim MB As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
        Dim clsName As String = MB.ReflectedType.Name
        System.Diagnostics.Trace.WriteLine("<" + clsName + ">" + MB.Name + "====" + s)


    End Sub
    Public Shared Sub 类(s As String, Optional 类名 As Boolean = False)
        ' 输出 reads stack frame 1, which is this overload, so these lines are labelled "<Tlog>类"
        ' rather than with the original caller.
        Tlog.输出(s, 类名)
    End Sub
    Public Shared Sub 类(s As Integer)
        Tlog.输出(s, True)

    End Sub
    Public Shared Sub 类(s As System.Windows.Size, Optional 类名 As Boolean = False)

        Tlog.输出(s.ToString, 类名)
    End Sub
    Public Shared Sub 类(O As Object, Optional 提示 As String = "")
        ' A hint of length 0 or 1 selects the caller-named form; anything longer is used as the
        ' prefix instead.
        If 提示.Length <= 1 Then
            Dim MB As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
            Dim clsName As String = MB.ReflectedType.Name
            System.Diagnostics.Trace.WriteLine("<" + clsName + ">" + MB.Name + "====" + JsonConvert.SerializeObject(O))
        Else
            System.Diagnostics.Trace.WriteLine(提示 + JsonConvert.SerializeObject(O))

        End If

    End Sub
    Public Shared Sub 类(O As Object, 类名 As Boolean)
        ' "1" and "0" are both one character long, so both branches take the caller-named form,
        ' which then names 类 in Tlog as the caller.
        If 类名 Then
            类(O, "1")
        Else
            类(O, "0")
        End If

    End Sub
    Public Shared Sub 类()
        Dim MB As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
        Dim clsName As String = MB.ReflectedType.Name
        System.Diagnostics.Trace.WriteLine("<" + clsName + ">" + MB.Name)

    End Sub
End Class
End Namespace
