' Written for this project from its callers: the maker's MoluControls library can't be had.
' The kinds both libraries have are FenmetraControls' ones; here they gain what the callers set on the Molu kinds.

''' <summary>The window with its own title bar; TitleBar shows or hides that bar.</summary>
Public Class WindowBase
    Inherits FenmetraControls.WindowBase

    Public Property TitleBar As Visibility
        Get
            Return If(IsTitle, Visibility.Visible, Visibility.Collapsed)
        End Get
        Set(value As Visibility)
            IsTitle = (value = Visibility.Visible)
        End Set
    End Property
End Class

''' <summary>The icon button, with its fill (Back), pressed colour or, in StockMode, frame colour
''' (StockColor), one radius per corner, a named icon (IconType) and keyboard access (AccessMode).</summary>
Public Class MButton
    Inherits FenmetraControls.MButton

    Private Shared ReadOnly Icons As New Dictionary(Of String, String) From {{"FileSearch", ChrW(&HF002)}}
    Private _Back As Brush, _StockColor As Brush, _StockMode As Boolean, _IconType As String = ""
    Private Radii(3) As Double

    Public Property MIconSize As Double
        Get
            Return FIconSize
        End Get
        Set(value As Double)
            FIconSize = value
        End Set
    End Property
    Public Property IconType As String
        Get
            Return _IconType
        End Get
        Set(value As String)
            _IconType = value
            If Icons.ContainsKey(value) Then MIcon = Icons(value)
        End Set
    End Property
    Public Property Back As Brush
        Get
            Return _Back
        End Get
        Set(value As Brush)
            _Back = value
            Background = value
        End Set
    End Property
    Public Property StockColor As Brush
        Get
            Return _StockColor
        End Get
        Set(value As Brush)
            _StockColor = value
            If _StockMode Then BorderBrush = value
        End Set
    End Property
    Public Property StockMode As Boolean
        Get
            Return _StockMode
        End Get
        Set(value As Boolean)
            _StockMode = value
            If value Then BorderBrush = _StockColor : BorderThickness = New Thickness(1) Else BorderThickness = New Thickness(0)
        End Set
    End Property
    Public Property AccessMode As Boolean
        Get
            Return Focusable
        End Get
        Set(value As Boolean)
            Focusable = value
        End Set
    End Property
    Public Property LeftTopR As Double
        Get
            Return Radii(0)
        End Get
        Set(value As Double)
            SetRadius(0, value)
        End Set
    End Property
    Public Property RightTopR As Double
        Get
            Return Radii(1)
        End Get
        Set(value As Double)
            SetRadius(1, value)
        End Set
    End Property
    Public Property RightBottomR As Double
        Get
            Return Radii(2)
        End Get
        Set(value As Double)
            SetRadius(2, value)
        End Set
    End Property
    Public Property LeftBottomR As Double
        Get
            Return Radii(3)
        End Get
        Set(value As Double)
            SetRadius(3, value)
        End Set
    End Property
    Private Sub SetRadius(i As Integer, v As Double)
        Radii(i) = v
        CornerRadius = New CornerRadius(Radii(0), Radii(1), Radii(2), Radii(3))
    End Sub

    ''' <summary>Outside StockMode the button takes its StockColor while pressed.</summary>
    Protected Overrides Sub OnIsPressedChanged(e As DependencyPropertyChangedEventArgs)
        MyBase.OnIsPressedChanged(e)
        If _StockMode OrElse _StockColor Is Nothing OrElse _Back Is Nothing Then Return
        Background = If(IsPressed, _StockColor, _Back)
    End Sub
End Class

Public Class FButton
    Inherits FenmetraControls.FButton
End Class

Public Class IButton
    Inherits FenmetraControls.IButton
End Class

Public Class FImage
    Inherits FenmetraControls.FImage
End Class

Public Class Waiting
    Inherits FenmetraControls.Waiting
End Class

Public Class 流文本
    Inherits FenmetraControls.流文本
End Class

Public Class Msg
    Inherits FenmetraControls.Msg
End Class

Public Class 日志
    Inherits FenmetraControls.日志
End Class

Public Class WebBrowserOverlay
    Inherits FenmetraControls.WebBrowserOverlay

    Public Sub New(placementTarget As FrameworkElement)
        MyBase.New(placementTarget)
    End Sub
