Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' The page's vector figure (its 矢量图区): the figure 编号 names, stretched over the control and
''' drawn in 笔刷 at 透明度 percent. S00000000 is a frame round the area, S00000001 a double frame.
''' 重绘 takes a changed 笔刷 or 透明度 over.
''' </summary>
Public Class 矢量图
    Inherits UserControl

    Public Enum 编号
        S00000000
        S00000001
    End Enum

    Public Property 透明度 As Integer = 100
    Public Property 笔刷 As Brush = Brushes.Black
    Private ReadOnly 图 As New Shapes.Path With {.Stretch = Stretch.Fill, .StrokeThickness = 1}

    Public Sub New()
        Content = 图
    End Sub

    Public Sub 绘制(标记 As 编号)
        Select Case 标记
            Case 编号.S00000001 : 图.Data = Geometry.Parse("M0,0 H100 V100 H0 Z M2,2 H98 V98 H2 Z")
            Case Else : 图.Data = Geometry.Parse("M0,0 H100 V100 H0 Z")
        End Select
        重绘()
    End Sub

    Public Sub 重绘()
        图.Stroke = 笔刷
        图.Opacity = 透明度 / 100
    End Sub
End Class
