Imports System.Drawing
Public Class 字库
    Public Class 字形
        Property 编号 As Integer = -1
        Property 字符 As String = ""
        Property 原图 As Bitmap = Nothing
        Property 位图 As Bitmap = Nothing
        Property 矢量 As String = ""
    End Class

End Class