End Class

''' <summary>The range slider; BeginText and EndText name its two ends, Type names its look.</summary>
Public Class DSilder
    Inherits FenmetraControls.DSilder

    Public Property Type As String = ""
    Public Property BeginText As String
        Get
            Return 起
        End Get
        Set(value As String)
            起 = value
        End Set
    End Property
    Public Property EndText As String
        Get
            Return 至
        End Get
        Set(value As String)
            至 = value
        End Set
    End Property
End Class

''' <summary>Attached properties; MoluBackground paints a control's background.</summary>
Public Class ControlAttachProperty
    Inherits FenmetraControls.ControlAttachProperty

    Public Shared ReadOnly MoluBackgroundProperty As DependencyProperty = DependencyProperty.RegisterAttached("MoluBackground", GetType(Brush), GetType(ControlAttachProperty),
        New PropertyMetadata(Nothing, Sub(d, e) If TypeOf d Is Control Then CType(d, Control).Background = e.NewValue))
    Public Shared Sub SetMoluBackground(d As DependencyObject, v As Brush)
        d.SetValue(MoluBackgroundProperty, v)
    End Sub
End Class

''' <summary>Attached Image: the picture a button shows, as a pack path ("Assembly;component/Image/x.png").
''' A picture that can't be loaded shows nothing.</summary>
Public Class Main
    Public Shared ReadOnly ImageProperty As DependencyProperty = DependencyProperty.RegisterAttached("Image", GetType(String), GetType(Main),
        New PropertyMetadata("", AddressOf ImageChanged))
    Public Shared Function GetImage(d As DependencyObject) As String
        Return d.GetValue(ImageProperty)
    End Function
    Public Shared Sub SetImage(d As DependencyObject, v As String)
        d.SetValue(ImageProperty, v)
    End Sub
    Private Shared Sub ImageChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim b = TryCast(d, FenmetraControls.MButton)
        If b Is Nothing OrElse String.IsNullOrEmpty(e.NewValue) Then Return
        Try
            b.ContentF = New Imaging.BitmapImage(New Uri("pack://application:,,,/" & CStr(e.NewValue).TrimStart("/"c)))
        Catch ex As Exception
            b.ContentF = Nothing
        End Try
    End Sub
End Class

''' <summary>A border that also reports double clicks.</summary>
Public Class DCBorder
    Inherits Border

    Public Shared ReadOnly MouseDoubleClickEvent As RoutedEvent = Control.MouseDoubleClickEvent.AddOwner(GetType(DCBorder))
    Public Custom Event MouseDoubleClick As MouseButtonEventHandler
        AddHandler(value As MouseButtonEventHandler)
            [AddHandler](MouseDoubleClickEvent, value)
        End AddHandler
        RemoveHandler(value As MouseButtonEventHandler)
            [RemoveHandler](MouseDoubleClickEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As MouseButtonEventArgs)
        End RaiseEvent
    End Event

    Protected Overrides Sub OnMouseLeftButtonDown(e As MouseButtonEventArgs)
        MyBase.OnMouseLeftButtonDown(e)
        If e.ClickCount = 2 Then MyBase.RaiseEvent(New MouseButtonEventArgs(e.MouseDevice, e.Timestamp, e.ChangedButton) With {.RoutedEvent = MouseDoubleClickEvent})
    End Sub
End Class

''' <summary>A caption between a "−" and a "+" button (template in Themes/Generic.xaml). Raises ReAction
''' with Row, or Col when the caption starts with 列, followed by Add or Less; Zim is the step the host applies.</summary>
Public Class UpDown
    Inherits ContentControl

    Public Event ReAction(s As String)
    Public Property Zim As Double = 1

    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(GetType(UpDown), New FrameworkPropertyMetadata(GetType(UpDown)))
    End Sub

    Public Overrides Sub OnApplyTemplate()
        MyBase.OnApplyTemplate()
        For Each n In {"Less", "Add"}
            Dim b = TryCast(GetTemplateChild("PART_" & n), Primitives.ButtonBase)
            If b IsNot Nothing Then AddHandler b.Click, Sub() RaiseEvent ReAction(If(CStr(Content).StartsWith("列"), "Col", "Row") & n)
        Next
    End Sub
End Class
