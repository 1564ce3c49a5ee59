Imports System.Windows.Media

Namespace CyvoTo


''' <summary>
''' Fenmetra declares no members of its own and only encloses the nested Size type.
''' </summary>
Public Class Fenmetra
    ''' <summary>
    ''' Size stores an integer width and height, each starting at 0; the setters accept any value,
    ''' negatives included, without checks.
    ''' </summary>
    Public Class Size
        Private _Width As Integer = 0
        Private _Height As Integer = 0
        Public Property Width() As Integer
            Get
                Return _Width
            End Get
            Set(ByVal Value As Integer)
                _Width = Value
            End Set
        End Property
        Public Property Height() As Integer
            Get
                Return _Height
            End Get
            Set(ByVal Value As Integer)
                _Height = Value
            End Set
        End Property
        Public Sub New(ByVal w As Integer, ByVal h As Integer)
            Me.Width = w
            Me.Height = h
        End Sub
        ''' <summary>
        ''' Declared Overloads, not Overrides, so a call through an Object reference still runs the
        ''' default ToString. Example: New Size(3, 4) gives "3,4".
        ''' </summary>
        Public Overloads Function ToString() As String
            Return Me.Width & "," & Me.Height
        End Function

    End Class
End Class

Public Class FenmetraGeometry
    Private GM As New StreamGeometry()
    ''' <summary>
    ''' These dimensions are Double auto-properties that default to 0, unlike the Integer pair in
    ''' Fenmetra.Size.
    ''' </summary>
    Public Property Width As Double

    Public Property Height As Double
    ''' <summary>
    ''' Btype defaults to 0 and is stored as given, with no range check.
    ''' </summary>
    Public Property Btype As Integer


End Class

End Namespace
