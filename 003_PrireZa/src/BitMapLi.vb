' Holds a small and a large Bitmap given to the constructor and exposes them read-only. No code
' here copies or disposes them.
Imports System.Drawing
Public Class BitMapLi
    Public ReadOnly Property SmallBit() As Bitmap
        Get
            Return _SmallBit
        End Get
    End Property
    Public ReadOnly Property LargerBit() As Bitmap
        Get
            Return _LargeBit
        End Get
    End Property
    Dim _SmallBit As Bitmap
    Dim _LargeBit As Bitmap
    Sub New(ByVal m As Bitmap, ByVal l As Bitmap)
        _SmallBit = m
        _LargeBit = l
    End Sub
End Class
