' Orders FileInfo objects newest first by comparing y's creation time against x's, so sorting with
' it puts the most recently created file at the front.
Imports System.IO
Namespace CyvoTo
Public Class FileComparer
    Implements IComparer(Of FileInfo)

    Public Function Compare(x As FileInfo, y As FileInfo) As Integer Implements IComparer(Of FileInfo).Compare
        '以创建时间排序的话，调换一下顺序即可实现逆序排序
        Return y.CreationTime.CompareTo(x.CreationTime)
    End Function


End Class
End Namespace
