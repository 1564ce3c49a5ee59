Imports System.IO
Imports CyvoTo

''' <summary>
''' A vector picture on the page (控件类型 矢图): an ED_BOX of 图元类型 矢量 whose path is traced from the
''' picture file 元.首项.原图.图片 (执行矢量化), with the settings of its 采集器.
''' </summary>
Public Class ED_VEC
    Inherits ED_BOX

    ''' <summary>Set while the element is still being drawn out by the mouse.</summary>
    Public Property 新建 As Boolean = False

    Public Overloads Sub 加载(提示 As String)
        元.类型 = 模板.图元.图元类型.矢量
        If 元.路径.Count <= 0 Then 元.路径.Add(New 模板.图元.SVG)
        If 元.首项.原图.数据 = "" AndAlso 元.首项.原图.图片 <> "" Then 执行矢量化(提示)
        加载()
    End Sub

    Public Overloads Sub 画图(拖动 As Boolean, 提示 As String)
        画图(元.尺寸, 拖动)
    End Sub

    ''' <summary>Places and redraws the element; after a new picture (图片) the path is traced anew.</summary>
    Public Overloads Sub 赋值(图片 As Boolean, 提示 As String)
        If 图片 Then 执行矢量化(提示)
        赋值()
    End Sub

    ''' <summary>Redraws after the kind or path of the element changed.</summary>
    Public Sub 新图()
        加载("新图")
    End Sub

    ''' <summary>Traces the picture file into 原图.数据 and redraws; a missing file leaves the path as it is.</summary>
    Public Sub 执行矢量化(提示 As String)
        Dim 源 = 元.首项.原图
        If Not File.Exists(源.图片) Then Return
        Dim 化 As New 矢量化 With {.矢量 = True, .阈值 = 源.采集.阈值, .公差 = 源.采集.公差, .角阈 = 源.采集.角阈, .忽略 = 源.采集.忽略}
        AddHandler 化.返回路径, Sub(p) 源.数据 = p
        Using 图 As New System.Drawing.Bitmap(源.图片)
            化.原片 = 图
            化.生成()
        End Using
        If 源.数据 <> "" Then 画图(元.尺寸)
    End Sub
End Class
