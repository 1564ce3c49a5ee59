' Written for this project from its callers: the maker's FenmetraControls library can't be had.
Imports System.Windows.Controls.Primitives

''' <summary>A window with its own title bar (Themes/Generic.xaml): title, user id, the power buttons
''' (copyright, WeChat, update log, donate) that raise PowerEve, and minimise/maximise/close.</summary>
Public Class WindowBase
    Inherits Window

    ''' <summary>Raised with "CopyR", "Weixin", "UpLog" or "Donate" when a power button is clicked.</summary>
    Public Event PowerEve(s As String)

    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(GetType(WindowBase), New FrameworkPropertyMetadata(GetType(WindowBase)))
    End Sub

    Public Shared ReadOnly IsTitleProperty As DependencyProperty = DependencyProperty.Register("IsTitle", GetType(Boolean), GetType(WindowBase), New PropertyMetadata(True))
    ''' <summary>Whether the title bar shows.</summary>
    Public Property IsTitle As Boolean
        Get
            Return GetValue(IsTitleProperty)
        End Get
        Set(value As Boolean)
            SetValue(IsTitleProperty, value)
        End Set
    End Property

    Public Shared ReadOnly TitleBarBackGroundProperty As DependencyProperty = DependencyProperty.Register("TitleBarBackGround", GetType(String), GetType(WindowBase), New PropertyMetadata("#FFE4E8ED"))
    ''' <summary>Title bar colour as text: "rgba(r,g,b,a)" with 0–255 parts, or any brush text ("#AARRGGBB", "White").</summary>
    Public Property TitleBarBackGround As String
        Get
            Return GetValue(TitleBarBackGroundProperty)
        End Get
        Set(value As String)
            SetValue(TitleBarBackGroundProperty, value)
        End Set
    End Property

    Public Shared ReadOnly UserIDProperty As DependencyProperty = DependencyProperty.Register("UserID", GetType(String), GetType(WindowBase), New PropertyMetadata(""))
    ''' <summary>The signed-in user's id, shown in the title bar.</summary>
    Public Property UserID As String
        Get
            Return GetValue(UserIDProperty)
        End Get
        Set(value As String)
            SetValue(UserIDProperty, value)
        End Set
    End Property

    Public Overrides Sub OnApplyTemplate()
        MyBase.OnApplyTemplate()
        Dim bar = TryCast(GetTemplateChild("PART_TitleBar"), UIElement)
        If bar IsNot Nothing Then AddHandler bar.MouseLeftButtonDown, AddressOf Bar_MouseLeftButtonDown
        For Each n In {"PART_Min", "PART_Max", "PART_Close"}
            Dim b = TryCast(GetTemplateChild(n), ButtonBase)
            If b IsNot Nothing Then AddHandler b.Click, AddressOf Chrome_Click
        Next
        ' The power buttons show only on a window that listens to them.
        Dim power = TryCast(GetTemplateChild("PART_Power"), Panel)
        If power Is Nothing Then Return
        power.Visibility = If(PowerEveEvent Is Nothing, Visibility.Collapsed, Visibility.Visible)
        For Each b In power.Children.OfType(Of ButtonBase)()
            AddHandler b.Click, Sub(s, e) RaiseEvent PowerEve(CStr(CType(s, FrameworkElement).Tag))
        Next
    End Sub

    Private Sub Bar_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        If e.ClickCount = 2 AndAlso ResizeMode <> ResizeMode.NoResize AndAlso ResizeMode <> ResizeMode.CanMinimize Then
            WindowState = If(WindowState = WindowState.Maximized, WindowState.Normal, WindowState.Maximized)
        ElseIf e.ButtonState = MouseButtonState.Pressed Then
            DragMove()
        End If
    End Sub

    Private Sub Chrome_Click(sender As Object, e As RoutedEventArgs)
        Select Case CType(sender, FrameworkElement).Name
            Case "PART_Min" : WindowState = WindowState.Minimized
            Case "PART_Max" : WindowState = If(WindowState = WindowState.Maximized, WindowState.Normal, WindowState.Maximized)
            Case Else : Close()
        End Select
    End Sub
End Class

''' <summary>Turns brush text, also CSS-like "rgba(r,g,b,a)" with 0–255 parts, into a brush.</summary>
Public Class TextBrushConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        Dim s = TryCast(value, String)
        If String.IsNullOrWhiteSpace(s) Then Return Brushes.Transparent
        Try
            If s.Trim().StartsWith("rgb", StringComparison.OrdinalIgnoreCase) Then
                Dim p = s.Substring(s.IndexOf("("c) + 1).TrimEnd(")"c, " "c).Split(","c).Select(Function(x) CByte(Val(x))).ToArray()
                Return New SolidColorBrush(Color.FromArgb(If(p.Length > 3, p(3), CByte(255)), p(0), p(1), p(2)))
            End If
            Return New BrushConverter().ConvertFromString(s)
        Catch ex As Exception
            Return Brushes.Transparent
        End Try
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
