Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Animation

Public Class MainWindow
    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Arun()
    End Sub
    ''' <summary>
    ''' DelMain.Run runs on a thread-pool thread, so its ReStag events are raised away from the UI
    ''' thread.
    ''' </summary>
    Private Sub Arun()
        Try
            Dim dm As New DelMain
            AddHandler dm.ReStag, AddressOf Dm_ReStag
            ThreadPool.QueueUserWorkItem(Sub() dm.Run())
        Catch ex As Exception
            MsgBox(ex.ToString)
            End
        End Try
    End Sub
    Private Sub Dm_ReStag(A As Boolean, s As String)
        Try
            Dim D As New DelHandler(AddressOf RunUp)
            ' Dispatcher.Invoke runs RunUp on the UI thread and blocks the calling thread until it
            ' finishes.
            Me.Dispatcher.Invoke(D, A, s)
        Catch ex As Exception
            MsgBox(ex.ToString)
            End
        End Try
    End Sub
    Public Delegate Sub DelHandler(A As Boolean, v As String)
    Private Sub RunUp(ByVal b As Boolean, ByVal s As String)
        ' True with "UP" starts the update, and True with any other text shows that text as
        ' status. False shows s in a box and ends the program if OK is pressed.
        If b Then
            If s = "UP" Then '开始更新
                StartUp()
            Else
                txtMessage.Text = s
            End If
        Else
            If MsgBox(s, vbOKCancel) = vbOK Then
                End
            End If
        End If

    End Sub
    Private Sub StartUp()
        Dim g As New GetHtml("http://soft.example/soft/Upfile.txt")
        ' The handler is attached before the thread that runs GetUt starts.
        AddHandler g.ReServer, AddressOf post_ReGet
        Dim thread As New System.Threading.Thread(AddressOf g.GetUt)
        thread.Start()
    End Sub

    Private Sub post_ReGet(ByVal s As String)
        ' The response text goes through mJson.Ge and then Ford.DownF with the base directory, and
        ' the resulting list becomes UpDate.Files.
        Dim ars = mJson.Ge(s)
        Dim FS = Ford.DownF(ars, AppDomain.CurrentDomain.BaseDirectory)
        StarUp(FS)
    End Sub
    Private Sub StarUp(ByVal F As List(Of String))
        Try
            Dim up As New UpDate
            AddHandler up.RePro, AddressOf up_RePro
            AddHandler up.ReAct, AddressOf up_ReAct
            up.SoftMain = "易字帖.exe"
            up.Website = "http://api.soft.example/updata"
            up.Files = F
            up.Run()
        Catch ex As Exception
            ' If setup throws, including the exception Run raises for an empty list, the main
            ' program is started directly and the updater exits.
            Process.Start("易字帖.exe")
            End
        End Try
    End Sub
    Public Delegate Sub DelegateHandler(ByVal N As String, ByVal v As String)
    Private Sub up_RePro(ByVal f As String, ByVal v As String)
        Dim d As New DelegateHandler(AddressOf SetVal)
        ' Progress comes from the WebClient callbacks, so it is passed to the UI thread with the
        ' base directory stripped from the name.
        Me.Dispatcher.Invoke(d, f.Replace(AppDomain.CurrentDomain.BaseDirectory, ""), v)
    End Sub
    ''' <summary>
    ''' Both "Over" and "Error" end the program at once. On "Over", UpDate has already tried to
    ''' start the main program.
    ''' </summary>
    Private Sub up_ReAct(ByVal a As String)
        End
    End Sub
    Private Sub SetVal(ByVal n As String, ByVal v As String)
        txtMessage.Text = n
        TxtValue.Text = v & "%"
        ' pro5 takes a fraction between 0 and 1, so "45" becomes 0.45.
        pro5.Value = CInt(v) / 100
    End Sub


    Private Sub MainWindow_MouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles Me.MouseDown
        ' Pressing anywhere on the window lets the user drag it.
        Me.DragMove()
    End Sub

    Private Sub TextBlock_MouseEnter(sender As Object, e As Input.MouseEventArgs)
        Dim tb As TextBlock = sender
        tb.Foreground = New SolidColorBrush(Color.FromRgb(255, 0, 0))
    End Sub

    Private Sub TextBlock_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        Dim tb As TextBlock = sender
        tb.Foreground = New SolidColorBrush(Color.FromRgb(255, 255, 255))
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        End
    End Sub
End Class

<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    ''' <summary>
    ''' Synchronized wraps the one shared settings instance so that access from several threads is
    ''' serialised.
    ''' </summary>
    Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

    Public Shared ReadOnly Property [Default]() As MySettings
        Get
            Return defaultInstance
        End Get
    End Property
End Class
