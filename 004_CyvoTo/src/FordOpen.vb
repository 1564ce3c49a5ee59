Namespace CyvoTo
    Public Class FordOpen
        ''' <summary>Opens the file manager with the file or folder at path selected.</summary>
        Public Sub SelectFile(path As String)
            Process.Start("explorer.exe", "/select,""" & path & """")
        End Sub
    End Class
End Namespace
