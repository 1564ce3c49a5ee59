' A page-navigation and file toolbar that turns each button or clickable number into an event for
' the host and never acts on documents itself. Most clicks raise ReAction with a fixed text
' command such as "Npage" or "DelPage". The open, save, load, align-window and generate clicks
' raise 返回指令 with a typed command and an event content built from 0. The host keeps the toolbar in
' sync by setting 当前页 and 总页数, which store the number and mirror it into the NowP and Pcount text.
Imports System.Windows

Partial Public Class pageCtr

    Public Event ReAction(ByVal Act As String)

    ''' <summary>
    ''' Backing value for 当前页. The shown text changes only through the property setter, so assign
    ''' the property rather than Np.
    ''' </summary>
    Dim Np As Integer = 0
    Public Property 当前页 As Integer
        Set(ByVal value As Integer)
            Np = value
            NowP.Text = Np
        End Set
        Get
            Return Np
        End Get
    End Property

    Dim Cp As Integer = 0
    Public Property 总页数 As Integer
        Set(ByVal value As Integer)
            Cp = value
            Pcount.Text = value
        End Set
        Get
            Return Cp
        End Get
    End Property

    ''' <summary>
    ''' The new-page button's caption doubles as its mode: when the host sets it to "撤销新建", the same
    ''' button raises "Back" as an undo.
    ''' </summary>
    Public Property 新建() As String
        Set(ByVal value As String)
            NewPage.Content = value
        End Set
        Get
            Return NewPage.Content
        End Get
    End Property

    Public Event 返回指令(ByVal 指令 As RalnoLio.模板.单元事件, ByVal 编号 As RalnoLio.模板.事件内容)

    Private Sub NewPage_Click(sender As Object, e As RoutedEventArgs)
        ' This is an exact text match, so any other caption, including an empty one, raises "New".
        If 新建 = "撤销新建" Then
            RaiseEvent ReAction("Back")
        Else
            RaiseEvent ReAction("New")
        End If
    End Sub
    Private Sub Open_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.文件打开, New RalnoLio.模板.事件内容(0))
    End Sub

    Private Sub Font_Set_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("Font")
    End Sub

    Private Sub Align_Set_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("Align")
    End Sub

    Private Sub Save_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.文件保存, New RalnoLio.模板.事件内容(0))
    End Sub

    Private Sub Print_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("Print")
    End Sub

    Private Sub FirstBtn_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("Fpage")
    End Sub


    Private Sub PrevBtn_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("Ppage")
    End Sub

    Private Sub NextBtn_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("Npage")
    End Sub


    Private Sub LastBtn_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("Lpage")
    End Sub

    Private Sub Align_Color_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("ColorSet")
    End Sub

    Private Sub Align_Grid_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.设置对齐窗口, New RalnoLio.模板.事件内容(0))
    End Sub

    Private Sub Generate_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.文本图像生成, New RalnoLio.模板.事件内容(0))
    End Sub

    Private Sub AddBtn_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("AddPage")

    End Sub

    Private Sub 加载_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.文件加载, New RalnoLio.模板.事件内容(0))
    End Sub

    Private Sub 刷新_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("刷新")
    End Sub

    Private Sub DelBtn_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("DelPage")
    End Sub

    ''' <summary>
    ''' Clicking the total count asks the host to edit all pages, and clicking the current number,
    ''' handled below, asks it to jump to a page.
    ''' </summary>
    Private Sub Pcount_MouseLeftButtonUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        RaiseEvent ReAction("EditAllPage")
    End Sub

    Private Sub NowP_MouseLeftButtonUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        RaiseEvent ReAction("GotoPage")
    End Sub
End Class
