' Builds and edits a copybook sheet from one template object, Com.NewP, which every handler reads
' and writes. A template is chosen in the Index gallery or read from an .ezt JSON file, copied
' into a Template.MainPanel, and added to the Page control by Index_ReAction. Menu choices,
' sliders and helper windows then write one setting back into Com.NewP and ask Page to rebuild
' that part. Most actions refuse to run while Index is still visible, because Com.NewP is not
' loaded until a template is picked. Slow rebuilds are queued on a pool thread that posts back to
' the UI dispatcher at SystemIdle priority, so the clicked control returns first.
Imports RalnoLio
Imports Newtonsoft.Json
Imports CyvoTo
Imports System.IO
Imports FenmetraControls
Imports System.Threading
Imports System.Windows

Public Class MainWindow
    Inherits WindowBase
    ''' <summary>
    ''' The helper windows are created once and kept for the window's lifetime. Their events are
    ''' hooked in MainWindow_Loaded, so they are shown and hidden rather than recreated.
    ''' </summary>
    Private txtWin As New Editor
    Private Bgwin As New BgPic
    Private Pwin As New Print
    Private Fwin As New FontsLib
    Private Awin As New Align
    Private Sig As New sign
    ''' <summary>
    ''' RwIni reads the ini file at Com.IniPath and reports values through its ReIni event rather
    ''' than a return value.
    ''' </summary>
    Private RwIni As New Profile(Com.IniPath)


    Private Sub CallBack()
    End Sub

    ''' <summary>
    ''' A template chosen in the gallery becomes the sheet, as an opened file does.
    ''' </summary>
    Private Sub Gallery_ReAction(P As RalnoLio.Page)
        ' Index_ReAction reads everything from Com.NewP, so the template must be stored there
        ' before the call. The string argument is not examined.
        Com.NewP = P
        Index_ReAction("New")
    End Sub

    Private Sub NewPage_Click(sender As Object, e As RoutedEventArgs)
        ' Showing Index returns to the template gallery. While it is visible, ReSelect,
        ' Save_Click, Print_Click, Font_Set_Click and Align_Set_Click refuse to act.
        Index.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' Copies every stored setting of Com.NewP into a new MainPanel and renders it with ModiAll and
    ''' ModiBg. The panel is added to Page as page 1, and the page count, alignment defaults and
    ''' left-menu selections are then synced to the same template.
    ''' </summary>
    Private Sub Index_ReAction(A As String)
        Try


            ' Snum is used as the divisor for the page count in PageNum and in the navigation
            ' buttons. A template with zero or negative Snum is therefore rejected before the
            ' gallery is hidden.
            If (Com.NewP.Snum <= 0) Then
            MsgBox("当前模板出现未知错误，请联系软件作者解决")
                Exit Sub
            End If
            Index.Visibility = Visibility.Hidden

            Dim p As New Template.MainPanel
            p.Sty = Com.NewP.Style
            p.Page = com.NewP.Paper
        p.Fx = com.NewP.Pfx
        p.XYnum = com.NewP.XYN
        p.底格 = com.NewP.Dige
            p.表格偏移 = Com.NewP.LTG
        p.书写 = com.NewP.Shuxie
            p.字体 = Com.NewP.Font
            ' These two values are fixed for every template rather than read from Com.NewP.
            p.可调 = "-1"
            p.Pdpi = 200

            p.Weiyi = com.NewP.Padding
            ' The panel never receives an empty string. Com.NewP.Content itself stays empty, so
            ' PageNum still counts zero characters.
            p.内容 = IIf(Com.NewP.Content = "", " ", Com.NewP.Content)
        ' Enum.Parse throws if Ziyang names no member of 实心字样. The Catch below then reports the
        ' template as broken.
        p.字样 = [Enum].Parse(GetType(RalnoLio.模板.实心字样), Com.NewP.Ziyang)
            p.字号 = Com.NewP.Fsize
        p.单元尺寸 = Com.NewP.Csize
        ' An empty Type falls back to "Auto" for the panel only. Page.Ptyp below receives the raw,
        ' possibly empty, value.
        p.Ptype = IIf(Com.NewP.Type = "", "Auto", Com.NewP.Type)
        p.Bli = Com.NewP.Pic
            ' The background window gets the same list, so its editor starts from the template's
            ' pictures.
            Bgwin.BgLi = Com.NewP.Pic
            ' The current-page display resets to 1 because the new panel is added as page 1.
            NowP.Text = "1"
        p.ModiAll()
        p.ModiBg()
        Page.Tool = Com.NewP.Tool
            Page.page = Com.NewP.Paper
            Page.Ptyp = Com.NewP.Type
            Page.Fx = Com.NewP.Pfx
            Page.Shuxie = Com.NewP.Shuxie
            Page.Dige = Com.NewP.Dige
            Page.AddGP(p, 1)
            ' PageNum must follow AddGP, so the page count reflects the content just loaded.
            PageNum()
            Awin.DFXY_GRID = Com.NewP.LTG
            Awin.DFXY_TXT = New Point(Com.NewP.padding.Left, Com.NewP.padding.Top)
            Setting()
        Catch ex As Exception
            MsgBox(ex.ToString)
            MsgBox("当前模板出现未知错误，并且程序暂时无法进行自动修复，请访问download-site.example并下载最新软件进行覆盖。")
        End Try
    End Sub
    ''' <summary>
    ''' Pushes the stored choices into the seven left-menu controls. Each assignment to Sli is
    ''' bracketed by EnableType.Setting before and EnableType.UnLock after. ReSelect also calls this
    ''' method to restore the displayed choices after refusing a change.
    ''' </summary>
    Private Sub Setting()
        Page_Set.Enable = EnableType.Setting
        Page_Set.Sli = Com.NewP.Paper
        Page_Set.Enable = EnableType.UnLock

        Fx_Set.Enable = EnableType.Setting
        Fx_Set.Sli = Com.NewP.Pfx
        Fx_Set.Enable = EnableType.UnLock

        Tool_Set.Enable = EnableType.Setting
        Tool_Set.Sli = Com.NewP.tool
        Tool_Set.Enable = EnableType.UnLock
        Shuti_Set.Enable = EnableType.Setting
        Shuti_Set.Sli = Com.NewP.shuti
        Shuti_Set.Enable = EnableType.UnLock
        Dige_Set.Enable = EnableType.Setting
        Dige_Set.Sli = Com.NewP.dige
        Dige_Set.Enable = EnableType.UnLock
        Shuxie_set.Enable = EnableType.Setting
        Shuxie_set.Sli = Com.NewP.shuxie
        Shuxie_set.Enable = EnableType.UnLock
        Ziyang_set.Enable = EnableType.Setting
        Ziyang_set.Sli = Com.NewP.ziyang
        Ziyang_set.Enable = EnableType.UnLock
    End Sub
    ''' <summary>
    ''' Returns the top-left corner of a button in the coordinates of its containing window. O must
    ''' be a FenmetraControls.FButton, or DirectCast throws InvalidCastException.
    ''' </summary>
    Private Function GetPoint(O As Object) As Point
        'Get the Windows handle of the current form
        Dim l_Window As Window = Window.GetWindow(Me)

      'Translate the coordinates of the TextBox on the Form into coordinates 
      'of the Window
      Dim l_Point  = DirectCast(O, FenmetraControls.FButton).TransformToAncestor(l_Window).Transform(New Point(0, 0))
  
    'Return the translated point
        Return l_Point
    End Function

    ''' <summary>
    ''' The exception is swallowed. If a child of LeftMenu is not a MenuLi, the loop stops there and
    ''' the children after it keep their state.
    ''' </summary>
    Private Sub EnableLeft()
        Try


            For Each a As MenuLi In Me.LeftMenu.Children
                a.Enable = EnableType.Enable
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Handles one left-menu choice s. After two guards, it stores s in the matching field of
    ''' Com.NewP and queues the matching Set method, or it opens one of the editor windows. A string
    ''' that matches no case passes through with no effect.
    ''' </summary>
    Private Sub ReSelect(s As String)
        If Index.Visibility = Visibility.Visible Then
            FenmetraControls.MessageBoxY.Warning("请先选择模板，然后进行设置", 200, Nothing)
            Exit Sub
        End If
        ' ActiveKey lists the options a fixed template allows, and an empty list allows
        ' everything. Find returns Nothing for a missing string, which equals "" in a VB
        ' comparison. Example: with ActiveKey = {"A4"} and s = "楷书", the change is refused and
        ' Setting restores the menus.
        If Com.NewP.ActiveKey.Count > 0 AndAlso Com.NewP.ActiveKey.Find(Function(x) x = s) = "" Then
            MsgBox("当前为固定模板，不允许更改此选项")
            Setting()
            Exit Sub
        End If
        Select Case (s)
            ' "Enable" is accepted and changes nothing.
            Case "Enable"
            Case "A3", "A4"
                Com.NewP.Paper = s
                ' Com.NewP is updated at once, but the rebuild is posted from a pool thread back
                ' to the UI dispatcher at SystemIdle. It therefore runs after pending input and
                ' rendering.
                ThreadPool.QueueUserWorkItem(
                Sub(O)
                    Application.Current.Dispatcher.BeginInvoke(
                    System.Windows.Threading.DispatcherPriority.SystemIdle,
                    New Action(Sub() SetPage()))
                End Sub)
            ' Both orientation cases use SetPage, the same rebuild as a paper-size change.
            Case "横向"
                Com.NewP.Pfx = s
                ThreadPool.QueueUserWorkItem(
            Sub(O)
                    Application.Current.Dispatcher.BeginInvoke(
                System.Windows.Threading.DispatcherPriority.SystemIdle,
                New Action(Sub() SetPage()))
                End Sub)
            Case "纵向"
                Com.NewP.Pfx = s
                ThreadPool.QueueUserWorkItem(
                Sub(O)
                    Application.Current.Dispatcher.BeginInvoke(
                System.Windows.Threading.DispatcherPriority.SystemIdle,
                New Action(Sub() SetPage()))
                End Sub)
            ' SetTool also copies the grid count and cell size back into Com.NewP.
            Case "硬笔", "软笔", "毛笔"
                Com.NewP.Tool = s
                ThreadPool.QueueUserWorkItem(
                Sub(O)
                    Application.Current.Dispatcher.BeginInvoke(
                System.Windows.Threading.DispatcherPriority.SystemIdle,
                New Action(Sub() SetTool()))
                End Sub)
            ' A script change only reloads the font. SetFont does not recompute the page count.
            Case "楷书", "行书", "行楷书", "隶书", "瘦金"
                Com.NewP.Shuti = s
                ThreadPool.QueueUserWorkItem(
                Sub(O)
                    Application.Current.Dispatcher.BeginInvoke(
                System.Windows.Threading.DispatcherPriority.SystemIdle,
                New Action(Sub() SetFont()))
                End Sub)
        Case "回字格", "米字格", "田字格", "方格", "线格"
                Com.NewP.Dige = s
                ThreadPool.QueueUserWorkItem(
                Sub(O)
                    Application.Current.Dispatcher.BeginInvoke(
                System.Windows.Threading.DispatcherPriority.SystemIdle,
                New Action(Sub() SetDige()))
                End Sub)
        Case "横向书写", "纵向书写"
                Com.NewP.Shuxie = s
                ThreadPool.QueueUserWorkItem(
                Sub(O)
                    Application.Current.Dispatcher.BeginInvoke(
                System.Windows.Threading.DispatcherPriority.SystemIdle,
                New Action(Sub() SetShuxie()))
                End Sub)
        Case "实心字", "空心字"
                Com.NewP.Ziyang = s
                ThreadPool.QueueUserWorkItem(
                Sub(O)
                    Application.Current.Dispatcher.BeginInvoke(
                System.Windows.Threading.DispatcherPriority.SystemIdle,
                New Action(Sub() SetZiyang()))
                End Sub)
            Case "弹出文字编辑窗口"
                ' The editor is loaded with the stored content each time it opens and is shown
                ' modeless, while the background and footnote windows are modal. The edited text
                ' comes back through ReCon to Win_ReCon.
                txtwin.txtCon.Text = Com.NewP.Content
                txtwin.Show()
            Case "弹出背景编辑窗口"
                Bgwin.ShowDialog()
            Case "弹出注脚设置窗口"
                Sig.ShowDialog()
        End Select
    End Sub

    ''' <summary>
    ''' PageNum runs first, so the page count and Page.Content come from Com.NewP.Content, not from
    ''' s. Page.Content is then replaced with s before ModiCon. Any exception is swallowed.
    ''' </summary>
    Private Sub Win_ReCon(s As String)
        Try
            PageNum()
            Page.Content = s
            Page.ModiCon()
       
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Computes the number of pages as the ceiling of characters divided by Snum. Example: 250
    ''' characters with Snum 100 gives d = 2.5, Int 2, plus 1 for the fraction, so 3; 200 characters
    ''' gives exactly 2; empty content gives 0. The result goes to Com.Pnum, Page and Pcount.
    ''' </summary>
    Private Sub PageNum()
        page.Content = Com.NewP.Content
        Dim d As Double = Len(Com.NewP.Content) / Com.NewP.Snum
        
        Com.Pnum = Int(d) + IIf(((d - Int(d)) > 0), 1, 0)

        Page.ModiPcount(Com.Pnum)
        Pcount.Text = Com.Pnum
    End Sub
    ''' <summary>
    ''' Shows the loading overlay with its message, then calls DoEvents before the caller's rebuild
    ''' continues. The overlay is not hidden here.
    ''' </summary>
    Private Sub Doevent()
        Dim d As New RalnoLio.DoEvents
        PageLi_ReAction("ShowLoading", "页面生成中，请稍后……")
        d.DoEvents
    End Sub
    ''' <summary>
    ''' Paper, orientation and tool are all set on Page before ModiPageSize runs. PageNum then
    ''' recounts.
    ''' </summary>
    Private Sub SetPage()
        Doevent()

        Page.page = Com.NewP.Paper
        Page.Fx = Com.NewP.Pfx
        Page.Tool = Com.NewP.Tool
        Page.ModiPageSize
        PageNum()
    End Sub

    ''' <summary>
    ''' XYNUM and Csize are read from Page into Com.NewP right after the tool is set and before
    ''' ModiTool. A later save therefore stores them with the new tool.
    ''' </summary>
    Private Sub SetTool()
        Page.Tool = Com.NewP.Tool
        Com.NewP.XYN = Page.XYNUM
        Com.NewP.Csize = Page.Csize
        Page.ModiTool
        PageNum()
       
    End Sub

    ''' <summary>
    ''' Page receives both the tool and the script before GetFont and ModiFont run.
    ''' </summary>
    Private Sub SetFont()
        Page.Tool = Com.NewP.Tool
        Page.Shuti = Com.NewP.Shuti

        Page.GetFont()
        Page.ModiFont
    End Sub

    Private Sub SetDige()
        Page.Dige = Com.NewP.Dige


        Page.ModiDige
        PageNum()
    End Sub
    Private Sub SetShuxie()
         Page.Shuxie = Com.NewP.Shuxie


        Page.ModiShuxie
    End Sub
    Private Sub SetZiyang()
        Page.Ziyang = Com.NewP.Ziyang
        Page.ModiZiyang
    End Sub
    ''' <summary>
    ''' The loading overlay is toggled through Dispatcher.Invoke, so this can be called from a
    ''' non-UI thread. Invoke blocks the caller until WaitShow finishes. The other two actions open
    ''' modal dialogs.
    ''' </summary>
    Private Sub PageLi_ReAction(Act As String, Msg As String)
        Select Case Act
            Case "ShowLoading"
                Dim l As New WatitHandler(AddressOf WaitShow)

                Me.Dispatcher.Invoke(l, New Object() {True,Msg})
            Case "HideLoading"
              Dim l As New WatitHandler(AddressOf WaitShow)
                Me.Dispatcher.Invoke(l, New Object() {false,Msg})
            Case "ShowWx"
                Dim Desinfo As New Weixin
                Desinfo.ShowDialog
            Case "ShowDo"
                Dim Desinfo As New Donate
                Desinfo.ShowDialog
        End Select
    End Sub
    Public Delegate Sub WatitHandler(s As Boolean, m As String)
    Public Delegate Sub StrHandler(s As CyvoTo.User)
    ''' <summary>
    ''' The message text is updated on every call. Visibility changes only when it differs from the
    ''' requested state.
    ''' </summary>
    Private Sub WaitShow(s As Boolean, m As String)
        Wait.Text = m
        If Not s Then
            If wait.Visibility = Visibility.Visible Then
            wait.Visibility = Visibility.Hidden
                End If
        Else
            If wait.Visibility = Visibility.Hidden Then
            wait.Visibility = Visibility.Visible
            End If
            End If
    End Sub
    ''' <summary>
    ''' CInt rounds half to even, so 2.5 is stored as "2" and 3.5 as "4". The rebuild is deferred
    ''' the same way as menu changes and reads the slider value again when it runs.
    ''' </summary>
    Private Sub Slider_ValueChanged(sender As System.Object, e As System.Windows.RoutedPropertyChangedEventArgs(Of System.Double))
        DOPC.Tag = CInt(DOPC.Value).ToString
        ThreadPool.QueueUserWorkItem(
                Sub(O)
                    Application.Current.Dispatcher.BeginInvoke(
                            System.Windows.Threading.DispatcherPriority.SystemIdle,
                            New Action(Sub() SetDigeOp()))
                End Sub)
    End Sub

    Private Sub SetDigeOp()
        Page.ModiPageDop(CInt(DOPC.Value))
    End Sub

    ''' <summary>
    ''' Works the same way as the other slider, but for the ModiPageWOP value.
    ''' </summary>
    Private Sub WOPC_ValueChanged(sender As Object, e As System.Windows.RoutedPropertyChangedEventArgs(Of System.Double))
    WOPC.Tag = CInt(WOPC.Value).ToString
        ThreadPool.QueueUserWorkItem(
                Sub(O)
                    Application.Current.Dispatcher.BeginInvoke(
                            System.Windows.Threading.DispatcherPriority.SystemIdle,
                            New Action(Sub() SetWenziOp()))
                End Sub)
    End Sub

    Private Sub SetWenziop()
        Page.ModiPageWOP(CInt(WOPC.Value))
    End Sub

    Private Sub MenuLi_Loaded(sender As Object, e As System.Windows.RoutedEventArgs)
    End Sub

     
    Private Sub Index_Loaded(sender As Object, e As System.Windows.RoutedEventArgs)
    End Sub

    ''' <summary>
    ''' End stops the whole process, including open helper windows and any running worker threads.
    ''' </summary>
    Private Sub MainWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        End

    End Sub

    ''' <summary>
    ''' The handlers must be attached before the helper windows raise events, and before SOpen may
    ''' build a page. After that come the version check on its own thread, the ini read, the user
    ''' fetch on the pool, the file-type registration and the start file.
    ''' </summary>
    Private Sub MainWindow_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        AddHandler txtWin.ReCon, AddressOf Win_ReCon
        AddHandler Bgwin.ReBG,AddressOf Bgwin_ReBG
        AddHandler Fwin.ReFont,AddressOf Fwin_ReFont
        AddHandler Fwin.ReFsize,AddressOf Fwin_ReFsize
        AddHandler Awin.MoveVal,AddressOf Awin_MoveVal
        AddHandler Pwin.ReAct,AddressOf Pwin_ReAct
        AddHandler RwIni.ReIni,AddressOf RwIni_ReIni
        AddHandler Sig.ReFoot,AddressOf Sig_ReFoot
        NowVer.Text = "版本：" & Com.PubVer
        VersIon()
        Getini()
        GetUid()
        RegEzt()
        SOpen()
        

    End Sub
    ''' <summary>
    ''' Returns the seconds between the epoch, converted to local time, and now plus t days,
    ''' truncated. Example: t = 1 gives the timestamp for this moment tomorrow.
    ''' </summary>
    Private Function Unix(t As Integer) As Long
        Dim dtStart As DateTime = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1))
        Dim TimeStamp As Long = Int((Now.AddDays(t) - dtStart).TotalSeconds)

        Return TimeStamp
    End Function
    Private Function NewDate(timestamp As Integer) As DateTime
        Dim dt As DateTime = New DateTime(1970, 1, 1, 0, 0, 0)
        Dim lTime As Long = CType((dt.Ticks / 10000 + timestamp), Long)
        Dim newDt As DateTime = New DateTime(lTime)

        Return newDt
    End Function
    ''' <summary>
    ''' Registers the extension only when it is not already registered. The program path is the base
    ''' directory plus FriendlyName, and the icon is Ezt.ico in the same folder. A failure is shown
    ''' and startup continues.
    ''' </summary>
    Private Sub RegEzt()
        Try


            If Not FileTypeRegister.FileTypeRegistered(".ezt") Then
                Dim info As New FileTypeRegInfo(".ezt")
                info.Description = "字帖文件"
                info.ExePath = AppDomain.CurrentDomain.BaseDirectory + AppDomain.CurrentDomain.FriendlyName
                info.ExtendName = ".ezt"
                info.IconPath = AppDomain.CurrentDomain.BaseDirectory + "Ezt.ico"
                FileTypeRegister.RegisterFileType(info)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds the association under HKEY_CLASSES_ROOT. The extension key is deleted and recreated
    ''' with the default value "Exec", and a top-level Exec key is recreated with
    ''' shell\open\command. There is no Try, so registry errors such as missing write access
    ''' propagate to the caller.
    ''' </summary>
    Private Sub SaveREG(_FilePathString As String, p_FileTypeName As String)
        Dim ClassesRoot As Microsoft.Win32.RegistryKey
        ClassesRoot = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("", True)
        '查看是否存在
        If Not ClassesRoot.OpenSubKey(p_FileTypeName, True) Is Nothing Then
            '删掉这个注册表项
            ClassesRoot.DeleteSubKey(p_FileTypeName, True)
        End If
        '创建一个注册表项
        ClassesRoot.CreateSubKey(p_FileTypeName)
        '打开刚建的注册表项对象
        Dim NewCreateRegistryKey As Microsoft.Win32.RegistryKey
        NewCreateRegistryKey = ClassesRoot.OpenSubKey(p_FileTypeName, True)
        ' The default value "Exec" links the extension to the Exec key built below.
        NewCreateRegistryKey.SetValue("", "Exec")
        '查看默认打开应用程序是否已经建立
        If Not ClassesRoot.OpenSubKey("Exec", True) Is Nothing Then
            '删除这个注册表项
            ClassesRoot.DeleteSubKeyTree("Exec")
        End If
        ClassesRoot.CreateSubKey("Exec")
        '建立default Program注册表项
        Dim Exec As Microsoft.Win32.RegistryKey
        Exec = ClassesRoot.OpenSubKey("Exec", True)
        Exec.CreateSubKey("shell")
        Dim shell As Microsoft.Win32.RegistryKey
        shell = Exec.OpenSubKey("shell", True)
        shell.CreateSubKey("open")
        '建立指令
        Dim Open As Microsoft.Win32.RegistryKey
        Open = shell.OpenSubKey("open", True)
        Open.CreateSubKey("command")
        '建立实体应用程序路径
        Dim Command As Microsoft.Win32.RegistryKey
        Command = Open.OpenSubKey("command", True)
        ' The command value is the quoted exe path followed by "%1", for example
        ' "C:\app\PrireZa.exe" "%1", so the shell passes the opened file as the first argument.
        Dim _Value = """" & _FilePathString & """ ""%1"""
        Command.SetValue("", _Value)

    End Sub

    ''' <summary>
    ''' n is passed unchanged to Page. For printing, the orientation argument is 0 for "纵向" and 1
    ''' for any other value.
    ''' </summary>
    Private Sub Pwin_ReAct(a As String, n As Integer)
        Select Case a
            Case "save"
                Page.SavePANEL(n)
            Case "Print"
                Page.PrintPanel(n, IIf(Com.NewP.Pfx = "纵向", 0, 1))
        End Select
    End Sub

    ''' <summary>
    ''' Requests key ShowMSG in section Base. The answer arrives through ReIni, where RwIni_ReIni
    ''' expects it as "Base_ShowMSG".
    ''' </summary>
    Private Sub getIni()
        trace.WriteLine(now)
        RwIni.isection = "Base"
        RwIni.iKey = "ShowMSG"

        RwIni.ReadIni()
    End Sub
    Private Sub RwIni_ReIni(A As String, S As String)
        Trace.WriteLine(S)
        Select Case A
            Case "Base_ShowMSG"
                Select Case S
                    Case "True"
                    Case Else
                        Dim w As New CopyRight
                        w.ShowDialog
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Posts Action=Version and Over=Com.Myver to Com.Server on a separate thread, so the window
    ''' does not wait. The reply is handled in post_ReGet.
    ''' </summary>
    Private Sub VerSion()
        Dim mylist As New List(Of KeyValuePair(Of String, String))
        mylist.Add(New KeyValuePair(Of String, String)("Action", "Version"))
        mylist.Add(New KeyValuePair(Of String, String)("Over", com.Myver))
        Dim post As New HttpPost(Com.Server, mylist)
        AddHandler post.ReGet, AddressOf post_ReGet

        Dim thread As ThreadStart = New ThreadStart(AddressOf post.Send)
        Dim postThread As Thread = New Thread(thread)
        postThread.Start()

    End Sub

    ''' <summary>
    ''' The reply must parse as an integer, or CInt throws and the reply is ignored. Example: a
    ''' server reply of "12" with Com.Myver 11 starts Com.Upexe from the program folder and ends
    ''' this process. A reply of "11" only writes the log line.
    ''' </summary>
    Private Sub post_ReGet(s As String)
        Try
            Dim T As Integer = CInt(s)
            PubSub.Wlog("MainWindow" & vbTab & T & Com.Myver)

            If (T > Com.Myver) Then
                PubSub.Wlog("ServerHigh")

                Process.Start(AppDomain.CurrentDomain.BaseDirectory & Com.Upexe)
                End
            Else
                PubSub.Wlog("ServerLow")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The fetch runs on a pool thread. A_ReUid marshals the result to SetUid on the UI thread with
    ''' Dispatcher.Invoke. This runs at startup, whenever the print window opens, and when the
    ''' Weixin window reports "WxClose".
    ''' </summary>
    Private Sub GetUid()
        Dim IF_API As New Api
        IF_API.Cid = Com.Cid
        AddHandler IF_API.ReUid, AddressOf A_ReUid


        ThreadPool.QueueUserWorkItem(AddressOf IF_API.GetUid)

    End Sub
    Private Sub A_ReUid(s As CyvoTo.User)
        Dim l As New StrHandler(AddressOf SetUid)
        Me.Dispatcher.Invoke(l, New Object() {s})

    End Sub
    ''' <summary>
    ''' Com.uInfo is replaced before the reads below. If s is Nothing, the WeixinId access throws
    ''' and is swallowed after Com.uInfo has already been set.
    ''' </summary>
    Private Sub SetUid(s As CyvoTo.User)
        Try


            Com.uInfo = s
            trace.WriteLine("uInfo.WeixinId=" & Com.uInfo.WeixinId)
            MyBase.UserID = Com.uInfo.SoftID
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The list is stored in both Page and Com.NewP, so a save keeps it. ModiBG is posted at
    ''' SystemIdle on this window's own dispatcher.
    ''' </summary>
    Private Sub Bgwin_ReBG(bl As List(Of RalnoLio.Bgpic))
        Page.Bli = bl
        Com.NewP.Pic = bl
        Me.Dispatcher.BeginInvoke(
            System.Windows.Threading.DispatcherPriority.SystemIdle,
             New Action(Sub() Page.ModiBG()))
    End Sub

    ''' <summary>
    ''' "TXT" moves the text by setting only the left and top of the padding, and "GRID" moves the
    ''' grid origin. Each value is written to both Com.NewP and Page before the deferred rebuild.
    ''' Any other t is ignored.
    ''' </summary>
    Private Sub Awin_MoveVal(t As String, xy As Point)
        Select Case t
            Case "TXT"
                Com.NewP.Padding = New Thickness(xy.X, xy.Y, 0, 0)

                Page.Weiyi = New Thickness(xy.X, xy.Y, 0, 0)
                ThreadPool.QueueUserWorkItem(
                Sub(O)
                    Application.Current.Dispatcher.BeginInvoke(
                            System.Windows.Threading.DispatcherPriority.SystemIdle,
                            New Action(Sub() SetWeiyi()))
                End Sub)
        Case "GRID"
            Com.NewP.LTG = New Point(xy.X, xy.Y)
            Page.LTG = New Point(xy.X, xy.Y)
            ThreadPool.QueueUserWorkItem(
                Sub(O)
                    Application.Current.Dispatcher.BeginInvoke(
                            System.Windows.Threading.DispatcherPriority.SystemIdle,
                            New Action(Sub() SetLTG()))
                End Sub)
        End Select

    End Sub

    Private Sub SetWeiyi()

       
                Page.ModiWeiyi
            
    End Sub

     
    Private Sub SetLTG()
        Page.ModiLTG
       
    End Sub

    ''' <summary>
    ''' Writes Com.NewP as JSON to the chosen path with SaveJsonDEs, and Open_Click reads it back
    ''' with ReadJsonD. ShowDialog returns a nullable Boolean, so Cancel or Nothing skips the save.
    ''' </summary>
    Private Sub Save_Click(sender As Object, e As RoutedEventArgs)
        If Index.Visibility = Visibility.Visible Then
            FenmetraControls.MessageBoxY.Warning("请先选择模板，然后进行保存", 600, Nothing)
    Exit Sub
