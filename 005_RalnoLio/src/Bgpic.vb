Imports System.Windows
Imports CyvoTo
Imports CyvoTo.数据

Public Class Bgpic
    Public Property Name As String = ""
    Public Property Index As Integer = 0
    Public Property Path As String = ""
    Public Property Size As Size = New Size(100, 100)
    Public Property Scale As Size = New Size(1, 1)
    Public Property XY As Point = New Point(0, 0)
    Public Property 坐标 As Point = New Point(0, 0)
    Public Property Ran As Integer = 0
    Public Property Opc As Double = 100
    Public Property PageN As String = ""
    Public Property 背景 As Boolean = True
    Public Property 模糊 As Single = 0
    Public Property 镜像 As New 镜像(False, False)
    Public Property Show As Boolean = True
    Public Function 转模板图片() As 模板.图片
        ' A hidden picture maps to Collapsed, so it takes no layout space. PageN sets both the
        ' custom page extension and 在页. It undoes 图片.转PAGEPIC, so Opc is the setter's percentage.
        Return New 模板.图片 With {.编号 = 转编号(), .径向 = Index, .图源 = Path, .尺寸 = Size, .缩放 = Scale, .坐标 = 坐标, .角度 = Ran, .透明 = Opc, .扩展 = New 模板.页码扩展 With {.类型 = 模板.页码扩展.扩展类型.自定义, .页码 = PageN}, .在页 = PageN, .背景 = 背景, .模糊 = 模糊, .镜像 = 镜像, .可见 = If(Show, Visibility.Visible, Visibility.Collapsed)}
    End Function
    ''' <summary>
    ''' Name becomes the id when it parses as a Long, e.g. "1024" gives 1024. An empty or
    ''' non-numeric Name falls back to Unix.Ms(0).
    ''' </summary>
    Private Function 转编号()
        Dim str As Long = 1
        Try
            str = CLng(Name)
        Catch ex As Exception
            str = Unix.Ms(0)
        End Try
        Return str
    End Function
End Class
