' Turns clicks on the template buttons of this WPF view into background style requests, and hands
' the resulting page to listeners through the ReAction event. Each click handler passes the
' button's Name, the type "RE" and Cid to GetSty. GetSty starts a fresh GetStyle on the thread
' pool and subscribes post_ReGet to its ReSty result. post_ReGet treats long replies as page data
' and marshals them to FillP on the UI thread, and shows short replies as a message. FillP
' decrypts the reply, rebases file URLs onto the application folder, deserializes it and raises
' ReAction.
Imports System.Threading
Imports System.Windows

Public Class Index
    ''' <summary>
    ''' Raised only from FillP, so subscribers run on the dispatcher thread and may touch UI
    ''' elements directly.
    ''' </summary>
    Event ReAction(ByVal P As RalnoLio.Page)
    ''' <summary>
    ''' Each click gets a new GetStyle instance, wired to post_ReGet, so a later click cannot
    ''' overwrite the Pid, Typ and Name that an earlier request is still reading or saving under.
    ''' </summary>
    Dim GSty As New GetStyle
    ''' <summary>
    ''' The parameter order differs from the property order: a becomes Typ, n becomes Name and s
    ''' becomes Pid. Callers here pass ("RE", button name, Cid).
    ''' </summary>
    Private Sub GetSty(ByVal a As String, ByVal n As String, ByVal s As String)
        GSty = New GetStyle
        ' The handler is attached before the work item is queued, so a reply from getTe cannot be
        ' raised before post_ReGet is listening.
        AddHandler GSty.ReSty, AddressOf post_ReGet
        GSty.Pid = s
        GSty.Typ = a
        GSty.Name = n
        ' getTe runs on a pool thread, so the click returns at once and the reply comes back only
        ' through ReSty. GSty is read when this line runs, so the queued call stays bound to this
        ' instance even if a later click reassigns the field.
        ThreadPool.QueueUserWorkItem(AddressOf GSty.getTe)
    End Sub
    ''' <summary>
    ''' May run off the UI thread, because ReSty is raised by the GetStyle that is working on the
    ''' pool thread. That is why page data is passed through Dispatcher rather than handled here.
    ''' </summary>
    Private Sub post_ReGet(ByVal str As String)
        Try
            ' The length is the only test that tells data from status. Strings of 19 or more
            ' characters go to FillP, and anything of 18 or fewer is shown to the user as is. A
            ' null str throws here and is caught by the log below.
            If str.Length > 18 Then
                Dim dhi As New FillFAP(AddressOf FillP)
                ' Invoke is synchronous: the pool thread waits until FillP has finished on the
                ' dispatcher thread, including any ReAction handlers.
                Me.Dispatcher.Invoke(dhi, str)
            Else
                MsgBox(str)
            End If
        Catch ex As Exception
            ' Exceptions from Dispatcher.Invoke or MsgBox end up here and are only written to the
            ' log, so the user sees nothing.
            CyvoTo.Tlog.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Gives Dispatcher.Invoke a concrete delegate type whose single string argument matches FillP.
    ''' </summary>
    Public Delegate Sub FillFAP(ByVal s As String)
    Private Sub FillP(ByVal str As String)
        Try
            Dim PageJson As RalnoLio.Spage = Newtonsoft.Json.JsonConvert.DeserializeObject(Of RalnoLio.Spage)(New CyvoTo.MyDes().Decr(str).Replace("file:///D:/VS2017/WPF/PrireZa/PrireZa/bin/Release/", "file:///" & AppDomain.CurrentDomain.BaseDirectory.Replace("\", "/")))
            ' Because RaiseEvent sits inside the Try, an exception thrown by any ReAction
            ' subscriber is also reported with the message box below.
            RaiseEvent ReAction(PageJson.Page)
        Catch ex As Exception
            ' Decryption, JSON, null-Page and subscriber failures all end here and show the same
            ' fixed message, without logging the exception.
            MsgBox("当前模板出现未知错误，请软件公众号联系软件作者解决")
        End Try
    End Sub

    Private Sub IButton_Click(sender As Object, e As RoutedEventArgs)
        ' The button's Name, not the handler's name, selects the template, so renaming a button in
        ' XAML changes what is requested.
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub H_A4_H_R_X_F_S_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Baxing_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub F14X6_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    ''' <summary>
    ''' Splits on every comma and keeps empty pieces. For example, "a,,b" gives three items: "a", ""
    ''' and "b". Spaces around items are not trimmed.
    ''' </summary>
    Private Function AcKey(ByVal Key As String) As List(Of String)
        Dim Rd As New List(Of String)
        Dim vk As Array = Split(Key, ",")
        ' UBound gives the last index, so the loop visits every piece from 0 to Length - 1.
        For i = 0 To UBound(vk)
            Rd.Add(vk(i))
        Next
        Return Rd
    End Function

    Private Sub Lv7_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub LiTingYK_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub TXZYK_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub YJMRX_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub ShanLv7_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Y60X11_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Jueju7_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Jueju7B_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub YP7JUE_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Y5JUE_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub S7JUE_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub DL5JUE_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub BP7JUE_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Bajiao84_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub ZGJ9X9_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub JueMi5_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub JueMi5M_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub F10X19_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub LiuB7X6_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub TuoY13X10_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Kong2_10X11_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Kong2_8X14_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub HuaBan6X7_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub BaBian10X11_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Nan12_10X10_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Shan10X7_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub PiLun11X11_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Dunbi5X11_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Fang10X6_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub A3_4_20X15_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Shuang0_4X12_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Shuang_5X12_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Lv5_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Zajiao9X12_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Fxian7X10_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub F10X10_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Wen3X10_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Dun5X10_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub A3_12X17_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Jueju5B_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub ShuangLian3X14x2_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub ZhuanWen_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Fang8X14_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Chan8X8_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub
    Private Sub Fang8X12_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub MeiLan_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub A3_18X12_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub A4_1_4X4X5_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    ''' <summary>
    ''' Like every other handler here, this one depends only on sender, so several buttons can share
    ''' it if they are all of type MoluControls.IButton. The CType cast throws for any other sender
    ''' type.
    ''' </summary>
    Private Sub IButton_Click_1(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub A_A4XR_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub A_A4MM_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub A_A4FS_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub A_A3MT_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub DanziMiao_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub BhDanShiMore_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub BhDanKongMore_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub BhDanShiOne_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub BhDanKongOne_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub BhDuoKongBai_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub BhDuoShiBai_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    ''' <summary>
    ''' Every click starts a new request. If clicks come quickly, several replies can arrive in any
    ''' order, and each one raises ReAction separately.
    ''' </summary>
    Private Sub BhDuoKong_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, MoluControls.IButton).Name, Cid)
    End Sub

    Private Sub Index_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        AddHandler GSty.ReSty, AddressOf post_ReGet
    End Sub
End Class
