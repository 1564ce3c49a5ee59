' Drives the installer window: the user picks a folder, the product folder is added if missing,
' support.dll is copied, and DelMain runs on the thread pool. Its ReStag result decides whether to
' fetch the update list, show status or offer to quit. The fetched list becomes files handed to
' UpDate, whose progress event updates the window and whose completion event ends the process.
' Calls from other threads reach controls only through Dispatcher.Invoke.
Imports System.Threading
Imports System.IO
Imports System.Diagnostics
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Effects


Public Class SetUp
    Private setuppath As String = "d:\易字帖"
    Private Support As String = "support.dll"
    Private 安装位置 As String = ""
    Private Sub 路径_Click(sender As Object, e As RoutedEventArgs)
        ' VB names ignore case, so SetUpPath is the setuppath field; climbing to the nearest
        ' existing parent lets the folder dialog open on a real directory.
        Dim pathExist As Boolean = Ford.blnDirExist(SetUpPath)
        Do While Not pathExist
            SetUpPath = RTrim(Ford.上级目录(SetUpPath))
            pathExist = Ford.blnDirExist(SetUpPath)
        Loop
        SetUpPath = Ford.OpenFolderButtonClick(SetUpPath)
        安装路径.Content = SetUpPath
    End Sub

    Private Sub 安装_Click(sender As Object, e As RoutedEventArgs)
        '测试文件夹是否存在
        If Ford.尾文件夹(SetUpPath) <> "易字帖" Then
            '必定不是软件存放目录，必定是解压目录，执行加文件夹操作
            安装位置 = Ford.加文件夹(SetUpPath, "")
        Else
            安装位置 = SetUpPath
        End If
        Ford.BulidMoreFord(安装位置 & "\易字帖.exe")
        安装.IsEnabled = False
        进度提示.Visibility = Windows.Visibility.Visible
        ' support.dll is optional; when present it overwrites any copy in the install folder.
        If File.Exists(AppDomain.CurrentDomain.BaseDirectory & Support) Then
            安装.Content = "正在安装中……"
            File.Copy(AppDomain.CurrentDomain.BaseDirectory & Support, 安装位置 & "\" & Support, True)
        Else
            安装.Content = ">>>正在安装中……"
        End If
        Dim dm As New DelMain
        AddHandler dm.ReStag, AddressOf Dm_ReStag
        ThreadPool.QueueUserWorkItem(AddressOf dm.Run)
    End Sub

    Private Sub Dm_ReStag(A As Boolean, s As String)
        Try
            ' ReStag can arrive off the UI thread, so it is marshalled; if that fails the process
            ' ends.
            Me.Dispatcher.Invoke(New DelHandler(AddressOf RunUp), A, s)
        Catch ex As Exception
            End
        End Try
    End Sub
    Public Delegate Sub DelHandler(A As Boolean, v As String)
    Private Sub RunUp(b As Boolean, s As String)
        If b Then
            ' "UP" starts the update step, other success texts are only shown, and a false result
            ' ends the program when the user picks OK.
            If s = "UP" Then
                StartUp()
            Else
                txtMessage.Text = s
            End If
        Else
            If MsgBox(s, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then End
        End If
    End Sub
    Private Sub StartUp()
        Dim mo As New GetHtml("http://updates.example/soft/Upfile.txt")
        AddHandler mo.ReServer, AddressOf post_ReGet
        Dim oT As New Thread(AddressOf mo.GetUt)
        oT.Start()
    End Sub
    Private Sub post_ReGet(ByVal s As String)
        Dim FL As List(Of String) = Ford.DownF(mJson.Ge(s), 安装位置)
        StarUp(FL)
    End Sub
    Private Sub StarUp(ByVal F As List(Of String))
        Try
            Dim up As New UpDate
            AddHandler up.RePro, AddressOf up_RePro
            AddHandler up.ReAct, AddressOf up_ReAct
            up.SoftMain = "易字帖.exe"
            up.Website = "http://api.updates.example/updata"
            up.Files = F
            up.BulidPath = 安装位置
            up.Run()
        Catch ex As Exception
            ' If setting up the update throws, the installed program is started by relative name
            ' and the installer exits.
            Process.Start("易字帖.exe")
            End
        End Try
    End Sub

    Private Sub up_RePro(f As String, v As String)
        Me.Dispatcher.Invoke(New DelegateHandler(AddressOf SetVal), f.Replace(AppDomain.CurrentDomain.BaseDirectory, ""), v)
    End Sub

    Private Sub up_ReAct(a As String)
        End
    End Sub

    Public Delegate Sub DelegateHandler(N As String, v As String)
    Private Sub SetVal(n As String, v As String)
        txtMessage.Text = n
        TxtValue.Text = v & "%"
        ' v is a percent string: "45" shows 45% and sets pro5 to 0.45; non-numeric text makes CInt
        ' throw.
        pro5.Value = CInt(v) / 100
    End Sub

    Private Sub MainWindow_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        Me.DragMove()
    End Sub

    Private Sub TextBlock_MouseEnter(sender As Object, e As MouseEventArgs)
        CType(sender, TextBlock).Foreground =
            New SolidColorBrush(Color.FromRgb(&HFF, 0, 0))
    End Sub

    Private Sub TextBlock_MouseLeave(sender As Object, e As MouseEventArgs)
        CType(sender, TextBlock).Foreground =
            New SolidColorBrush(Color.FromRgb(&HFF, &HFF, &HFF))
    End Sub
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        End
    End Sub

End Class
