' Written for this project from its callers: the maker's FenmetraControls library can't be had.

''' <summary>Message boxes: Warning (OK) and 询问 (OK/Cancel → True/False). 宽度 is the least width of
''' the box, 所有者 its owner window (else the program's main window), SizeToContent its font size.</summary>
Public Class Msg
    Public Shared Sub Warning(内容 As String, Optional 宽度 As Double = 200, Optional 所有者 As Object = Nothing, Optional SizeToContent As Double = 14)
        Box(内容, 宽度, 所有者, SizeToContent, False)
    End Sub

    Public Shared Function 询问(内容 As String, Optional 宽度 As Double = 200, Optional 所有者 As Object = Nothing, Optional SizeToContent As Double = 14) As Boolean
        Return Box(内容, 宽度, 所有者, SizeToContent, True)
    End Function

    Private Shared Function Box(内容 As String, 宽度 As Double, 所有者 As Object, 字号 As Double, 可取消 As Boolean) As Boolean
        Dim w As New Window With {.Title = "提示", .SizeToContent = System.Windows.SizeToContent.WidthAndHeight, .MinWidth = 宽度,
            .ResizeMode = ResizeMode.NoResize, .WindowStyle = WindowStyle.ToolWindow, .ShowInTaskbar = False, .Topmost = True}
        SetOwner(w, 所有者)
        Dim p As New StackPanel With {.Margin = New Thickness(16)}
        p.Children.Add(New TextBlock With {.Text = 内容, .FontSize = 字号, .TextWrapping = TextWrapping.Wrap, .MaxWidth = 420})
        Dim bs As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(0, 14, 0, 0)}
        Dim ok As New Button With {.Content = "确定", .MinWidth = 70, .IsDefault = True}
        AddHandler ok.Click, Sub() w.DialogResult = True
        bs.Children.Add(ok)
        If 可取消 Then bs.Children.Add(New Button With {.Content = "取消", .MinWidth = 70, .IsCancel = True, .Margin = New Thickness(8, 0, 0, 0)})
        p.Children.Add(bs)
        w.Content = p
        Return w.ShowDialog() = True
    End Function

    ''' <summary>Centres a dialog on the given window, else on the program's main window, else on the screen.</summary>
    Friend Shared Sub SetOwner(w As Window, 所有者 As Object)
        Dim o = TryCast(所有者, Window)
        If o Is Nothing AndAlso Application.Current IsNot Nothing Then o = Application.Current.MainWindow
        If o IsNot Nothing AndAlso o IsNot w AndAlso o.IsVisible Then
            w.Owner = o
            w.WindowStartupLocation = WindowStartupLocation.CenterOwner
        Else
            w.WindowStartupLocation = WindowStartupLocation.CenterScreen
        End If
    End Sub
End Class

''' <summary>The older name of the message box.</summary>
Public Class MessageBoxY
    Inherits Msg
End Class

''' <summary>A one-line input box. Tit/Title is its title, Input the text it starts with. OK raises
''' ReAction(Action, text) and ReInput(text), then closes.</summary>
Public Class MessageBoxI
    Inherits Window

    Public Event ReAction(a As String, s As String)
    Public Event ReInput(s As String)

    Public Property Action As String = ""
    Private ReadOnly Box As New TextBox With {.MinWidth = 300, .Margin = New Thickness(0, 0, 0, 12), .Padding = New Thickness(4)}

    Public Sub New()
        Title = "输入" : SizeToContent = SizeToContent.WidthAndHeight : ResizeMode = ResizeMode.NoResize
        WindowStyle = WindowStyle.ToolWindow : ShowInTaskbar = False
        Msg.SetOwner(Me, Nothing)
        Dim p As New StackPanel With {.Margin = New Thickness(16)}
        p.Children.Add(Box)
        Dim bs As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
        Dim ok As New Button With {.Content = "确定", .MinWidth = 70, .IsDefault = True}
        AddHandler ok.Click, AddressOf Ok_Click
        bs.Children.Add(ok)
        bs.Children.Add(New Button With {.Content = "取消", .MinWidth = 70, .IsCancel = True, .Margin = New Thickness(8, 0, 0, 0)})
        p.Children.Add(bs)
        Content = p
        AddHandler Loaded, Sub() Box.Focus()
    End Sub

    Public Property Tit As String
        Get
            Return Title
        End Get
        Set(value As String)
            Title = value
        End Set
    End Property

    Public Property Input As String
        Get
            Return Box.Text
        End Get
        Set(value As String)
            Box.Text = value
        End Set
    End Property

    Private Sub Ok_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction(Action, Box.Text)
        RaiseEvent ReInput(Box.Text)
        DialogResult = True
    End Sub
End Class

''' <summary>The program's log: lines go to Trace and to 日志\yyyyMMdd.Log under the program folder.</summary>
Public Class 日志
    Public Shared Sub WriteLine(s As String)
        Write(s)
    End Sub

    ''' <summary>Logs a warning and, when it has text, shows it for 毫秒 milliseconds.</summary>
    Public Shared Sub 警告(s As String, Optional 毫秒 As Integer = 1000)
        Write("警告：" & s)
        If String.IsNullOrEmpty(s) OrElse Application.Current Is Nothing Then Return
        Dim w As New Window With {.Content = New TextBlock With {.Text = s, .Margin = New Thickness(16), .TextWrapping = TextWrapping.Wrap, .MaxWidth = 420},
            .SizeToContent = SizeToContent.WidthAndHeight, .WindowStyle = WindowStyle.None, .ResizeMode = ResizeMode.NoResize,
            .ShowInTaskbar = False, .Topmost = True, .WindowStartupLocation = WindowStartupLocation.CenterScreen}
        Dim t As New Threading.DispatcherTimer With {.Interval = TimeSpan.FromMilliseconds(毫秒)}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               w.Close()
                           End Sub
        w.Show()
        t.Start()
    End Sub

    ''' <summary>Logs an exception in full.</summary>
    Public Shared Sub 警告存档(ex As Exception)
        Write("异常：" & ex.ToString())
    End Sub

    ''' <summary>Logs a call of something given up.</summary>
    Public Shared Sub 作废(s As String)
        Write("作废：" & s)
    End Sub

    Private Shared Sub Write(s As String)
        Dim line = Date.Now.ToString("HH:mm:ss") & " " & s
        Trace.WriteLine(line)
        Try
            Dim dir = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "日志")
            IO.Directory.CreateDirectory(dir)
            IO.File.AppendAllText(IO.Path.Combine(dir, Date.Now.ToString("yyyyMMdd") & ".Log"), line & Environment.NewLine)
        Catch ex As Exception
            ' A log that can't be written must not stop the program.
        End Try
    End Sub
End Class
