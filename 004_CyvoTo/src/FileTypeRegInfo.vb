Namespace CyvoTo
Public Class FileTypeRegInfo
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Sets only ExtendName; the other public fields stay Nothing until assigned.
    ''' </summary>
    Public Sub New(extendName As String)
        Me.ExtendName = extendName
    End Sub
    Public ExtendName As String
    Public Description As String
    Public IconPath As String
    Public ExePath As String
End Class
End Namespace
