' Holds the line settings for a writing grid: outer and inner border thickness, plus the
' visibility of the two guide patterns Mige and Tiange. By default every side has thickness 1 and
' both patterns are Visible, and the four-argument constructor sets all four values at once.
' Thickness is a structure, so reading a property returns a copy, and a changed value must be
' assigned back through the property.
Imports System.Windows
Public Class GridBorder
    Private _waixian As New Thickness(1, 1, 1, 1)
    Private _neixian As New Thickness(1, 1, 1, 1)
    Private _Mige As Visibility = Visibility.Visible
    Private _Tiange As Visibility = Visibility.Visible
    Sub New()

    End Sub
    ''' <summary>
    ''' Arguments in order: outer thickness, inner thickness, Mige visibility, Tiange visibility.
    ''' </summary>
    Sub New(ByVal w As Thickness, ByVal n As Thickness, ByVal m As Visibility, ByVal t As Visibility)
        _waixian = w
        _neixian = n
        _Mige = m
        _Tiange = t
    End Sub
    ''' <summary>
    ''' 外线
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Waixian() As Thickness
        Get
            Return _waixian
        End Get
        Set(ByVal value As Thickness)
            _waixian = value
        End Set
    End Property
    ''' <summary>
    ''' 内线
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Neixin() As Thickness
        Get
            Return _neixian
        End Get
        Set(ByVal value As Thickness)
            _neixian = value
        End Set
    End Property
    ''' <summary>
    ''' 米格显示
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Mige() As Visibility
        Get
            Return _Mige
        End Get
        Set(ByVal value As Visibility)
            _Mige = value
        End Set
    End Property
    ''' <summary>
    ''' 田格显示
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Tiange() As Visibility
        Get
            Return _Tiange
        End Get
        Set(ByVal value As Visibility)
            _Tiange = value
        End Set
    End Property
End Class
