' Isize reads Mbox's rendered size but writes its Width and Height, so a read may lag a write
' until layout.
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Public Class ScrollPanel


    Public Property Isize As System.Windows.Size
        Get
            Return Mbox.RenderSize
        End Get
        Set(ByVal value As System.Windows.Size)
            Mbox.Width = value.Width
            Mbox.Height = value.Height
        End Set

    End Property
End Class
