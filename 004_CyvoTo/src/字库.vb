Imports System.Windows.Media

Namespace CyvoTo
''' <summary>A character and its stroke path text (one "M…Z" run per stroke).</summary>
Public Class Hanzi
    Public Property Han As String = ""
    Public Property Path As String = ""
End Class

''' <summary>Handwritten glyph: the PNG it was read from and its layers of path text.</summary>
Public Class 手写字
    Public Property 图像 As String = ""
    Public Property 矢量 As String = ""
    Public Property 手写库 As New List(Of 手写)
    ''' <summary>One layer: path text and its fill.</summary>
    Public Class 手写
        Public Property 矢量 As String = ""
        Public Property 颜色 As Brush = Brushes.Black
    End Class
End Class

''' <summary>Dot-matrix glyph: the PNG and its data text; 笔划 marks stroke (not whole-character) data.</summary>
Public Class 散点字
    Public Property 图像 As String = ""
    Public Property 数据 As String = ""
    Public Property 笔划 As Boolean = False
End Class

''' <summary>Analysed glyph: the PNG, its data text and the character it belongs to.</summary>
Public Class 解析字
    Public Property 图像 As String = ""
    Public Property 数据 As String = ""
    Public Property 汉字 As String = ""
End Class

''' <summary>Stroke glyph: the PNG and its data text.</summary>
Public Class 笔画字
    Public Property 图像 As String = ""
    Public Property 数据 As String = ""
End Class

''' <summary>Radical glyph; 自带 means the font's own radical character is drawn instead of a path.</summary>
Public Class 部首字
    Public Property 图像 As String = ""
    Public Property 数据 As String = ""
    Public Property 自带 As Boolean = False
End Class

''' <summary>Stroke-motion glyph: the character, its PNG, design size and the list of motions.</summary>
Public Class 笔势字
    Public Property 汉字 As String = ""
    Public Property 图像 As String = ""
    Public Property 数据 As String = ""
    Public Property 笔划 As Boolean = False
    ''' <summary>The size the motions were drawn at (drawn at 字号 / 1024 of the cell).</summary>
    Public Property 字号 As Single = 1024
    Public Property 笔势库 As New List(Of 笔势)
    Public Enum 点类型
        圆点
        虚线
        实线
        曲线
    End Enum
    ''' <summary>One motion: its anchor points and how its dots are drawn.</summary>
    Public Class 笔势
        ''' <summary>Identifies the motion within its list; taken from the clock when it is made.</summary>
        Public Property 编号 As Long = Unix.Ms(0)
        Public Property Points As New List(Of System.Windows.Point)
        ''' <summary>Least gap between dots.</summary>
        Public Property 密度 As Single = 5
        ''' <summary>Dots at equal centre spacing instead of equal gaps.</summary>
        Public Property 圆心等距 As Boolean = False
        ''' <summary>Where along the motion (0–1) the widest dot sits.</summary>
        Public Property 重心 As Single = 0.5
        ''' <summary>Widest dot size.</summary>
        Public Property 重点 As Single = 6
        ''' <summary>Dot size at the ends.</summary>
        Public Property 端点 As Single = 2
        ''' <summary>Which dots are marked: text holding "起点", "重心" and/or "终点".</summary>
        Public Property 关键 As String = ""
        Public Property 点样 As 点类型 = 点类型.圆点
        Public Property 颜色 As Brush = Brushes.Black
        Public Property 缩放 As Single = 1
        Public Property 透明 As Double = 1
        Public Property 箭头 As Boolean = True
        Public Property 锁定 As Boolean = False
    End Class
End Class

''' <summary>One traced curve: a straight segment (起点 to 终点) or a cubic Bézier with two control points.</summary>
Public Class 曲线
    Public Property 起点 As System.Windows.Point
    Public Property 终点 As System.Windows.Point
    Public Property 控制点A As System.Windows.Point
    Public Property 控制点B As System.Windows.Point
    Public Property 类型 As 曲线类型
End Class
End Namespace
