Namespace CyvoTo
    ''' <summary>The element type of the font picker's note list (QuaraLor 系统字体.xaml.vb); no member of it is read.</summary>
    Public Class 字体注释
    End Class
End Namespace
