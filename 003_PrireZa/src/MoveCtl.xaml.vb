' Drives a position with four direction buttons and a reset label. One worker thread runs the
' TimerTh loop for the control's lifetime. Pressing a direction button only sets Fx and switches
' IsRun on, and each OneTime tick then moves Xy by StepVal and raises ReMove. Releasing the reset
' label restores the default point DFXY and reports it with "C".
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports System.Threading
Imports System.Windows.Threading
Imports System.Windows.Input
Public Class MoveCtl
    ''' <summary>
    ''' Direction code, read on every tick.
    ''' </summary>
    Private Fx As String = "X+"
    ''' <summary>
    ''' Current position, changed by ticks, SetXy, the DFXY setter and the reset.
    ''' </summary>
    Private Xy As New Point(0, 0)
    Private Runth As New CyvoTo.TimerTh(200)

    Public Event ReMove(XY As String, Val As Point)
    Public Property MoveStr As String
        Get
            Return MStr.Content
        End Get
        Set(ByVal value As String)
            MStr.Content = value
        End Set
    End Property
    Private _StepVal As Double = 5
    Public Property StepVal() As Double
        Get
            Return _StepVal
        End Get
        Set(ByVal value As Double)
            _StepVal = value
        End Set
    End Property

    Private _DFXY As New Point(0, 0)
    Public Property DFXY() As Point
        Get
            Return _DFXY
        End Get
        Set(ByVal value As Point)
            _DFXY = value
            ' Setting the default also moves the current position, so the next steps start from
            ' it.
            Xy = value
        End Set
    End Property

    Private Sub MoveRun()
        ' The handler is attached before the thread starts, so the first tick already has a
        ' listener.
        AddHandler Runth.OneTime, AddressOf Runth_OneTime
        Dim t As New Thread(AddressOf Runth.Run)
        t.Start()
    End Sub

    Private Sub Runth_OneTime(b As Boolean)
        Select Case Fx
            Case "X+"
                ' With Xy at (10,10) and StepVal 5, an "X+" tick gives (15,10).
                Xy.X += _StepVal
            Case "X-"
                Xy.X -= _StepVal
            Case "Y+"
                Xy.Y += _StepVal
            Case "Y-"
                Xy.Y -= _StepVal
        End Select
        ' Every direction reports "Y" along with the whole point.
        RaiseEvent ReMove("Y", Xy)
    End Sub
    Private Sub TopM_MouseLeave(sender As Object, e As MouseEventArgs)
    End Sub
    Public Sub New()
        InitializeComponent()
        ' The worker starts once, here; button presses only toggle IsRun.
        MoveRun()
    End Sub
    Private Sub TopM_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs)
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
        ' Restores the default point and reports it with "C".
        Xy = _DFXY
        RaiseEvent ReMove("C", _DFXY)
    End Sub
End Class
