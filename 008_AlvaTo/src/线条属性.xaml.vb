' Partial class behind a line-properties panel that keeps one drawing element in 元 and fills the
' panel's inputs from it.
Imports System.Windows
Imports CyvoTo
Imports RalnoLio
Partial Public Class 线条属性
    Public Property 模块 As Boolean = True
    Public Property 已加载 As Boolean = False
    Public Event 返回数据(元 As 模板.图元, 对 As 模板.操作对象)
    Public Event 返回指令(指令 As String, 编号 As Long)
    Public Property 元 As New 模板.图元
    ''' <summary>
    ''' Copies the element's coordinate and size as text into the position and size inputs, then the
    ''' line colour and frame transparency of its first path; 路径 must hold at least one entry, or
    ''' reading index 0 fails.
    ''' </summary>
    Public Sub 重载()
        位置.参数 = 元.坐标.ToString
        尺寸.参数 = 元.尺寸.ToString
        线条颜色.选色 = 元.路径(0).线色
        线框透明.输入 = 元.路径(0).线透

    End Sub

    Private Sub 尺寸_返回三维(值 As 维度.三维)

    End Sub

    Private Sub 位置_返回三维(值 As 维度.三维)

    End Sub

    Private Sub 起点_返回三维(值 As 维度.三维)

    End Sub

    Private Sub 节点_返回三维(值 As 维度.三维)

    End Sub

    Private Sub 终点_返回三维(值 As 维度.三维)

    End Sub

    Private Sub 所属页面_返回数据(类型 As String, 数据 As String)

    End Sub
    Private Sub 内容模式_返回选择(数据 As QuaraLor.项目选择.返回数据)

    End Sub
    Private Sub 线条颜色_返回颜色(色 As 颜色.色彩)

    End Sub

    Private Sub 线型_返回数据(类型 As String, 数据 As String)

    End Sub

    Private Sub 线条粗细_返回边框(四 As Thickness)

    End Sub


    Private Sub 线条粗细_返回数据(类型 As String, 数据 As String)

    End Sub

    Private Sub 线框透明_返回数据(类型 As String, 数据 As String)

    End Sub

End Class
