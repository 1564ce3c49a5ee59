' Implements a WPF settings window for one grid row (a 行). Each control callback writes one field
' of the shared 行 and raises 返回数据 with that same instance and a numeric code, so the listener
' always sees the whole current state. Activated copies 行 back into every control; Closed sends
' the final state with code 0. Layout, border and grid changes use code 1, while text, text colour
' and font changes use 4.
Imports Microsoft.VisualBasic.Devices
Imports CyvoTo.维度
Imports RalnoLio
Imports RalnoLio.模板
Imports QuaraLor
Imports QuaraLor.加载文件
Imports QuaraLor.项目选择.返回数据
Imports QuaraLor.系统字体
Imports Newtonsoft.Json
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports FenmetraControls.HandyControl.Tools.Extension

Public Class 文字格设置器

    ''' <summary>
    ''' Shared state for the window. Callers may replace it before showing the window; Activated
    ''' then reloads the controls from it.
    ''' </summary>
    Public Property 行 As 行 = New 行
    Public Property 对象 As 从属对象 = 0
    Public Event 返回数据(ByVal 行 As 行, ByVal 对 As 操作对象)
    Public Event 返回指令(ByVal 指令 As String)
    ''' <summary>
    ''' Hold whichever text is not in the input box: annotation text for 拼音, plain text for 文本.
    ''' 拼音在输入 records which one the box shows now.
    ''' </summary>
    Private 拼音 As String = ""
    Private 文本 As String = ""
    Private 拼音在输入 As Boolean = False
    Private Sub 文字格设置器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    End Sub

    Private Sub 位置_返回二维(值 As 二维)
        行.坐标 = New Point(值.X, 值.Y)
        RaiseEvent 返回数据(行, 1)
    End Sub

    Private Sub 行列_返回二维(值 As 二维)
        行.行数 = 值.X
        行.列数 = 值.Y
        RaiseEvent 返回数据(行, 1)
    End Sub

    Private Sub 单元尺寸_返回二维(值 As 二维)
        行.尺寸 = New Size(值.X, 值.Y)
        RaiseEvent 返回数据(行, 1)
    End Sub

    Private Sub 输入_TextChanged(sender As Object, e As TextChangedEventArgs)
        行.内容 = 输入.Text
        RaiseEvent 返回数据(行, 4)
    End Sub

    ''' <summary>
    ''' Any choice beyond 0 and 1 falls to 网格. Activated maps it back to index 2.
    ''' </summary>
    Private Sub 排列方式_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Select Case 数据.单选
            Case 0
                行.排列 = 流式排列.水平
            Case 1
                行.排列 = 流式排列.垂直
            Case Else
                行.排列 = 流式排列.网格
        End Select
        RaiseEvent 返回数据(行, 1)
    End Sub

    ''' <summary>
    ''' Choice 1 resets 可调 to "-1" before switching to 可调. Other values leave 重复 unchanged, but the
    ''' event still fires.
    ''' </summary>
    Private Sub 内容类型_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Select Case 数据.单选
            Case 0
                行.重复 = 重复类型.单次
            Case 1
                行.可调 = "-1"
                行.重复 = 重复类型.可调
            Case Else
        End Select
        RaiseEvent 返回数据(行, 4)
    End Sub

    ''' <summary>
    ''' Only the 文本 kind updates 间距. Other kinds are ignored and raise nothing.
    ''' </summary>
    Private Sub 单元间距_返回数据(类型 As 返回类型, 数据 As String)
        Select Case 类型
            Case 0
            Case 1
            Case 2
            Case 返回类型.文本
                行.间距 = CyvoTo.替换.转数字(数据)
                RaiseEvent 返回数据(行, 1)
            Case Else
        End Select
    End Sub

    Private Sub 外框粗细_返回边框(四 As Thickness)
        行.边框 = 四
        RaiseEvent 返回数据(行, 1)
    End Sub

    Private Sub 外框间距_返回边框(四 As Thickness)
        行.框距 = 四
        RaiseEvent 返回数据(行, 1)
    End Sub

    Private Sub 边框粗细_返回边框(四 As Thickness)
        行.内框 = 四
        RaiseEvent 返回数据(行, 1)
    End Sub

    Private Sub 例字颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        行.默认字色 = New SolidColorBrush(色.色彩)
        RaiseEvent 返回数据(行, 4)
    End Sub

    Private Sub 描字颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        行.文字颜色 = New SolidColorBrush(色.色彩)
        RaiseEvent 返回数据(行, 4)
    End Sub

    Private Sub 底格颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        行.底格颜色 = New SolidColorBrush(色.色彩)
        RaiseEvent 返回数据(行, 1)
    End Sub

    Private Sub 线框颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        行.线框颜色 = New SolidColorBrush(色.色彩)
        RaiseEvent 返回数据(行, 1)
    End Sub

    Private Sub 外框颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        行.外框颜色 = New SolidColorBrush(色.色彩)
        RaiseEvent 返回数据(行, 1)
    End Sub

    Private Sub 线框透明_返回单值(M As Boolean, V As Single)
        行.线框透明度 = V
        RaiseEvent 返回数据(行, 1)
    End Sub

    Private Sub 底格透明_返回单值(M As Boolean, V As Single)
        行.底格透明度 = V
        RaiseEvent 返回数据(行, 1)
    End Sub

    Private Sub 文字透明_返回单值(M As Boolean, V As Single)
        行.文字透明度 = V
        RaiseEvent 返回数据(行, 4)
    End Sub

    ''' <summary>
    ''' Updates only 行.角度 and raises no event, so the rotation reaches listeners only with the next
    ''' reported change or on close.
    ''' </summary>
    Private Sub 表格旋转_返回单值(M As Boolean, V As Single)
        行.角度 = V
    End Sub

    ''' <summary>
    ''' Lets the owner set the rotation control from outside, for example to keep it in step with a
    ''' rotation made elsewhere.
    ''' </summary>
    Public Sub 设置角度(V As Single)
        表格旋转.选值 = V
    End Sub

    Private Sub 外框透明_返回单值(M As Boolean, V As Single)
        行.外框透明度 = V
        RaiseEvent 返回数据(行, 1)
    End Sub

    ''' <summary>
    ''' Runs on every activation, not only the first, so changes made to 行 while the window was
    ''' hidden show up when it comes back. The 拼音在输入 flag is re-derived here: it is True only for
    ''' 批注.
    ''' </summary>
    Private Sub 文字格设置器_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        输入.Text = 行.内容
        拼音在输入 = 行.元素 = RalnoLio.模板.内容类型.批注
        位置.参数 = 行.坐标.ToString
        行列.参数 = 行.行数 & "," & 行.列数
        单元尺寸.参数 = 行.尺寸.ToString
        文字字号.默认 = 行.字号
        单元间距.默认 = 行.间距
        外框粗细.边宽 = 行.边框
        外框间距.边宽 = 行.框距
        边框粗细.边宽 = 行.内框
        内容类型.选项(IIf(行.重复 = 重复类型.可调, "1", "0"))
        排列方式.选项(IIf(行.排列 = 流式排列.水平, 0, IIf(行.排列 = 流式排列.垂直, 1, 2)))

        外框透明.选值 = 行.外框透明度
        线框透明.选值 = 行.线框透明度
        文字透明.选值 = 行.文字透明度
        底格透明.选值 = 行.底格透明度
        底格背景.选值 = 行.背景透明
        表格旋转.选值 = 行.角度

        例字颜色.选色 = 行.默认字色
        描字颜色.选色 = 行.文字颜色
        底格颜色.选色 = 行.底格颜色
        底背透明.选色 = CyvoTo.颜色.笔刷(行.背景颜色.Color)
        线框颜色.选色 = 行.线框颜色
        外框颜色.选色 = 行.外框颜色
        文字字体.字体 = 行.字体
    End Sub

    ''' <summary>
    ''' Choices 0 and 1 both give 实心. Values above 3 leave 字样 as it was, but code 4 is still raised.
    ''' </summary>
    Private Sub 文字样式_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Select Case 数据.单选
            Case 0
                行.字样 = 实心字样.实心
            Case 1
                行.字样 = 实心字样.实心
            Case 2
                行.字样 = 实心字样.空白
            Case 3
                行.字样 = 实心字样.空心
        End Select
        RaiseEvent 返回数据(行, 4)
    End Sub

    ''' <summary>
    ''' Each known command hides the window instead of closing it, so Closed and its code 0 do not
    ''' follow. Unknown commands do nothing.
    ''' </summary>
    Private Sub 文字样式_返回指令(指令 As String)
        Select Case 指令
            Case "例字"
                Me.Hide()
                RaiseEvent 返回数据(行, 12)
            Case "描红"
                Me.Hide()
                RaiseEvent 返回数据(行, 13)
            Case "空白"
                Me.Hide()
                RaiseEvent 返回数据(行, 16)
            Case "解析"
                Me.Hide()
                RaiseEvent 返回数据(行, 15)
            Case "空心"
                Me.Hide()
                RaiseEvent 返回数据(行, 14)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' When the side changes, True stores the current input as 拼音 and shows the saved 文本 in
    ''' the input box; False does the reverse. The input box text is returned.
    ''' Each side falls back to a fixed placeholder while nothing is saved, so switching types
    ''' back and forth swaps the two strings.
    ''' </summary>
    Private Function 切换文本拼音(文 As Boolean) As String
        ' A call whose side already matches the box is a no-op that just returns the box text.
        ' Example: for 批注, 拼音在输入 is True, and 切换文本拼音(True) saves the box into 拼音 and shows 文本; a
        ' second True call changes nothing.
        If 文 = 拼音在输入 Then
            If 文 Then
                拼音 = 输入.Text
                输入.Text = IIf(文本 = "", "示例文本", 文本)
            Else
                文本 = 输入.Text
                输入.Text = IIf(拼音 = "", "怎么回事", 拼音)
            End If
            拼音在输入 = Not 文
        End If
        Return 输入.Text
    End Function

    ''' <summary>
    ''' Raises no event itself; swapped text reaches the editor through the input box, and the
    ''' new element only with the next reported change or on close.
    ''' </summary>
    Private Sub 默认类型_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Select Case 数据.单选
            Case 0
                行.元素 = RalnoLio.模板.内容类型.文本
                行.内容 = 切换文本拼音(True)
            Case 1
                行.元素 = RalnoLio.模板.内容类型.文段
                行.内容 = 切换文本拼音(True)
            ' Sets a fixed 内容 without touching the input box or the flag, so the box keeps its old
            ' text and the next swap still works from the side it is on.
            Case 2
                行.元素 = RalnoLio.模板.内容类型.分析
                行.内容 = "问题出在这里"
            Case 3
                行.元素 = RalnoLio.模板.内容类型.批注
                行.内容 = 切换文本拼音(False)
            Case 4
                行.元素 = RalnoLio.模板.内容类型.文框
                行.内容 = 切换文本拼音(True)
            Case 5
                行.元素 = RalnoLio.模板.内容类型.图框
                行.内容 = 切换文本拼音(True)
            Case 6
                行.元素 = RalnoLio.模板.内容类型.底图
                行.内容 = 切换文本拼音(True)
        End Select
    End Sub

    ''' <summary>
    ''' Select Case matches by value, so the order 5-before-3 is harmless. Values outside 0–8 keep
    ''' the old 底格 but still raise code 1.
    ''' </summary>
    Private Sub 默认底格_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Select Case 数据.单选
            Case 0
                行.底格 = New DLineS With {.Name = "米字格"}
            Case 1
                行.底格 = New DLineS With {.Name = "田字格"}
            Case 2
                行.底格 = New DLineS With {.Name = "回字格"}
            Case 5
                行.底格 = New DLineS With {.Name = "方格"}
            Case 3
                行.底格 = New DLineS With {.Name = "拼音格"}
            Case 4
                行.底格 = New DLineS With {.Name = "两线三格"}
            Case 6
                行.底格 = New DLineS With {.Name = "方圆格"}
            Case 7
                行.底格 = New DLineS With {.Name = "线格"}
            Case 8
                行.底格 = New DLineS With {.Name = "线条"}
            Case Else

        End Select
        RaiseEvent 返回数据(行, 1)
    End Sub

    ''' <summary>
    ''' Only "更多" is renamed before forwarding. Every other command goes to the owner as received.
    ''' </summary>
    Private Sub 默认底格_返回指令(指令 As String)
        Select Case 指令
            Case "更多"
                指令 = "更多底格"
        End Select
        RaiseEvent 返回指令(指令)
    End Sub

    ''' <summary>
    ''' Rebuilds the brush from the slider value (truncated to Integer) plus the existing colour.
    ''' 底背透明 does the reverse, keeping the slider value and taking the new colour, so the two
    ''' controls together define 背景颜色.
    ''' </summary>
    Private Sub 底格背景_返回单值(M As Boolean, V As Single)
        行.背景颜色 = CyvoTo.颜色.笔刷(CInt(V), 行.背景颜色.Color)
        RaiseEvent 返回数据(行, 1)
    End Sub

    Private Sub 文字字号_返回数据(类型 As 返回类型, 数据 As String)
        Select Case 类型
            Case 0
            Case 1
            Case 2
            Case 返回类型.文本
                行.字号 = CyvoTo.替换.转数字(数据)
                RaiseEvent 返回数据(行, 4)
            Case Else
        End Select
    End Sub

    Private Sub 文字格设置器_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        RaiseEvent 返回数据(行, 0)
    End Sub

    Private Sub 底背透明_返回颜色(色 As CyvoTo.颜色.色彩)
        行.背景颜色 = CyvoTo.颜色.笔刷(CInt(底格背景.选值), 色.色彩)
        RaiseEvent 返回数据(行, 1)
    End Sub

    ''' <summary>
    ''' Values 0–7 are copied as they are. Anything else keeps 使用背景 unchanged, yet code 17 is still
    ''' raised.
    ''' </summary>
    Private Sub 背景形式_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Select Case 数据.单选
            Case 0
                行.使用背景 = 0
            Case 1
                行.使用背景 = 1
            Case 2
                行.使用背景 = 2
            Case 3
                行.使用背景 = 3
            Case 4
                行.使用背景 = 4
            Case 5
                行.使用背景 = 5
            Case 6
                行.使用背景 = 6
            Case 7
                行.使用背景 = 7
            Case Else
        End Select
        RaiseEvent 返回数据(行, 17)
    End Sub

    Private Sub 背景形式_返回指令(指令 As String)
        Select Case 指令

        End Select
    End Sub

    ''' <summary>
    ''' Expects 数据 to be a JSON 字库 and keeps only its 字体. Malformed JSON or any other exception is
    ''' written to Trace and swallowed, leaving 行.字体 unchanged with no event raised.
    ''' </summary>
    Private Sub 文字字体_返回数据(类型 As 返回类型, 数据 As String)
        Try
            Select Case 类型
                Case 返回类型.字体
                    Dim V As 系统字体.字库 = JsonConvert.DeserializeObject(Of 系统字体.字库)(数据)
                    行.字体 = V.字体
                    RaiseEvent 返回数据(行, 4)
                Case 1
                Case 2
                Case 3
                Case Else
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub 单元尺寸_返回三维(值 As 三维)

    End Sub

    Private Sub 位置_返回三维(值 As 三维)

    End Sub

    Private Sub 行列_返回三维(值 As 三维)

    End Sub


End Class
