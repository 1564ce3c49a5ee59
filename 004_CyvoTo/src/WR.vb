Namespace CyvoTo
''' <summary>
''' Writes FileValue to FileName (creating its folders) and reads text files back.
''' </summary>
Public Class WR
    Public Property FileName As String = ""
    Public Property FileValue As String = ""
    ''' <summary>Appends FileValue as a line to FileName.</summary>
    Public Sub Append()
        写入(1)
    End Sub
    ''' <summary>Replaces FileName's content with FileValue.</summary>
    Public Sub Create()
        写入(2)
    End Sub
    Private Sub 写入(方式 As Integer)
        Dim 目录 = IO.Path.GetDirectoryName(FileName)
        If 目录 <> "" Then IO.Directory.CreateDirectory(目录)
        Call New Text().writeNewtext(FileName, 方式, FileValue)
    End Sub
    Public Function GetTxt(p As String) As String
        Return New Text().GetTxt(p)
    End Function
    Public Sub CreatNewFile(p As String, v As String)
        FileName = p
        FileValue = v
        Create()
    End Sub
End Class
End Namespace
