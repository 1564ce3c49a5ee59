' Loads the image for a templated Thumb from a path held in the Source dependency property.
' Changing Source, or the control being loaded with a non-empty Source, calls BindSource.
' BindSource queues the load on the dispatcher, turns app-relative paths into paths under the
' application folder through GetPhysicalPath, and puts the bitmap into the template element named
' LogoImg. Fsize, RanVal, PathRan and Text are plain dependency properties with defaults, meant
' for template bindings.
Imports System.Windows, System.Windows.Controls, System.Windows.Controls.Primitives, System.Windows.Input, System.Windows.Media, System.Windows.Media.Imaging, System.Windows.Media.Animation
Imports System.Windows.Shapes, System.ComponentModel, System.Reflection, System.IO
Imports System.IO.Compression, System.Net, System.Text, System.Text.RegularExpressions
Imports System.Windows.Threading


Public Class EThumb
    Inherits Thumb
    Public Shared ReadOnly SourceProperty As DependencyProperty
    Public Shared ReadOnly FsizeProperty As DependencyProperty
    Public Shared ReadOnly RanValProperty As DependencyProperty
    Public Shared ReadOnly PathRanProperty As DependencyProperty
    Public Shared ReadOnly StrProperty As DependencyProperty

    Public Property id As Integer = 0
    Public Property 在页 As String = ""
    Public Property 可视 As Boolean = True

    Shared Sub New()
        ' Every new Source value, Nothing included, goes through OnSourcePropertyChanged to
        ' BindSource. RanVal gets no metadata and so defaults to 0.
        SourceProperty = DependencyProperty.Register("Source", GetType(String), GetType(EThumb), New PropertyMetadata(New PropertyChangedCallback(AddressOf OnSourcePropertyChanged)))
        FsizeProperty = DependencyProperty.Register("Fsize", GetType(Double), GetType(EThumb), New PropertyMetadata(CType(24, Double)))
        RanValProperty = DependencyProperty.Register("RanVal", GetType(Double), GetType(EThumb))
        PathRanProperty = DependencyProperty.Register("PathRan", GetType(Double), GetType(EThumb), New FrameworkPropertyMetadata(CType(0, Double)))
        StrProperty = DependencyProperty.Register("Text", GetType(String), GetType(EThumb), New FrameworkPropertyMetadata("易字帖"))
        'This OverrideMetadata call tells the system that this element wants to provide a style that is different than its base class.
        'This style is defined in themes\generic.xaml
        DefaultStyleKeyProperty.OverrideMetadata(GetType(EThumb), New FrameworkPropertyMetadata(GetType(EThumb)))
    End Sub

    Public Property Source() As String
        Get
            Return DirectCast(GetValue(SourceProperty), String)
        End Get
        Set(ByVal value As String)
            SetValue(SourceProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Each call searches the applied template again for LogoImg, so nothing is cached between
    ''' loads.
    ''' </summary>
    Friend ReadOnly Property Image() As System.Windows.Controls.Image
        Get
            Return CType(MyBase.Template.FindName("LogoImg", Me), System.Windows.Controls.Image)
        End Get
    End Property
    Public Property Fsize() As Double
        Get
            Return DirectCast(GetValue(FsizeProperty), Double)
        End Get
        Set(ByVal value As Double)
            SetValue(FsizeProperty, value)
        End Set
    End Property
    Public Property RanVal() As Double
        Get
            Return DirectCast(GetValue(RanValProperty), Double)
        End Get
        Set(ByVal value As Double)
            SetValue(RanValProperty, value)
        End Set
    End Property

    Public Property PathRan() As Double
        Get
            Return DirectCast(GetValue(PathRanProperty), Double)
        End Get
        Set(ByVal value As Double)
            SetValue(PathRanProperty, value)
        End Set
    End Property
    Public Property Text() As String
        Get
            Return CStr(GetValue(StrProperty))
        End Get
        Set(ByVal value As String)
            SetValue(StrProperty, value)
        End Set
    End Property
    Protected Overrides Sub OnInitialized(ByVal e As EventArgs)
        MyBase.OnInitialized(e)
        AddHandler Me.Loaded, AddressOf FImage_Loaded
    End Sub

    Private Sub FImage_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' In VB, Nothing also equals "", so a Source that was never set skips loading here.
        If Source = "" Then Return
        BindSource(Me)
    End Sub

    Private Shared Sub OnSourcePropertyChanged(ByVal sender As DependencyObject, ByVal args As DependencyPropertyChangedEventArgs)
        BindSource(TryCast(sender, EThumb))
    End Sub

    ''' <summary>
    ''' Source is read now, but the work runs later at ApplicationIdle priority, after pending input
    ''' and layout. Errors inside the lambda are handled in the lambda, so the outer Catch only sees
    ''' errors raised before the work is queued.
    ''' </summary>
    Private Shared Sub BindSource(ByVal img As EThumb)
        Try
            Dim sourceRelativePath = img.Source
            img.Dispatcher.BeginInvoke(CType(Sub()
                                                 Try
                                                     ' Leading spaces and slashes are trimmed, so "
                                                     ' /img/a.png" is treated as the relative
                                                     ' "img/a.png". A rooted path such as C:\a.png is
                                                     ' used unchanged.
                                                     Dim safeRelativePath = sourceRelativePath.TrimStart(" "c, "/"c, "\"c)
                                                     Dim physicalPath = safeRelativePath
                                                     If Not System.IO.Path.IsPathRooted(safeRelativePath) Then
                                                         physicalPath = EThumb.GetPhysicalPath(safeRelativePath)
                                                     End If
                                                     Dim bi As New BitmapImage()
                                                     bi.BeginInit()
                                                     bi.UriSource = New Uri(physicalPath)
                                                     ' OnLoad reads the whole image during EndInit, so
                                                     ' the bitmap does not read the file again
                                                     ' afterwards.
                                                     bi.CacheOption = BitmapCacheOption.OnLoad
                                                     bi.EndInit()
                                                     img.Image.Source = bi
                                                 Catch ex As Exception
                                                     ' If loading the file fails, including when Source
                                                     ' is Nothing, the untrimmed string is tried again as
                                                     ' a relative Uri. A second failure is ignored and
                                                     ' the previous image stays.
                                                     Try
                                                         img.Image.Source = New BitmapImage(New Uri(sourceRelativePath, UriKind.Relative))
                                                     Catch
                                                     End Try
                                                 End Try
                                             End Sub, System.Action), DispatcherPriority.ApplicationIdle)
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves against the application base folder. For example, "~/img/a.png" becomes
    ''' "~\img\a.png", then "\img\a.png" once every "~" is removed, then "img\a.png" after the
    ''' leading backslash is dropped, and is then combined with ApplicationBase. Null or empty input
    ''' returns String.Empty.
    ''' </summary>
    Public Shared Function GetPhysicalPath(ByVal relativePath As String) As String
        If String.IsNullOrEmpty(relativePath) Then Return String.Empty
        relativePath = relativePath.Replace("/", "\").Replace("~", String.Empty).Replace("~/", String.Empty)
        relativePath = If(relativePath.StartsWith("\"), relativePath.Substring(1, relativePath.Length - 1), relativePath)
        Return System.IO.Path.Combine(System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase, relativePath)
    End Function

End Class
