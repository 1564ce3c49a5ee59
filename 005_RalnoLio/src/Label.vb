' Describes one text label: its content, font, colour, position, size, rotation, background and
' visibility. 转模组文本 converts it into a 模板.文本 whose 编号 is built from page 99, group 99, row 999 and
' the label's Id.
Imports System.Windows
Imports System.Windows.Media
Imports CyvoTo
Imports CyvoTo.数据

Public Class Label
    Public Property Id As Int64 = 0
    ''' <summary>
    ''' "RpStr" makes the converted text a page-number text; any other value makes it plain text.
    ''' </summary>
    Public Property Type As String = "InStr"
    Public Property Content As String = ""
    Public Property BackCon As String = ""
    Public Property FontSize As Integer = 24
    Public Property FColor As New SolidColorBrush(Color.FromRgb(0, 0, 0))
    Public Property FFont As New FontFamily("Kaiti")
    Public Property Shuxie As Integer = 0
    ''' <summary>
    ''' A Ran of 0 keeps 角度, 3 gives 90 degrees, and any other value gives -90 degrees.
    ''' </summary>
    Public Property Ran As Integer
    Public Property 角度 As Single = 0
    Public Property Point As Point = New Point(0, 0)
    Public Property PageN As String = ""
    Public Property 方向 As 模板.流式排列 = 模板.流式排列.左右上下
    Public Property 尺寸 As Size = New Size(200, 200)
    Public Property 适应 As Boolean = True
    Public Property 扩展 As New 模板.页码扩展 With {.类型 = 模板.页码扩展.扩展类型.全部页}
    Public Property 透明 As Double = 100
    Public Property 背色 As SolidColorBrush = 颜色.黑色笔刷
    Public Property 背透 As Double = 0
    Public Property Show As Boolean = True
    Public Function 转模组文本() As 模板.文本
        ' This is the same 编号 that 标注.文本编号 builds, so 标注.删除 can find the label by its page text's
        ' 编号.
        Dim _id = New 编号() With {.页 = 99, .组 = 99, .行 = 999, .列 = Id}.合成

        Return New 模板.文本 With {
            .页码 = 99,
            .组号 = 99,
            .行号 = 999,
            .列号 = Id,
            .编号 = _id,
            .扩展 = 扩展,
            .内容 = Content,
            .方向 = 方向,
            .字号 = FontSize,
            .坐标 = Point,
            .水印 = BackCon, .字色 = FColor, .字体 = FFont, .尺寸 = 尺寸, .角度 = If(Ran = 0, 角度, If(Ran = 3, 90, -90)),
            .背透 = 背透, .背色 = 背色, .适应 = 适应,
            .类型 = If(Type = "RpStr", 模板.文本类型.页码, 模板.文本类型.文本),
            .可见 = Show
        }
    End Function
End Class
