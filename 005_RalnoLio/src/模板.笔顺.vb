' Holds the settings of a stroke-order cell block and of a row within a template, plus a small
' paging record. The stroke-order part works out its own size from column and row counts, a
' per-cell size fetched through 关联, gaps and margins. It also routes an incoming Card either into
' its own 笔势 or into a per-page supplement entry, depending on 扩展.模式. The row part only carries
' defaults for layout, colours, opacity and content, and none of its members run logic here.
Imports System.Windows
Imports System.Windows.Media
Imports CyvoTo

Partial Public Class 模板
    Inherits 基件
    '钢笔
    Partial Public Class 笔顺
        Inherits 基件
        Property 框距 As Thickness
        ''' <summary>
        ''' All five opacity settings start at 100, while the brush members have no default and stay
        ''' Nothing until set.
        ''' </summary>
        Property 文字透明度 As Double = 100
        Property 底字透明度 As Double = 100
        Property 底格透明度 As Double = 100
        Property 线框透明度 As Double = 100
        Property 外框透明度 As Double = 100
        Property 例字颜色 As SolidColorBrush
        Property 文字颜色 As SolidColorBrush
        Property 底字颜色 As SolidColorBrush
        Property 底格颜色 As SolidColorBrush
        Property 线框颜色 As SolidColorBrush
        Property 外框颜色 As SolidColorBrush
        Property 单元背景 As SolidColorBrush
        Property 例字 As Boolean
        Property 缩进 As Integer
        Property 长度 As Integer
        Property 补位 As Integer
        Property 可调 As String
        Property 位移 As Thickness
        ''' <summary>
        ''' 附加 and 特殊格 are created with each instance, so they start as empty lists rather than
        ''' Nothing.
        ''' </summary>
        Property 附加 As New List(Of 附加内容)
        Property 特殊格 As New List(Of 特格)
        Property 鼠标 As 鼠标动作
        Property 事件 As 单元事件

        ''' <summary>
        ''' Gaps are counted only between cells: W = cols × (cell width + 间距) − 间距 + left and right
        ''' 框距, so 3 columns of width 50 with 间距 5 and margins of 10 give 3×55−5+20 = 180. Height
        ''' follows the same pattern, with 行距 added per row and one 间距 and one 行距 taken off at the
        ''' end.
        ''' </summary>
        Public Function 长宽(M As Windows.Size) As Windows.Size
            ' The 60×60 fallback is returned when anything inside the Try throws, such as a failed
            ' cell-size lookup.
            Dim W = 60, H = 60
            Try
                ' Zero or negative counts are written back as 1, so calling this changes the
                ' object's own 列数 and 行数, not just the result.
                If 列数 <= 0 Then 列数 = 1
                If 行数 <= 0 Then 行数 = 1
                Dim usize = 关联.提取单元尺寸(尺寸, M)
                W = 列数 * (usize.Width + 间距) - 间距 + 框距.Left + 框距.Right
                H = 行数 * (usize.Height + 间距 + 行距) + 框距.Top + 框距.Bottom - 间距 - 行距
            Catch ex As Exception
            End Try
            Return New Size(W, H)
        End Function
        ''' <summary>
        ''' 单元承接音画
        ''' </summary>
        Public Sub 笔势入音画(C As Card, 序列 As Long)
            ' Only the unit whose 编号 equals the requested sequence takes the card, and every other
            ' unit leaves its state untouched.
            If 编号 = 序列 Then
                ' An exception here (C is Nothing, say) is swallowed.
                Try
                    '笔顺模板暂时只支持单字符输入
                    Select Case 扩展.模式
                        ' In 统一 mode the card's 汉字 is first written into the existing 笔势 object,
                        ' and then 笔势 is replaced by the card's own object.
                        Case 页码扩展.内容模式.统一
                            笔势.汉字 = C.汉字
                            笔势 = C.笔势
                        Case 页码扩展.内容模式.单独
                            ' In 单独 mode the card goes to the supplement entry for the current
                            ' page. With no match it falls to the last entry, and an empty list
                            ' makes Last throw, which the Catch absorbs.
                            Dim i = 扩展.补充.FindIndex(Function(x) x.页码 = 扩展.总页.当前)
                            If i >= 0 Then
                                扩展.补充(i).笔势赋值(C)
                            Else
                                扩展.补充.Last.笔势赋值(C)
                            End If
                        ' 分页 mode, like any unlisted mode, leaves all state unchanged.
                        Case 页码扩展.内容模式.分页
                            '无需
                        Case Else
                    End Select
                Catch ex As Exception
                End Try
            End If
        End Sub
    End Class
    ''' <summary>
    ''' The paging record starts at page 1 of 1, with 5 items per page, under the 常数分页 type.
    ''' </summary>
    Public Class 分页
        Property 总页 As Integer = 1
        Property 当前 As Integer = 1
        Property 单页 As Integer = 5
        Property 类型 As 分页类型 = 分页类型.常数分页
    End Class
    Partial Public Class 行
        Inherits 基件
        Property Id As Int64 = 0
        Property 子项 As New List(Of Int64)
        Property 外行 As Int64 = 1
        Property 文号 As Integer = 0
        Property 顺序 As Integer = 0
        Property 长度 As Integer = 1
        Property 内容 As String = ""
        Property 起点 As Integer = 0
        Property 排列 As 流式排列 = 流式排列.左右上下
        Property 元素 As 内容类型 = 内容类型.文本
        Property 重复 As 重复类型 = 重复类型.一次
        Property 书写 As 书写方向 = 书写方向.横写
        Property 字卡 As 字卡类型 = 字卡类型.音字同步
        Property 附加 As New List(Of 附加内容)
        Property 路径 As String = ""
        ''' <summary>
        ''' Each new row gets its own DLineS grid, preset with this name.
        ''' </summary>
        Property 底格 As New DLineS With {.Name = "DL_田米21020_Ge"}
        Property 内行 As Integer = 1
        Property 内列 As Integer = 1
        Property 列数 As Integer = 1
        Property 行数 As Integer = 1 '从单元中得到的行数，不是自己的
        Property 行列 As New 基础.行列(1, 1)
        Property 跨行 As Integer = 0
        Property 跨列 As Integer = 0
        Property 字号 As Double = 45
        Property 字体 As FontFamily = 字体库.楷体
        Property 间距 As Double = 0
        Property 行距 As Double = 0
        Property 组距 As Double = 0
        Property 框距 As Thickness = New Thickness(0)
        ''' <summary>
        ''' 分组, 锁定 and 可调 are kept as strings, and 可调 holds a comma-separated list that defaults to
        ''' 1,2,3.
        ''' </summary>
        Property 分组 As String = "-1"
        Property 位移 As Thickness = New Thickness(0)
        Property 首行 As Boolean = False
        Property 首列 As Boolean = True
        Property 锁定 As String = "0"
        Property 可调 As String = "1,2,3"
        Property 占位 As New List(Of Integer)
        Property 字样 As 实心字样 = 实心字样.描红字
        ''' <summary>
        ''' Row opacities also start at 100, matching the 笔顺 defaults.
        ''' </summary>
        Property 文字透明度 As Double = 100
        Property 底格透明度 As Double = 100
        Property 线框透明度 As Double = 100
        Property 外框透明度 As Double = 100
        Property 边框 As Thickness = New Thickness(0)
        Property 内框 As Thickness = New Thickness(1)
        Property 默认字色 As SolidColorBrush = 颜色.黑色笔刷
        Property 文字颜色 As SolidColorBrush = 颜色.描红笔刷
        Property 底格颜色 As SolidColorBrush = 颜色.黑色笔刷
        Property 线框颜色 As SolidColorBrush = 颜色.黑色笔刷
        Property 外框颜色 As SolidColorBrush = 颜色.黑色笔刷
        Property 背景颜色 As SolidColorBrush = 颜色.白色笔刷
        Property 整体背色 As SolidColorBrush = 颜色.透明笔刷
        Property 使用背景 As 背景样式 = 背景样式.全否
        Property 特殊格 As New List(Of 特格)
        ''' <summary>
        ''' Each row starts with its own empty list of Card for 音画.
        ''' </summary>
        Property 音画 As New List(Of Card)
        Property 形态 As 笔画形态 = 笔画形态.例字
        Property 叠加 As 叠加形态 = 叠加形态.空白
        Property 循环跨度 As Integer = 1
    End Class
End Class
