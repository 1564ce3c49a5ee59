' A WPF control that moves a point while one of its four arrow parts is held down, and resets it
' when its label is released. Pressing an arrow stores a direction code in Fx and sets
' Runth.IsRun. Runth runs on a background thread and raises OneTime, and each OneTime call steps
' Xy by StepVal and raises ReMove with the tag "Y". Releasing MStr puts Xy back to DFXY and raises
' ReMove with the tag "C".
Imports System.Windows
Imports System.Windows.Input
Imports CyvoTo

Public Class MoveCtl
    ''' <summary>
    ''' Fx is the direction code that Runth_OneTime reads on each call, and Xy is the running
    ''' position that ReMove reports.
    ''' </summary>
    Private Fx$ = "X+", Xy As New Point(0, 0), Runth As New TimerTh(200)
    ''' <summary>
    ''' 单击按键时XY的微调幅度
    ''' </summary>
    Private _StepVal As Double = 5
    ''' <summary>
    ''' _DFXY is the home position that a release on MStr returns to.
    ''' </summary>
    Private _DFXY As New Point(0, 0)
    Public Event ReMove(ByVal XY As String, ByVal Val As Point)
    Public Property MoveStr() As String
        Get
            Return MStr.Content
        End Get
        Set(ByVal value$)
            MStr.Content = value
        End Set
    End Property
    Public Property StepVal As Double
        Get
            Return _StepVal
        End Get
        Set(ByVal value As Double)
            _StepVal = value
        End Set
    End Property
    Public Property DFXY() As Point
        Get
            Return _DFXY
        End Get
        Set(ByVal value As Point)
            ' Xy is also set here, so the next step starts from the new home point.
            _DFXY = value
            Xy = value
        End Set
    End Property
    Private Sub MoveRun()
        AddHandler Runth.OneTime, AddressOf Runth_OneTime
        ' A background thread, so the never-ending timer loop doesn't keep the process alive after Shutdown.
        Call New System.Threading.Thread(AddressOf Runth.Run) With {.IsBackground = True}.Start()
    End Sub

    ''' <summary>
    ''' For example, with Fx "X-", StepVal 5 and Xy (10,0), Xy becomes (5,0) and is sent. A code
    ''' that is not listed leaves Xy unchanged but still raises ReMove.
    ''' </summary>
    Private Sub Runth_OneTime(b As Boolean)
        Select Case Fx
            Case "X+"
                Xy.X += _StepVal
            Case "X-"
                Xy.X -= _StepVal
            Case "Y+"
                Xy.Y += _StepVal
            Case "Y-"
                Xy.Y -= _StepVal
        End Select
        RaiseEvent ReMove("Y", Xy)
    End Sub

    Private Sub TopM_MouseLeave(sender As Object, e As MouseEventArgs)
    End Sub

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        MoveRun()
    End Sub

    Private Sub TopM_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs)
        ' The direction is set before IsRun, so the first step already uses it.
        Fx = "Y-"
        Runth.IsRun = True
    End Sub
    Private Sub TopM_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs)
        Runth.IsRun = False
    End Sub
    Private Sub LeftM_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs)
        Fx = "X-"
        Runth.IsRun = True
    End Sub
    Private Sub RightM_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs)
        Fx = "X+"
        Runth.IsRun = True
    End Sub
    Private Sub BottomM_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs)
        Fx = "Y+"
        Runth.IsRun = True
    End Sub
    Public Sub SetXy(v As Point)
        Xy = v
    End Sub

    Private Sub MStr_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs)
        ' The reset and its "C" event do not depend on any timer step.
        Xy = _DFXY
        RaiseEvent ReMove("C", _DFXY)
    End Sub
End Class
