' Plain holder of a point, two strings and an image source.
Imports System.Windows

Public Class 模件
    Public Property 坐标 As New Point(0, 0)
    Public Property 地址 As String = ""
    Public Property 资源 As Media.ImageSource = Nothing
    Public Property 数据 As String = ""
End Class
