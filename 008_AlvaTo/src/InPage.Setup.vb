' A WPF user control of template buttons that each produce a RalnoLio.Page layout and publish it
' through the ReAction event. A few buttons fill the page inline with fixed grid, font-size and
' sample-text values. Most send the button's Name to a GetStyle worker on the thread pool, whose
' reply comes back through post_ReGet. post_ReGet marshals that reply onto the UI thread, where
' FillP decrypts it, deserializes it and replaces the page. The newp field is shared by every
' handler, so inline handlers overwrite only some fields of whatever page is current, and SetNewp
' resets it to a blank page.
Imports System.Windows
Imports CyvoTo
Partial Public Class InPage
    Inherits System.Windows.Controls.UserControl

#Region "参数属性"
    Public Property Admin As Boolean = False
#End Region

#Region "声明"
    ''' <summary>
    ''' 模板选中
    ''' </summary>
    ''' <param name="Message">字符串</param>
    Public Event ReTemplate As ReTemplateEventHandler

    ''' <summary>
    ''' Raised with the finished page, both by the inline handlers and after a fetched template has
    ''' been loaded.
    ''' </summary>
    Public Event ReAction As ReActionEventHandler

    Public Event ReDelta As ReDeltaEventHandler
    Public Event ReMore As ReMoreEventHandler
