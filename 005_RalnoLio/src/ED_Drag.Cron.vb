Imports System.Windows.Media
Partial Public Class ED_Drag
    ''' <summary>
    ''' The frame's own transform (ED_SVG turns it with its element's 角度).
    ''' </summary>
    Public Property Cron As Transform
        Get
            Return RenderTransform
        End Get
        Set(value As Transform)
            RenderTransform = value
        End Set
    End Property
End Class
