' Written for this project from its callers: the maker's FenmetraControls library can't be had.
Imports System.Windows.Controls.Primitives

''' <summary>Attached properties the library's styles read, and the few that act by themselves:
''' ReadOnly (text boxes), CornerRadius (a border, or the first border in a control's template),
''' Watermark (grey hint in an empty text box), FenmetraVisibility, and 设置路径 (double-click picks a file).</summary>
Public Class ControlAttachProperty

    Private Shared Function Att(name As String, t As Type, def As Object, Optional changed As PropertyChangedCallback = Nothing) As DependencyProperty
        Return DependencyProperty.RegisterAttached(name, t, GetType(ControlAttachProperty), New FrameworkPropertyMetadata(def, changed))
    End Function

    Public Shared ReadOnly ReadOnlyProperty As DependencyProperty = Att("ReadOnly", GetType(Boolean), False,
        Sub(d, e) If TypeOf d Is TextBoxBase Then CType(d, TextBoxBase).IsReadOnly = e.NewValue)
    Public Shared Function GetReadOnly(d As DependencyObject) As Boolean
        Return d.GetValue(ReadOnlyProperty)
    End Function
    Public Shared Sub SetReadOnly(d As DependencyObject, v As Boolean)
        d.SetValue(ReadOnlyProperty, v)
    End Sub

    Public Shared ReadOnly CornerRadiusProperty As DependencyProperty = Att("CornerRadius", GetType(CornerRadius), New CornerRadius(0), AddressOf CornerRadiusChanged)
    Public Shared Function GetCornerRadius(d As DependencyObject) As CornerRadius
        Return d.GetValue(CornerRadiusProperty)
    End Function
    Public Shared Sub SetCornerRadius(d As DependencyObject, v As CornerRadius)
        d.SetValue(CornerRadiusProperty, v)
    End Sub
    Private Shared Sub CornerRadiusChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim b = FirstBorder(d)
        If b IsNot Nothing Then
            b.CornerRadius = e.NewValue
        ElseIf TypeOf d Is FrameworkElement Then
            ' The template is not built yet: set it once it is.
            Dim f = CType(d, FrameworkElement)
            Dim h As RoutedEventHandler = Nothing
            h = Sub()
                    RemoveHandler f.Loaded, h
                    Dim lb = FirstBorder(f)
                    If lb IsNot Nothing Then lb.CornerRadius = GetCornerRadius(f)
                End Sub
            AddHandler f.Loaded, h
        End If
    End Sub
    Private Shared Function FirstBorder(d As DependencyObject) As Border
        If TypeOf d Is Border Then Return d
        If TypeOf d Is Visual AndAlso VisualTreeHelper.GetChildrenCount(d) > 0 Then Return FirstBorder(VisualTreeHelper.GetChild(d, 0))
        Return Nothing
    End Function

    Public Shared ReadOnly WatermarkProperty As DependencyProperty = Att("Watermark", GetType(String), "", AddressOf WatermarkChanged)
    Public Shared Function GetWatermark(d As DependencyObject) As String
        Return d.GetValue(WatermarkProperty)
    End Function
    Public Shared Sub SetWatermark(d As DependencyObject, v As String)
        d.SetValue(WatermarkProperty, v)
    End Sub
    Private Shared Sub WatermarkChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim t = TryCast(d, TextBox)
        If t Is Nothing Then Return
        RemoveHandler t.TextChanged, AddressOf ShowWatermark
        AddHandler t.TextChanged, AddressOf ShowWatermark
        ShowWatermark(t, Nothing)
    End Sub
    Private Shared ReadOnly BackProperty As DependencyProperty = Att("Back", GetType(Brush), Nothing)
    ''' <summary>While the box is empty its background shows the hint.</summary>
    Private Shared Sub ShowWatermark(sender As Object, e As TextChangedEventArgs)
        Dim t = CType(sender, TextBox)
        Dim hint = GetWatermark(t)
        If t.Text = "" AndAlso hint <> "" Then
            If Not TypeOf t.Background Is VisualBrush Then t.SetValue(BackProperty, t.Background)
            t.Background = New VisualBrush(New TextBlock With {.Text = hint, .Foreground = Brushes.Gray, .Margin = New Thickness(4, 2, 0, 0)}) With {
                .Stretch = Stretch.None, .AlignmentX = AlignmentX.Left, .AlignmentY = AlignmentY.Top}
        ElseIf TypeOf t.Background Is VisualBrush Then
            t.Background = If(TryCast(t.GetValue(BackProperty), Brush), Brushes.White)
        End If
    End Sub

    Public Shared ReadOnly FenmetraVisibilityProperty As DependencyProperty = Att("FenmetraVisibility", GetType(Visibility), Visibility.Visible,
        Sub(d, e) If TypeOf d Is UIElement Then CType(d, UIElement).Visibility = e.NewValue)
    Public Shared Sub SetFenmetraVisibility(d As DependencyObject, v As Visibility)
        d.SetValue(FenmetraVisibilityProperty, v)
    End Sub

    ''' <summary>Label text a labelled style shows before the control, and its width.</summary>
    Public Shared ReadOnly LabelProperty As DependencyProperty = Att("Label", GetType(String), "")
    Public Shared Function GetLabel(d As DependencyObject) As String
        Return d.GetValue(LabelProperty)
    End Function
    Public Shared Sub SetLabel(d As DependencyObject, v As String)
        d.SetValue(LabelProperty, v)
    End Sub
    Public Shared ReadOnly LwidthProperty As DependencyProperty = Att("Lwidth", GetType(Double), 0.0)
    Public Shared Function GetLwidth(d As DependencyObject) As Double
        Return d.GetValue(LwidthProperty)
    End Function
    Public Shared Sub SetLwidth(d As DependencyObject, v As Double)
        d.SetValue(LwidthProperty, v)
    End Sub

    ''' <summary>Icon glyph, its size and margin, and the shown value that icon styles read.</summary>
    Public Shared ReadOnly MIconProperty As DependencyProperty = Att("MIcon", GetType(String), "")
    Public Shared Function GetMIcon(d As DependencyObject) As String
        Return d.GetValue(MIconProperty)
    End Function
    Public Shared Sub SetMIcon(d As DependencyObject, v As String)
        d.SetValue(MIconProperty, v)
    End Sub
    Public Shared ReadOnly HSizeProperty As DependencyProperty = Att("HSize", GetType(Double), 0.0)
    Public Shared Sub SetHSize(d As DependencyObject, v As Double)
        d.SetValue(HSizeProperty, v)
    End Sub
    Public Shared ReadOnly FIconMarginProperty As DependencyProperty = Att("FIconMargin", GetType(Thickness), New Thickness(0))
    Public Shared Sub SetFIconMargin(d As DependencyObject, v As Thickness)
        d.SetValue(FIconMarginProperty, v)
    End Sub
    Public Shared ReadOnly ValueProperty As DependencyProperty = Att("Value", GetType(Object), Nothing)
    Public Shared Sub SetValue(d As DependencyObject, v As Object)
        d.SetValue(ValueProperty, v)
    End Sub

    Public Shared ReadOnly 路径Property As DependencyProperty = Att("路径", GetType(String), "")
    ''' <summary>Sets the folder a double-click on the text box opens to pick a file; the chosen path goes into Text.</summary>
    Public Shared Sub 设置路径(t As TextBox, 文件夹 As String)
        t.SetValue(路径Property, 文件夹)
        RemoveHandler t.MouseDoubleClick, AddressOf PickFile
        AddHandler t.MouseDoubleClick, AddressOf PickFile
    End Sub
    Private Shared Sub PickFile(sender As Object, e As MouseButtonEventArgs)
        Dim t = CType(sender, TextBox)
        Dim d As New Microsoft.Win32.OpenFileDialog With {.InitialDirectory = t.GetValue(路径Property)}
        If d.ShowDialog() = True Then t.Text = d.FileName
    End Sub
End Class
