Imports System.Windows
Imports System.Windows.Media
Imports CyvoTo

''' <summary>
''' The page document: what a template sets and what the .ezt files hold as JSON. It takes the
''' members of the older CyvoTo.PageOld (ActiveKey, Type, Style, Paper, Ftyp, Snum, Psize, Pfx, Tool,
''' Shuti, Dige, Shuxie, XYN, Eli, Sli, Csize, Ziyang, Fsize, Content, Font, Padding) and adds the
''' rest the templates set. LTG is the grid's offset on the sheet, handed on as a Point.
''' </summary>
Public Class Page
    Inherits PageOld

    ''' <summary>What the page panel does on its next card rebuild.</summary>
    Public Enum 操作类型
        刷新画面
        不重复加载
    End Enum

    ''' <summary>Which table fields the table setter lets the user edit; 等比 hides its keep-ratio switch.</summary>
    Public Class 参配项
        Public Property 内行 As Boolean = True
        Public Property 外行 As Boolean = True
        Public Property 总行 As Boolean = True
        Public Property 内列 As Boolean = True
        Public Property 外列 As Boolean = True
        Public Property 总列 As Boolean = True
        Public Property 格长 As Boolean = True
        Public Property 格宽 As Boolean = True
        Public Property 外框 As Boolean = True
        Public Property 等比 As Boolean = False
    End Class

    Public Shadows Property LTG As New Point(0, 0)
    Public Property 参配 As New 参配项
    Public Property Pic As New List(Of Bgpic)
    Public Property Cli As New CardLI
    Public Property Sign As New 标注
    Public Property Tcolor As SolidColorBrush = 颜色.黑色笔刷
    Public Property Wop As Integer = 100
    Public Property Dop As Integer = 100
    Public Property Gop As Integer = 100
    Public Property Bihua As Integer = 0
    Public Property ARC As New Size(0, 0)
    Public Property Fenye As 模板.分页类型 = 模板.分页类型.常数分页
    Public Property ChuanTou As Boolean = False
    Public Property ChaiBi As Boolean = False
    Public Property TeShuGe As Boolean = False
    Public Property JianJu As Double = 0
    Public Property Zuju As Double = 0
    Public Property KuangJu As New Thickness(0)
    Public Property WaiKuang As Double = 0
    Public Property UserId As String = ""

    Public Property 名称 As String = ""
    Public Property 定制者 As String = ""
    Public Property 权限 As Integer = 0
    Public Property 外行 As Integer = 1
    Public Property 外列 As Integer = 1
    Public Property 内行 As Integer = 1
    Public Property 内列 As Integer = 1
    Public Property 外框 As New Thickness(0)
    Public Property 内框 As New Thickness(1)
    Public Property 行距 As Double = 0
    Public Property 补位 As Integer = 0
    Public Property 长度 As Integer = 0
    Public Property 起点 As Integer = 0
    Public Property 元素 As 模板.内容类型 = 模板.内容类型.文本
    Public Property 事件 As 模板.单元事件
    Public Property 重复 As 模板.重复类型 = 模板.重复类型.一次
    Public Property 生字条 As New 模板.生字条
    Public Property 矢量区 As New 矢量图区
    Public Property 菜单 As New 右键
    Public Property 模组 As New 模板
End Class
