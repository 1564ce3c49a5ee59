' Written for this project from its callers: the maker's FenmetraControls library can't be had.

''' <summary>Hosts a WebBrowser in a borderless window that lies over a placement element of its owner
''' window and follows it, so the browser shows above the owner's WPF content.</summary>
Public Class WebBrowserOverlay
    Inherits Window

    Private ReadOnly Target As FrameworkElement
    Private ReadOnly Browser As New WebBrowser
    Private Zoom As Integer = 100
    Private Zooming As Boolean, Hooked As Boolean

    Public Sub New(placementTarget As FrameworkElement)
        Target = placementTarget
        WindowStyle = WindowStyle.None : ResizeMode = ResizeMode.NoResize : ShowInTaskbar = False
        Content = Browser
        Dim owner = Window.GetWindow(placementTarget)
        If owner IsNot Nothing Then Hook(owner) Else AddHandler Target.Loaded, Sub() Hook(Window.GetWindow(Target))
    End Sub

    Public ReadOnly Property WebBrowser As WebBrowser
        Get
            Return Browser
        End Get
    End Property

    ''' <summary>Ctrl with + / - / 0 zooms the page in steps of 10 %. Adding it again does nothing more.</summary>
    Public Sub AddZoomInvoker(wb As WebBrowser)
        If Zooming Then Return
        Zooming = True
        AddHandler PreviewKeyDown, Sub(s, e)
                                       If Keyboard.Modifiers <> ModifierKeys.Control Then Return
                                       Select Case e.Key
                                           Case Key.OemPlus, Key.Add : Zoom = Math.Min(Zoom + 10, 400)
                                           Case Key.OemMinus, Key.Subtract : Zoom = Math.Max(Zoom - 10, 30)
                                           Case Key.D0, Key.NumPad0 : Zoom = 100
                                           Case Else : Return
                                       End Select
                                       ApplyZoom(wb)
                                   End Sub
        AddHandler wb.LoadCompleted, Sub() If Zoom <> 100 Then ApplyZoom(wb)
    End Sub

    Private Sub ApplyZoom(wb As WebBrowser)
        Try
            wb.InvokeScript("eval", "document.body.style.zoom='" & Zoom & "%'")
        Catch ex As Exception
            ' No page yet, or scripts are off.
        End Try
    End Sub

    ''' <summary>Follows the owner: its place and size, its showing and hiding, and its closing.</summary>
    Private Sub Hook(owner As Window)
        If owner Is Nothing OrElse Hooked Then Return
        Hooked = True
        AddHandler owner.LocationChanged, Sub() Follow()
        AddHandler owner.SizeChanged, Sub() Follow()
        AddHandler Target.SizeChanged, Sub() Follow()
        AddHandler Target.LayoutUpdated, Sub() Follow()
        AddHandler owner.Closed, Sub() Close()
        AddHandler owner.IsVisibleChanged, Sub() If owner.IsVisible Then Attach(owner) Else Hide()
        Attach(owner)
    End Sub

    Private Sub Attach(owner As Window)
        If Not owner.IsVisible Then Return
        If Me.Owner Is Nothing Then Me.Owner = owner
        Show()
        Follow()
    End Sub

    Private Sub Follow()
        If Owner Is Nothing OrElse Not Target.IsVisible Then Return
        Dim p = Target.PointToScreen(New Point(0, 0))
        Dim src = PresentationSource.FromVisual(Target)
        If src IsNot Nothing Then p = src.CompositionTarget.TransformFromDevice.Transform(p)
        If Left <> p.X Then Left = p.X
        If Top <> p.Y Then Top = p.Y
        If Width <> Target.ActualWidth Then Width = Target.ActualWidth
        If Height <> Target.ActualHeight Then Height = Target.ActualHeight
    End Sub
End Class
