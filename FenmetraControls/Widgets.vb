' Written for this project from its callers: the maker's FenmetraControls library can't be had.
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Imaging

''' <summary>An image set from a file path (Source); "" clears it. The file is read at once, so it stays free.</summary>
Public Class FImage
    Inherits Border

    Private ReadOnly Img As New Image With {.Stretch = Stretch.Uniform}
    Private _Source As String = ""

    Public Sub New()
        Child = Img
    End Sub

    Public Property Source As String
        Get
            Return _Source
        End Get
        Set(value As String)
            _Source = If(value, "")
            Img.Source = Nothing
            If _Source = "" OrElse Not IO.File.Exists(_Source) Then Return
            Dim b As New BitmapImage()
            b.BeginInit()
            b.CacheOption = BitmapCacheOption.OnLoad
            b.UriSource = New Uri(IO.Path.GetFullPath(_Source))
            b.EndInit()
            Img.Source = b
        End Set
    End Property
End Class

''' <summary>A busy indicator: a turning spinner glyph and a line of text.</summary>
Public Class Waiting
    Inherits UserControl

    Private ReadOnly Line As New TextBlock With {.VerticalAlignment = VerticalAlignment.Center, .TextWrapping = TextWrapping.Wrap}

    Public Sub New()
        Dim spin As New TextBlock With {.Text = ChrW(&HF110), .FontSize = 24, .Margin = New Thickness(0, 0, 8, 0),
            .FontFamily = New FontFamily(New Uri("pack://application:,,,/FenmetraControls;component/"), "./Fonts/#FontAwesome"),
            .RenderTransformOrigin = New Point(0.5, 0.5), .RenderTransform = New RotateTransform(), .VerticalAlignment = VerticalAlignment.Center}
        spin.RenderTransform.BeginAnimation(RotateTransform.AngleProperty, New DoubleAnimation(0, 360, TimeSpan.FromSeconds(1.2)) With {.RepeatBehavior = RepeatBehavior.Forever})
        Dim p As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Center, .VerticalAlignment = VerticalAlignment.Center}
        p.Children.Add(spin)
        p.Children.Add(Line)
        Content = p
    End Sub

    Public Property Text As String
        Get
            Return Line.Text
        End Get
        Set(value As String)
            Line.Text = value
        End Set
    End Property
End Class

''' <summary>A range slider: a start and an end slider between Minimum and Maximum, each with its label
''' (起, 至, 项宽 wide); start never passes end. ReValue(start, end) reports each change.</summary>
Public Class DSilder
    Inherits UserControl

    Public Event ReValue(小 As Integer, 大 As Integer)

    Private ReadOnly L起 As New Label With {.Padding = New Thickness(0), .VerticalContentAlignment = VerticalAlignment.Center, .HorizontalContentAlignment = HorizontalAlignment.Center}
    Private ReadOnly L至 As New Label With {.Padding = New Thickness(0), .VerticalContentAlignment = VerticalAlignment.Center, .HorizontalContentAlignment = HorizontalAlignment.Center}
    Private ReadOnly S起 As New Slider With {.IsSnapToTickEnabled = True, .TickFrequency = 1, .VerticalAlignment = VerticalAlignment.Center, .Maximum = 100}
    Private ReadOnly S至 As New Slider With {.IsSnapToTickEnabled = True, .TickFrequency = 1, .VerticalAlignment = VerticalAlignment.Center, .Maximum = 100}

    Public Sub New()
        Dim p As New DockPanel
        DockPanel.SetDock(L起, Dock.Left)
        DockPanel.SetDock(L至, Dock.Right)
        Dim g As New Primitives.UniformGrid With {.Columns = 2}
        g.Children.Add(S起)
        g.Children.Add(S至)
        p.Children.Add(L起)
        p.Children.Add(L至)
        p.Children.Add(g)
        Content = p
        AddHandler S起.ValueChanged, Sub(s, e) Moved(True)
        AddHandler S至.ValueChanged, Sub(s, e) Moved(False)
    End Sub

    Private Sub Moved(start As Boolean)
        If S起.Value > S至.Value Then
            If start Then S至.Value = S起.Value Else S起.Value = S至.Value
            Return
        End If
        ' Values set while the window is still being built are no user's choice.
        If IsLoaded Then RaiseEvent ReValue(CInt(S起.Value), CInt(S至.Value))
    End Sub

    Public Property Minimum As Double
        Get
            Return S起.Minimum
        End Get
        Set(value As Double)
            S起.Minimum = value : S至.Minimum = value
        End Set
    End Property
    Public Property Maximum As Double
        Get
            Return S至.Maximum
        End Get
        Set(value As Double)
            S起.Maximum = value : S至.Maximum = value
        End Set
    End Property
    Public Property StartValue As Double
        Get
            Return S起.Value
        End Get
        Set(value As Double)
            S起.Value = value
        End Set
    End Property
    Public Property EndValue As Double
        Get
            Return S至.Value
        End Get
        Set(value As Double)
            S至.Value = value
        End Set
    End Property
    ''' <summary>Label before the start slider.</summary>
    Public Property 起 As String
        Get
            Return L起.Content
        End Get
        Set(value As String)
            L起.Content = value
        End Set
    End Property
    ''' <summary>Label after the end slider.</summary>
    Public Property 至 As String
        Get
            Return L至.Content
        End Get
        Set(value As String)
            L至.Content = value
        End Set
    End Property
    ''' <summary>Width of each label.</summary>
    Public Property 项宽 As Integer
        Get
            Return _项宽
        End Get
        Set(value As Integer)
            _项宽 = value : L起.Width = value : L至.Width = value
        End Set
    End Property
    Private _项宽 As Integer
    ''' <summary>Width of the two sliders together.</summary>
    Public Property SilderWidth As Double
        Get
            Return CType(S起.Parent, FrameworkElement).Width
        End Get
        Set(value As Double)
            CType(S起.Parent, FrameworkElement).Width = value
        End Set
    End Property
End Class

''' <summary>The column of tool buttons beside a text box.</summary>
Public Class FileSelectpanel
    Inherits StackPanel
End Class

''' <summary>A run of flowing text on the page: 流 says which run (编号), where it starts (起点), how many
''' characters it holds (长度), and how they are set (字体, 字号, 字色, 字距, 行距). Shows one empty cell per
''' character; 刷新 redraws it.</summary>
Public Class 流文本
    Inherits UserControl

    Public Class 流文
        Public Property 编号 As Integer
        Public Property 起点 As Integer
        Public Property 长度 As Integer
        Public Property 字距 As Integer
        Public Property 行距 As Double
        Public Property 字号 As Double = 16
        Public Property 字体 As New FontFamily("宋体")
        Public Property 字色 As New SolidColorBrush(Colors.Black)
    End Class

    Public Property 流 As New 流文
    Private ReadOnly Cells As New WrapPanel

    Public Sub New()
        Content = Cells
        Background = Brushes.Transparent
        AddHandler Loaded, Sub() 刷新()
    End Sub

    Public Sub 刷新()
        Cells.Children.Clear()
        For i = 1 To 流.长度
            Cells.Children.Add(New Border With {.Width = 流.字号, .Height = 流.字号, .BorderBrush = 流.字色, .Opacity = 0.3, .BorderThickness = New Thickness(0, 0, 0, 1),
                               .Margin = New Thickness(0, 0, Math.Max(流.字距, 0), Math.Max(流.行距, 0))})
        Next
    End Sub
End Class
