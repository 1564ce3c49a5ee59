' Handles value events from the position, size, border style, border width, colour and
' transparency controls of a shape settings window. The handler bodies do nothing with the values
' they receive.
Imports CyvoTo.颜色
Imports CyvoTo.维度
Imports RalnoLio.基件
Imports QuaraLor

Public Class 图形设置器
    Private Sub 图形位置_返回三维(值 As 三维) Handles 图形位置.返回三维

    End Sub

    Private Sub 图形尺寸_返回三维(值 As 三维) Handles 图形尺寸.返回三维

    End Sub

    Private Sub 边宽样式_返回选择(数据 As 项目选择.返回数据) Handles 边宽样式.返回选择

    End Sub

    Private Sub 边框粗细_返回数据(类型 As 加载文件.返回类型, 数据 As String) Handles 边框粗细.返回数据

    End Sub

    Private Sub 背景颜色_返回颜色(色 As 色彩) Handles 背景颜色.返回颜色

    End Sub

    ''' <summary>
    ''' No Handles clause hooks this method. 线框颜色's colour event reaches 线框颜色_返回颜色_1.
    ''' </summary>
    Private Sub 线框颜色_返回颜色(色 As 色彩)

    End Sub

    Private Sub 背景透明_返回单值(M As Boolean, V As Single) Handles 背景透明.返回单值

    End Sub

    Private Sub 线框颜色_返回颜色_1(色 As 色彩) Handles 线框颜色.返回颜色

    End Sub

    Private Sub 线框透明_返回单值(M As Boolean, V As Single) Handles 线框透明.返回单值

    End Sub
End Class
