' Draws a list of path descriptions, given as a DLineS object or as its JSON text, as WPF Path
' shapes. Two classes do the same drawing. DiWen adds the shapes to its MBox panel, while Dwen is
' a templated Control that looks up a Grid named "Mbox" in its template. In both, setting JsonDi
' deserializes the string in the dependency property callback and assigns Di. Setting Di clears
' the panel and rebuilds one Path per item from its geometry text, dash text, brushes and
' thickness.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Newtonsoft.Json
Public Class DiWen
    Public Shared ReadOnly JsonDiProperty As DependencyProperty =
        DependencyProperty.Register("JsonDi", GetType(String), GetType(DiWen), New FrameworkPropertyMetadata("", AddressOf OnJsonDiChanged))
    Public Property JsonDi As String
        Get
            Return GetValue(JsonDiProperty)
        End Get
        Set(value As String)
            SetValue(JsonDiProperty, value)
            ' The change callback parses the JSON, so bindings, styles and this setter all update Di.
        End Set
    End Property
    Private Shared Sub OnJsonDiChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' Input that deserializes to Nothing leaves Di as Nothing, which SetDi treats as
        ' clear-only.
        DirectCast(d, DiWen).Di = JsonConvert.DeserializeObject(Of DLineS)(CStr(e.NewValue))
    End Sub
    Public Property Di As DLineS
        Get
            Return _Di
        End Get
        Set(value As DLineS)
            _Di = value
            SetDi(value)
        End Set
    End Property
    Private Sub SetDi(v As DLineS)
        MBox.Children.Clear()
        ' The panel is cleared before this check, so assigning Nothing empties the drawing.
        If v Is Nothing Then Return

        Trace.WriteLine(RenderSize.ToString)
        Trace.WriteLine(v.Item.Count)
        For i As Integer = 0 To v.Item.Count - 1
            Dim t As New System.Windows.Shapes.Path
            ' Geometry.Parse reads WPF path markup such as "M0,0 L10,10". A parse failure throws
            ' out of the Di setter.
            t.Data = Geometry.Parse(v.Item(i).数据)

            ' Dash text such as "2 1" gives alternating dash and gap lengths, in multiples of the
            ' stroke thickness.
            t.StrokeDashArray = System.Windows.Media.DoubleCollection.Parse(v.Item(i).虚线)
            t.Stroke = v.Item(i).线色
            t.Fill = v.Item(i).填充
            t.StrokeThickness = v.Item(i).粗细
            MBox.Children.Add(t)
        Next
    End Sub
    Private _Di As New DLineS
End Class
Public Class Dwen
    Inherits Control
    ''' <summary>
    ''' Overrides the default style key so WPF looks up a style keyed by the Dwen type to supply its
    ''' template.
    ''' </summary>
    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(
            GetType(Dwen), New FrameworkPropertyMetadata(
            GetType(Dwen)))
    End Sub
    Public Shared ReadOnly JsonDiProperty As DependencyProperty =
        DependencyProperty.Register("JsonDi", GetType(String), GetType(Dwen), New FrameworkPropertyMetadata("", AddressOf OnJsonDiChanged))
    Public Property JsonDi As String
        Get
            Return GetValue(JsonDiProperty)
        End Get
        Set(value As String)
            SetValue(JsonDiProperty, value)
        End Set
    End Property
    Private Shared Sub OnJsonDiChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        DirectCast(d, Dwen).Di = JsonConvert.DeserializeObject(Of DLineS)(CStr(e.NewValue))
    End Sub
    Public Overrides Sub OnApplyTemplate()
        MyBase.OnApplyTemplate()
        ' Redraws whatever Di was set before the template existed, since SetDi returns early
        ' without the "Mbox" Grid.
        SetDi(_Di)
    End Sub
    Public Property Di As DLineS
        Get
            Return _Di
        End Get
        Set(value As DLineS)
            _Di = value
            SetDi(value)
        End Set
    End Property
    Private Sub SetDi(v As DLineS)
        ' Needs the template applied and holding a Grid named "Mbox"; before that Template or
        ' FindName gives Nothing and nothing is drawn until OnApplyTemplate.
        Dim MBox = Template?.FindName("Mbox", Me)
        Dim t = TryCast(MBox, Grid)
        If t Is Nothing Then Return
        t.Children.Clear()
        If v Is Nothing Then Return

        Trace.WriteLine(RenderSize.ToString)
        Trace.WriteLine(v.Item.Count)
        For i As Integer = 0 To v.Item.Count - 1
            Dim tp As New System.Windows.Shapes.Path
            tp.Data = Geometry.Parse(v.Item(i).数据)

            tp.StrokeDashArray = System.Windows.Media.DoubleCollection.Parse(v.Item(i).虚线)
            tp.Stroke = v.Item(i).线色
            tp.Fill = v.Item(i).填充
            tp.StrokeThickness = v.Item(i).粗细
            t.Children.Add(tp)
        Next
    End Sub
    ''' <summary>
    ''' Starts as an empty DLineS, so the first template application draws nothing rather than
    ''' failing on Nothing.
    ''' </summary>
    Private _Di As New DLineS

End Class
