' Holds a region rectangle, a visibility that is Collapsed by default, and a 矢量图 marker.
Imports System.Windows

Public Class 矢量图区
    Public Property 区域 As Rect = New Rect(0, 0, 100, 100)
    Public Property 可见 As Visibility = Visibility.Collapsed
    Public Property 标记 As 矢量图.编号 = 矢量图.编号.S00000000
End Class
