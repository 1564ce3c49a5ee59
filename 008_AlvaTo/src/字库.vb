Imports System.Drawing
''' <summary>The fonts of RalnoLio.模板.字库 (拼音, 单笔, M图标, 字体…), plus the glyph record 字形.</summary>
Public Class 字库
    Inherits RalnoLio.模板.字库
    Public Class 字形
        Property 编号 As Integer = -1
        Property 字符 As String = ""
        Property 原图 As Bitmap = Nothing
        Property 位图 As Bitmap = Nothing
        Property 矢量 As String = ""
    End Class

End Class
