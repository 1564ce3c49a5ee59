Namespace CyvoTo
    ''' <summary>The payload of DragTable.ReBuzi; the callers read no member of it.</summary>
    Public Class Buzi
    End Class
End Namespace
