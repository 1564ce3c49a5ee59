' A templated control that shows an image file named by its Source string in an Image part called
' PART_IMG. Changing Source queues a bitmap load on the dispatcher at ApplicationIdle priority.
' Relative paths are resolved against the application base directory. X, Y, ScaleX, ScaleY and
' Angle are plain dependency properties defaulting to 0, and none has a change callback here. The
' static constructor makes WPF look up a default style keyed by the Mimage type.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Imports System.Windows.Threading

Public Class Mimage
    Inherits UserControl

    ''' <summary>
    ''' Only Source reacts to changes; the other properties are just stored for bindings or the
    ''' template.
    ''' </summary>
    Public Shared ReadOnly SourceProperty As DependencyProperty = DependencyProperty.Register("Source", GetType(String), GetType(Mimage), New PropertyMetadata(New PropertyChangedCallback(AddressOf OnSourcePropertyChanged)))
    Public Shared ReadOnly XProperty As DependencyProperty = DependencyProperty.Register("X", GetType(Double), GetType(Mimage), New PropertyMetadata(0.0R))
    Public Shared ReadOnly YProperty As DependencyProperty = DependencyProperty.Register("Y", GetType(Double), GetType(Mimage), New PropertyMetadata(0.0R))
    Public Shared ReadOnly ScaleXProperty As DependencyProperty = DependencyProperty.Register("ScaleX", GetType(Double), GetType(Mimage), New PropertyMetadata(0.0R))
    Public Shared ReadOnly ScaleYProperty As DependencyProperty = DependencyProperty.Register("ScaleY", GetType(Double), GetType(Mimage), New PropertyMetadata(0.0R))
    Public Shared ReadOnly AngleProperty As DependencyProperty = DependencyProperty.Register("Angle", GetType(Double), GetType(Mimage), New PropertyMetadata(0.0R))

    Public Property Source() As String
        Get
            Return DirectCast(GetValue(SourceProperty), String)
        End Get
        Set(ByVal value As String)
            SetValue(SourceProperty, value)
        End Set
    End Property

    Public Property X() As Double
        Get
            Return DirectCast(GetValue(XProperty), Double)
        End Get
        Set(ByVal value As Double)
            SetValue(XProperty, value)
        End Set
    End Property

    Public Property Y() As Double
        Get
            Return DirectCast(GetValue(YProperty), Double)
        End Get
        Set(ByVal value As Double)
            SetValue(YProperty, value)
        End Set
    End Property

    Public Property ScaleX() As Double
        Get
            Return DirectCast(GetValue(ScaleXProperty), Double)
        End Get
        Set(ByVal value As Double)
            SetValue(ScaleXProperty, value)
        End Set
    End Property

    Public Property ScaleY() As Double
        Get
            Return DirectCast(GetValue(ScaleYProperty), Double)
        End Get
        Set(ByVal value As Double)
            SetValue(ScaleYProperty, value)
        End Set
    End Property

    Public Property Angle() As Double
        Get
            Return DirectCast(GetValue(AngleProperty), Double)
        End Get
        Set(ByVal value As Double)
            SetValue(AngleProperty, value)
        End Set
    End Property

    Friend ReadOnly Property Image() As System.Windows.Controls.Image
        Get
            ' This is Nothing until a template containing PART_IMG has been applied.
            Return DirectCast(Me.Template.FindName("PART_IMG", Me), System.Windows.Controls.Image)
        End Get
    End Property

    Shared Sub New()
        ' Without this override the control would use UserControl's default style instead of one
        ' keyed to Mimage.
        DefaultStyleKeyProperty.OverrideMetadata(GetType(Mimage), New FrameworkPropertyMetadata(GetType(Mimage)))
    End Sub

    Private Shared Sub OnSourcePropertyChanged(ByVal sender As DependencyObject, ByVal args As DependencyPropertyChangedEventArgs)
        BindSource(TryCast(sender, Mimage))
    End Sub

    Private Shared Sub BindSource(ByVal img As Mimage)
        Try
            ' The value is captured now, so each change queues its own load; loads at the same
            ' priority run in order, so the last one applied wins.
            Dim src As String = img.Source
            img.Dispatcher.BeginInvoke(New Action(Sub()
                                                      Try
                                                          ' Leading spaces and slashes are stripped, so "
                                                          ' /img/a.png" becomes "img/a.png".
                                                          Dim path As String = src.TrimStart(New Char() {" "c, "/"c, "\"c})
                                                          If Not System.IO.Path.IsPathRooted(path) Then
                                                              path = GetPhysicalPath(path)
                                                          End If
                                                          Dim bmp As New BitmapImage()
                                                          bmp.BeginInit()
                                                          bmp.UriSource = New Uri(path)
                                                          ' OnLoad reads the whole file during EndInit, so the
                                                          ' file is not held open afterwards.
                                                          bmp.CacheOption = BitmapCacheOption.OnLoad
                                                          bmp.EndInit()
                                                          ' Any failure, such as a missing file, a Nothing
                                                          ' Source or an absent template part, is swallowed
                                                          ' and the previous image stays.
                                                          img.Image.Source = bmp
                                                      Catch ex As Exception
                                                      End Try
                                                  End Sub), DispatcherPriority.ApplicationIdle)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Function GetPhysicalPath(ByVal relativePath As String) As String
        Dim result As String
        ' A Nothing or empty input yields an empty string rather than the base directory.
        If String.IsNullOrEmpty(relativePath) Then
            result = String.Empty
        Else
            ' Slashes become backslashes and every "~" is removed, so "~/img/a.png" becomes
            ' "\img\a.png".
            relativePath = relativePath.Replace("/", "\").Replace("~", String.Empty).Replace("~/", String.Empty)
            ' A single leading backslash is dropped, leaving "img\a.png", so Combine appends it to
            ' the base directory instead of treating it as rooted.
            relativePath = If(relativePath.StartsWith("\"), relativePath.Substring(1, relativePath.Length - 1), relativePath)
            result = System.IO.Path.Combine(AppDomain.CurrentDomain.SetupInformation.ApplicationBase, relativePath)
        End If
        Return result
    End Function

End Class