#End Region
    Private GSty As New GetStyle
    Private newp As New RalnoLio.Page


    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub SetNewp()
        newp = New RalnoLio.Page
    End Sub
    ''' <summary>
    ''' The fetch runs on the thread pool so the click returns at once. GSty is replaced with a new
    ''' instance, wired to post_ReGet, on every call before it is handed to the worker.
    ''' </summary>
    Private Sub GetSty(ByVal typ As String, ByVal n As String, ByVal s As String)
        GSty = New GetStyle
        AddHandler GSty.ReSty, AddressOf post_ReGet
        GSty.Pid = s
        GSty.Typ = typ
        GSty.Name = n
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf GSty.getTe)
    End Sub


    Private Sub post_ReGet(ByVal str As String)
        Try
            ' Replies of 18 characters or fewer are shown to the user as a message, while longer
            ' ones are treated as template data; a 10-character reply therefore goes to MsgBox.
            If str.Length > 18 Then
                Dim d As New FillFAP(AddressOf FillP)
                ' Invoke blocks the pool thread until FillP has finished on the UI thread, because
                ' FillP touches UI-owned state and raises ReAction.
                Dispatcher.Invoke(d, str)
            Else
                MsgBox(str)
            End If
        Catch ex As Exception
            Tlog.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub FillP(ByVal str As String)
        Try
            Dim de As New CyvoTo.MyDes
            de.Decr(str)
            Dim js As String = de.Decr(str).Replace("file:///D:/VS2017/WPF/PrireZa/PrireZa/bin/Release/", "file:///" + AppDomain.CurrentDomain.BaseDirectory.Replace("\", "/"))
            Tlog.WriteLine(js)
            Dim s = Newtonsoft.Json.JsonConvert.DeserializeObject(Of RalnoLio.Spage)(js)
            newp = s.Page
            ' "载入" is appended only when the key list already has entries, so an empty list stays
            ' empty.
            If newp.ActiveKey.Count > 0 Then
                newp.ActiveKey.Add("载入")
            End If
            newp.Font = GetNewFont(s.Page.Font)
            ' Reached only on success; any decrypt, parse or font error goes to the catch, which
            ' shows a message and logs the error.
            RaiseEvent ReAction(newp)
        Catch ex As Exception
            MsgBox("当前模板出现未知错误，请软件公众号联系软件作者解决")
            Tlog.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Function GetNewFont(ByVal f As Windows.Media.FontFamily)
        Dim newf As New Windows.Media.FontFamily("Kaiti")
        Try
            Dim ff = Split(f.Source & "#", "#")
            Dim s = ff(0)
            s = s.Replace("file:///", "")
            If Not New CyvoTo.Ford().blnFileExist(s) Then
                Return newf
            Else
                Return f
            End If
        Catch ex As Exception
            Return newf
        End Try
    End Function

    Private Sub IButton_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Auto"
        newp.Paper = "A4"
        newp.Ftyp = "baxing"

        newp.Pfx = "纵向"
        newp.Tool = "硬笔"
        newp.Shuti = "楷书"
        newp.Shuxie = "横向书写"
        newp.XYN = New Size(11, 16)

        ' 11 columns by 16 rows gives 176 cells.
        newp.Snum = newp.XYN.Width * newp.XYN.Height
        newp.LTG = New Size(0, 0)
        newp.Csize = New Size(60, 60)
        newp.重复 = RalnoLio.模板.重复类型.不重复
        newp.Dige = "米字格"
        newp.Eli = "-1"
        newp.Sli = ""
        newp.KuangJu = New Thickness(8)
        newp.Fsize = 40
        newp.Ziyang = "实体字"
        newp.Content = "锄禾日当午汗滴禾下土谁知盘中餐粒粒皆辛苦"

        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' The control's Name is the template name sent to GetStyle, so renaming the button in markup
    ''' changes which template is requested.
    ''' </summary>
    Private Sub H_A4_H_R_X_F_S_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Cid)
    End Sub

    Private Sub Baxing_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Cid)
    End Sub

    Private Sub F14X6_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Cid)
    End Sub
    ''' <summary>
    ''' Keeps empty pieces: "a,,b" yields three entries, and an empty Key yields a single empty
    ''' string.
    ''' </summary>
    Private Function AcKey(ByVal Key As String) As List(Of String)
        Dim l As New List(Of String)
        Dim s = Split(Key, ",")
        For i = 0 To UBound(s)
            l.Add(s(i))
        Next
        Return l
    End Function

    Private Sub Lv7_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Cid)
    End Sub

    Private Sub LiTingYK_Click(sender As Object, e As RoutedEventArgs)
    End Sub

    Private Sub TXZYK_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Cid)
    End Sub

    Private Sub YJMRX_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Cid)
    End Sub

    ''' <summary>
    ''' Sets only the layout fields listed, so all other fields of newp keep whatever the previous
    ''' template left there.
    ''' </summary>
    Private Sub ShanLv7_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "ShanLv7"
        newp.Ftyp = "baxing"
        newp.Pfx = "横向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.XYN = New Size(800, 700)
        ' Snum is set directly to 72 rather than computed from XYN as in IButton_Click.
        newp.Snum = 72
        newp.LTG = New Size(21, 142)
        newp.Fsize = 40

        newp.Content = "蜀相   丞相祠堂何处寻锦官城外柏森森映阶碧草自春色隔叶黄鹂空好音  三顾频烦天下计两朝开济老臣心出师未捷身先死长使英雄泪满襟     杜甫作"
        RaiseEvent ReAction(newp)
    End Sub
    Private Sub Y60X11_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Cid)
    End Sub

    Private Sub Jueju7_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Cid)
    End Sub

    Private Sub Jueju7B_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Cid)
    End Sub

    Private Sub YP7JUE_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Cid)
    End Sub

    Private Sub Y5JUE_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Cid)
    End Sub

    ''' <summary>
    ''' Follows the same partial-overwrite pattern as ShanLv7_Click, with its own size, offset and
    ''' text.
    ''' </summary>
    Private Sub S7JUE_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "S7JUE"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.XYN = New Size(300, 300)
        newp.Snum = 72
        newp.LTG = New Size(146, 100)
        newp.Fsize = 40

        newp.Content = "李白乘舟将欲行忽闻岸上踏歌声桃花潭水深千尺不及汪伦送我情   赠汪伦  李白作"
        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Like S7JUE_Click, this handler overwrites only these fields and then raises ReAction with
    ''' the shared page.
    ''' </summary>
    Private Sub DL5JUE_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "DL5JUE"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.XYN = New Size(600, 430)
        newp.Snum = 72
        newp.LTG = New Size(100, 100)
        newp.Fsize = 40

        newp.Content = "竹里馆  独坐幽篁里弹琴复长啸深林人不知明月来相照  王维作"
        RaiseEvent ReAction(newp)
    End Sub

End Class
