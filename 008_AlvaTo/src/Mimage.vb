' Shows an image, loaded from the path in Source, inside the PART_IMG Image of the control's
' default template. Changing Source calls OnSourcePropertyChanged, which hands the control to
' BindSource. BindSource queues the load on the dispatcher at idle priority and resolves relative
' paths against the application base folder through GetPhysicalPath. X, Y, ScaleX, ScaleY and
' Angle are dependency properties with default 0 that this class stores without reading.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Public Class Mimage
    Inherits UserControl

#Region "依赖属性"
    Public Shared ReadOnly SourceProperty As DependencyProperty = DependencyProperty.Register(NameOf(Source), GetType(String), GetType(Mimage), New PropertyMetadata(AddressOf OnSourcePropertyChanged))
    ''' <summary>
    ''' The default must be a Double literal (0.0) because the property is registered as Double. An
    ''' Integer default would be rejected at registration.
    ''' </summary>
    Public Shared ReadOnly XProperty As DependencyProperty = DependencyProperty.Register(NameOf(X), GetType(Double), GetType(Mimage), New PropertyMetadata(0.0))
    Public Shared ReadOnly YProperty As DependencyProperty = DependencyProperty.Register(NameOf(Y), GetType(Double), GetType(Mimage), New PropertyMetadata(0.0))
    Public Shared ReadOnly ScaleXProperty As DependencyProperty = DependencyProperty.Register(NameOf(ScaleX), GetType(Double), GetType(Mimage), New PropertyMetadata(0.0))
    Public Shared ReadOnly ScaleYProperty As DependencyProperty = DependencyProperty.Register(NameOf(ScaleY), GetType(Double), GetType(Mimage), New PropertyMetadata(0.0))
    Public Shared ReadOnly AngleProperty As DependencyProperty = DependencyProperty.Register(NameOf(Angle), GetType(Double), GetType(Mimage), New PropertyMetadata(0.0))
#End Region

    Public Property Source As String
        Get
            Return GetValue(SourceProperty)
        End Get
        Set(ByVal value As String)
            SetValue(SourceProperty, value)
        End Set
    End Property

    Public Property X As Double
        Get
            Return GetValue(XProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(XProperty, value)
        End Set
    End Property

    Public Property Y As Double
        Get
            Return GetValue(YProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(YProperty, value)
        End Set
    End Property

    Public Property ScaleX As Double
        Get
            Return GetValue(ScaleXProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(ScaleXProperty, value)
        End Set
    End Property

    Public Property ScaleY As Double
        Get
            Return GetValue(ScaleYProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(ScaleYProperty, value)
        End Set
    End Property

    Public Property Angle As Double
        Get
            Return GetValue(AngleProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(AngleProperty, value)
        End Set
    End Property

    Friend ReadOnly Property Image As Image
        Get
            ' Returns Nothing when the template has no PART_IMG. If no template is applied yet,
            ' Template is Nothing and this throws, and the Catch in BindSource absorbs it.
            Return Template.FindName("PART_IMG", Me)
        End Get
    End Property

    Shared Sub New()
        ' Makes WPF look up the default style by this type, and that style supplies the template
        ' holding PART_IMG.
        DefaultStyleKeyProperty.OverrideMetadata(GetType(Mimage), New FrameworkPropertyMetadata(GetType(Mimage)))
    End Sub

    Private Shared Sub OnSourcePropertyChanged(ByVal sender As DependencyObject, ByVal args As DependencyPropertyChangedEventArgs)
        ' TryCast gives Nothing for any other sender. BindSource then fails on img.Source, and its
        ' outer Catch ends the call.
        Mimage.BindSource(TryCast(sender, Mimage))
    End Sub

    Private Shared Sub BindSource(ByVal img As Mimage)
        Try
            ' Source is read now and captured, so each change queues a load of the value it had at
            ' that moment. Queued loads run in order, and the last one sets the final image.
            Dim imgSource As String = img.Source
            ' ApplicationIdle runs the load after higher-priority work such as layout, which gives
            ' the template time to be applied before PART_IMG is looked up.
            img.Dispatcher.BeginInvoke(New Action(Sub()
                                                      Try
                                                          ' Example: "/img/a.png" becomes "img/a.png", which
                                                          ' is not rooted, so it resolves to the application
                                                          ' base folder plus img\a.png. A Nothing Source
                                                          ' throws here, and the image stays unchanged.
                                                          Dim imgPath As String = imgSource.TrimStart(" "c, "/"c, "\"c)
                                                          If Not IO.Path.IsPathRooted(imgPath) Then imgPath = GetPhysicalPath(imgPath)
                                                          Dim bitImg As New BitmapImage()
                                                          bitImg.BeginInit()
                                                          bitImg.UriSource = New Uri(imgPath)
                                                          ' OnLoad reads the whole file during EndInit, so the
                                                          ' file is not kept open after loading.
                                                          bitImg.CacheOption = BitmapCacheOption.OnLoad
                                                          bitImg.EndInit()
                                                          img.Image.Source = bitImg
                                                      Catch

                                                      End Try
                                                  End Sub), Windows.Threading.DispatcherPriority.ApplicationIdle)
        Catch

        End Try

    End Sub

    Public Shared Function GetPhysicalPath(relativePath As String) As String
        ' Example: "~/img/a.png" turns into "\img\a.png" after the replacements, then loses its
        ' leading backslash to become "img\a.png", and is joined to ApplicationBase. Every "~" is
        ' removed, not only a leading one.
        If String.IsNullOrEmpty(relativePath) Then Return String.Empty
        relativePath = relativePath.Replace("/", "\").Replace("~", String.Empty).Replace("~/", String.Empty)
        relativePath = If(relativePath.StartsWith("\"), relativePath.Substring(1, relativePath.Length - 1), relativePath)
        Return IO.Path.Combine(AppDomain.CurrentDomain.SetupInformation.ApplicationBase, relativePath)
    End Function

End Class