End If
        Dim sf As New Microsoft.Win32.SaveFileDialog
        sf.filter = "易字帖文件(*.Ezt)|*.ezt"
        sf.AddExtension = True
        sf.RestoreDirectory = True
        If (sf.ShowDialog) Then

            Dim path = sf.FileName
            Dim j As New MyJson
            j.Obj = Com.NewP
            j.Path = path
            j.SaveJsonDEs
        End If
    End Sub

    ''' <summary>
    ''' Com.StarPath holds a file given at start. When it is set, the file is deserialized into
    ''' Com.NewP and built like a gallery choice. Errors are shown in a message box.
    ''' </summary>
    Private Sub SOpen()

        Try
            If (com.StarPath <> "") Then
                Dim j As New MyJson
                j.Obj = Com.NewP
                j.Path = Com.StarPath
                Com.NewP = JsonConvert.DeserializeObject(Of RalnoLio.Page)(j.ReadJsonD)
                Index_ReAction("Open")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other commands, this works while Index is visible, and a successful open hides
    ''' Index. A read or parse error leaves the current sheet as it was.
    ''' </summary>
    Private Sub Open_Click(sender As Object, e As RoutedEventArgs)
        Dim sf As New Microsoft.Win32.OpenFileDialog
        sf.filter = "易字帖文件(*.Ezt)|*.ezt"

        If (sf.ShowDialog) Then

            Dim path = sf.FileName
            
            Dim j As New MyJson
            j.Obj = Com.NewP
            j.Path = path
            Try
                Com.NewP = JsonConvert.DeserializeObject(Of RalnoLio.Page)(j.ReadJsonD)
                Index_ReAction("Open")
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If
    End Sub

    Private Sub Print_Click(sender As Object, e As RoutedEventArgs)
        If Index.Visibility = Visibility.Hidden Then
            Pwin.Show
            GetUid()
        Else
            FenmetraControls.MessageBoxY.Warning("请先选择模板，然后进行设置", 200, Nothing)
        End If
    End Sub

    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)
 
    End Sub

    Private Sub Font_Set_Click(sender As Object, e As RoutedEventArgs)
        If Index.Visibility = Visibility.Hidden Then
            Fwin.Show
        Else
            FenmetraControls.MessageBoxY.Warning("请先选择模板，然后进行设置", 200, Nothing)
    End If
    End Sub

    ''' <summary>
    ''' The stored size is pushed together with the new font, so ModiFont rebuilds with both.
    ''' </summary>
    Private Sub Fwin_ReFont(f As System.Windows.Media.FontFamily)
        Com.NewP.Font = f
        page.Font = f
        Page.Fsize = Com.NewP.Fsize
        Page.ModiFont()
    End Sub
    Private Sub Fwin_ReFsize(s As Integer)
        Com.NewP.Fsize = s
        Page.Fsize = Com.NewP.Fsize
        Page.ModiFont()
    End Sub

    Private Sub Align_Set_Click(sender As Object, e As RoutedEventArgs) Handles Align_Set.Click
     If Index.Visibility = Visibility.Hidden Then
            Awin.Show
     Else
            FenmetraControls.MessageBoxY.Warning("请先选择模板，然后进行设置", 200, Nothing)
    End If
    End Sub


    ''' <summary>
    ''' NowP shows a 1-based page number, while ModiCon takes a 0-based index.
    ''' </summary>
    Private Sub GotoPage(n As Integer)
        NowP.Text = n
        Page.ModiCon(n - 1)
    End Sub
    Private Sub FirstBtn_Click(sender As Object, e As RoutedEventArgs)
        GotoPage(1)
    End Sub

    ''' <summary>
    ''' Does nothing on page 1.
    ''' </summary>
    Private Sub PrevBtn_Click(sender As Object, e As RoutedEventArgs)
        Dim n As Integer = Int(NowP.Text)

        If (n > 1) Then
            n -= 1

            GotoPage(n)

        End If
    End Sub

    ''' <summary>
    ''' The upper bound is recomputed with PageNum's ceiling formula instead of reading Com.Pnum.
    ''' Example: 250 characters with Snum 100 gives k = 3, so Next does nothing on page 3.
    ''' </summary>
    Private Sub NextBtn_Click(sender As Object, e As RoutedEventArgs)
        Dim n As Integer = Int(NowP.Text)
        Dim d As Double = Len(Com.NewP.Content) / Com.NewP.Snum
        Dim k As Integer = Int(d) + IIf(((d - Int(d)) > 0), 1, 0)

        If (n < k) Then
            n += 1

            GotoPage(n)

        End If
    End Sub

    ''' <summary>
    ''' Empty content gives k = 0, so no page change happens.
    ''' </summary>
    Private Sub LastBtn_Click(sender As Object, e As RoutedEventArgs)
        Dim d As Double = Len(Com.NewP.Content) / Com.NewP.Snum
        Dim k As Integer = Int(d) + IIf(((d - Int(d)) > 0), 1, 0)

        If k > 0 Then GotoPage(k)
    End Sub

    ''' <summary>
    ''' "Save" and "Print" show str as the print window's status. "Over" clears the status and hides
    ''' the window.
    ''' </summary>
    Private Sub Page_RePrint(typ As String, str As String)
        Select Case typ
            Case "Save"
                Pwin.Sta = str
            Case "Print"
                Pwin.Sta = str
            Case "Over"
                Pwin.Sta = ""
                Pwin.Hide
        End Select
    End Sub

    ''' <summary>
    ''' The argument is ignored. Any footnote change rebuilds the footer through ModFoot.
    ''' </summary>
    Private Sub Sig_ReFoot(a As String)
        Page.ModFoot()
    End Sub

    ''' <summary>
    ''' Each recognized string opens its dialog modally, and other strings are ignored.
    ''' </summary>
    Private Sub MainWindow_PowerEve(s As String) Handles Me.PowerEve
        Select Case s
            Case "CopyR"
                Dim w As New CopyRight
                w.ShowDialog
            Case "Weixin"
                Dim w As New Weixin
                ' Closing this window refreshes the user info: it hides itself and raises "WxClose".
                AddHandler w.ReAction, AddressOf Weixin_Closed
                w.ShowDialog
            Case "UpLog"
                Dim w As New UpLog
                w.ShowDialog()
            Case "Donate"
                Dim w As New Donate
                w.ShowDialog
                End Select
    End Sub

    ''' <summary>
    ''' Only "WxClose" triggers a user-info refresh.
    ''' </summary>
    Private Sub Weixin_Closed(a As String)
        If a = "WxClose" Then GetUid
    End Sub
End Class
