' Holds the template's nested data classes for controls, shadows, basic layout, linkage groups,
' lineage and text, plus shared helpers for numbering controls and starting a background database
' load. Control payloads and text objects pass through Newtonsoft.Json: 控件.数据 holds serialized
' content, 清理矢量 rewrites it for tables, and 转文本 rebuilds a 文本 from a JSON string. The numbering
' helpers read group and row out of each control's 编号 through 数据.取组号 and 数据.取行号, then hand out one
' more than the highest value found on the given page.
Imports System.Windows
Imports System.Windows.Media
Imports CyvoTo
Imports Newtonsoft.Json

Partial Public Class 模板
    Inherits 基件
#Region "公共属性"

    ''' <summary>
    ''' 控件数据
    ''' </summary>
    Public Class 控件
        Public Property 类型 As 模板.控件类型 = 模板.控件类型.未知
        Public Property 名称 As String = ""
        Public Property 锁定 As Boolean = False
        Public Property 自锁 As Boolean = False
        Public Property 隐藏 As Boolean = False
        Public Property Z序 As Integer = 0
        ''' <summary>
        ''' Page index; 新组号 and 新行号 pick out the controls whose 页数 equals their 页 argument.
        ''' </summary>
        Public Property 页数 As Integer = 1
        ''' <summary>
        ''' Packed number from which 数据.取组号 and 数据.取行号 read the group and row used by the numbering
        ''' helpers.
        ''' </summary>
        Public Property 编号 As Long = 0
        Public Property 序号 As Integer = 0
        Public Property 总量 As Integer = 1
        ''' <summary>
        ''' 编号扩展
        ''' </summary>
        ''' <returns></returns>
        Public Property 扩展 As New 页码扩展
        Public Property 坐标 As Point = New Point(0, 0)
        Public Property 数据 As String = ""
        ''' <summary>
        ''' 清理矢量
        ''' </summary>
        Public Sub 清理矢量()
            ' Only the table type is rewritten; every other type leaves 数据 as it is.
            Select Case 类型
                Case 模板.控件类型.表格
                    ' For a table, 数据 is read as 模板.行 JSON, 音画压缩 runs on that object, and the
                    ' result is serialized back into 数据 in place of the original text.
                    Dim TableObj = JsonConvert.DeserializeObject(Of 模板.行)(数据)
                    TableObj.音画压缩()
                    数据 = JsonConvert.SerializeObject(TableObj)
            End Select
        End Sub
    End Class
    ''' <summary>
    ''' 阴影
    ''' </summary>
    Public Class 阴影
        Public Property 角度 As Integer = 0
        Public Property 距离 As Integer = 0
        Public Property 半径 As Integer = 0
        Public Property 透明 As Integer = 20
        Public Property 颜色 As Color = Colors.Black
    End Class

    ''' <summary>
    ''' 基本
    ''' </summary>
    Public Class 基本
        Public Property 标记 As String = ""
        Public Property 相对 As Boolean = True
        Public Property 坐标 As Point = New Point(-1, -1)
        Public Property 尺寸 As Size = New Size(100, 100)
        Public Property 边界 As 基件.锁定边界 = New 基件.锁定边界
        Public Property 行 As Integer = 1
        Public Property 列 As Integer = 1
    End Class

    ''' <summary>
    ''' 关联组
    ''' </summary>
    Public Class 关联组
        Public Property 列表 As New List(Of 关联组.关联)
        ''' <summary>
        ''' Replaces the first entry whose 类型 matches G's, keeping its position in the list, and
        ''' appends G only when no entry matches.
        ''' </summary>
        Public Sub 添加(G As 关联组.关联)
            Dim f = 列表.FindIndex(Function(x) x.类型 = G.类型)
            If f >= 0 Then
                列表(f) = G
            Else
                列表.Add(G)
            End If
        End Sub
        Public Sub 删除(S As String)
            ' Matches on the enum member's name text, for example "文字颜色". Only the first match is
            ' removed, and an unknown name does nothing.
            Dim f = 列表.FindIndex(Function(x) x.类型.ToString = S)
            If f >= 0 Then 列表.RemoveAt(f)
        End Sub
        Public Class 关联
            Public Enum 关联类型
                无 = 0
                输入文本
                文本长度
                文字颜色
                文字字号
                文字字体
                文字字样
                文字透明
                单元底格
                底格颜色
                底格透明
                底格背景
                底格背透
                背色透明
                线框颜色
                线框透明
                外框颜色
                外框透明
                背景颜色
                背景透明
                整体尺寸
                单元尺寸
                坐标矫正
                控件布局
            End Enum
            Public Property 类型 As 关联类型 = 关联类型.无
            Public Property 取值 As Integer = 1
        End Class
        ''' <summary>
        ''' 文本号关联
        ''' </summary>
        ''' <param name="I"></param>
        ''' <returns></returns>
        Public Function 文号(Optional I As Integer = 0) As Integer
            Dim R As Integer = I
            Dim Y As Integer = 列表.FindIndex(Function(g) g.类型 = 关联.关联类型.输入文本)
            If Y >= 0 Then
                Dim G0 = 列表(Y)
                Dim y1 = 列表.FindIndex(Function(g) g.类型 = 关联.关联类型.文本长度)
                If y1 >= 0 Then
                    R = G0.取值 + I
                Else
                    R = G0.取值 + I
                End If
            End If
            Return R
        End Function
        ''' <summary>
        ''' 文本长度关联
        ''' </summary>
        ''' <param name="I"></param>
        ''' <returns></returns>
        Public Function 长度(Optional I As Integer = 0) As Integer
            Dim R As Integer = I
            If 列表.FindIndex(Function(g) g.类型 = 关联.关联类型.输入文本) >= 0 Then
                Dim Y As Integer = 列表.FindIndex(Function(g) g.类型 = 关联.关联类型.文本长度)
                If Y >= 0 Then
                    R = 列表(Y).取值
                End If
            End If
            Return R
        End Function
    End Class
    ''' <summary>
    ''' 谱系
    ''' </summary>
    Public Class 谱系
        Public Property 族谱 As New List(Of 关系)
        ''' <summary>
        ''' Refers to another control by its 编号, together with that control's 辈分 role, which
        ''' defaults to 父.
        ''' </summary>
        Public Class 关系
            Public Property 编号 As Long = 0
            Public Property 身份 As 辈分 = 辈分.父
        End Class
        Public Enum 辈分
            父
            兄
            弟
            子
        End Enum
    End Class
    ''' <summary>
    ''' 文本
    ''' </summary>
    Public Class 文本
        Inherits 基件
        Public Property 总量 As Integer = 1
        Public Property 自动 As Size = New Size(100, 36)

        ''' <summary>
        ''' 字体
        ''' </summary>
        ''' <returns></returns>
        Public Property 字体 As FontFamily = 字体库.楷体
        Public Property 字色 As SolidColorBrush = 颜色.黑色笔刷
        Public Property 类型 As 文本类型 = 文本类型.文本
        Public Property 字样 As 实心字样 = 实心字样.实心字
        Public Property 黑体 As Boolean = False
        Public Property 数字 As 数字类型 = 数字类型.阿拉伯数字
        Public Property 适应 As Boolean = True
        ''' <summary>
        ''' 流式布局
        ''' </summary>
        ''' <returns></returns>
        Public Property 方向 As 流式排列 = 流式排列.左右上下
        Public Property 居中 As 水平布局 = 水平布局.偏左
        Public Property 垂直 As 垂直布局 = 垂直布局.居中

        Public Property 边框 As Thickness = New Thickness(0)
        Public Property 留白 As Thickness = New Thickness(0)
        Public Property 边色 As SolidColorBrush = 颜色.黑色笔刷
        Public Property 边透 As Integer = 100
        Public Property 内容 As String = "新建文本"
        Public Property 卡片 As New Card
        Public Property 水印 As String = ""
        Public Property 字号 As Double = 24
        Public Property 间距 As Point = New Point(0, 0)
        Public Property 占位 As 维度.三维 = New 维度.三维(50, 50, 0)
        Public Property 透明 As Double = 100
        Public Property 背色 As SolidColorBrush = 颜色.白色笔刷
        Public Property 背透 As Double = 0
        Public Property 可见 As Boolean = True
        ''' <summary>
        ''' Copies the text's display settings onto a new Label. Any exception is caught and
        ''' dropped, so the label comes back with only the fields set before the failure. CInt
        ''' rounds 字号 half to even, so 24.5 becomes 24.
        ''' </summary>
        Public Function 转标签() As Label
            转标签 = New Label
            Try
                转标签.Id = 编号
                转标签.Content = 内容
                转标签.FontSize = CInt(字号)
                转标签.FColor = 字色
                转标签.FFont = 字体
                转标签.角度 = CSng(角度)
                转标签.Point = 坐标
                转标签.扩展 = 扩展
                转标签.背透 = 背透
                转标签.背色 = 背色
                转标签.透明 = 透明
                转标签.方向 = 方向
                转标签.尺寸 = 尺寸
                转标签.适应 = 适应
            Catch ex As Exception
            End Try
        End Function
        Public Shared Function 转文本(s As Object) As 文本
            ' If CStr or deserialization throws, a default 文本 is returned in place of the error.
            Try
                转文本 = JsonConvert.DeserializeObject(Of 文本)(CStr(s))
            Catch ex As Exception
                转文本 = New 文本
            End Try
        End Function
    End Class
#End Region

#Region "公共函数"
    ''' <summary>
    ''' Seeding the list with 0 lets Max work when no control is on the page, which yields 1 + 底数.
    ''' With groups 2 and 5 on the page and 底数 0, the result is 6. An exception during the scan is
    ''' logged, and the values gathered up to that point are still used.
    ''' </summary>
    Public Shared Function 新组号(ByVal 库 As List(Of 模板.控件), ByVal 页 As Long, Optional ByVal 底数 As Integer = 0) As Long
        Dim 列表 As New List(Of Long)
        列表.Add(0)
        Try
            库.ForEach(Sub(K As 模板.控件)
                           If K.页数 = 页 Then
                               列表.Add(数据.取组号(K.编号))
                           End If
                       End Sub)
        Catch ex As Exception
            Tlog.写日志(ex)
        End Try
        Return 列表.Max + 1 + 底数
    End Function
    ''' <summary>
    ''' Counts only controls on page 页 that belong to group 组, and returns their highest row plus
    ''' one, for example rows 1 and 3 give 4. There is no exception handling, so a failure reaches
    ''' the caller.
    ''' </summary>
    Public Shared Function 新行号(ByVal 库 As List(Of 模板.控件), ByVal 页 As Long, ByVal 组 As Long) As Long
        Dim 列表 As New List(Of Long)
        列表.Add(0)
        库.ForEach(Sub(K As 模板.控件)
                       If K.页数 = 页 AndAlso 数据.取组号(K.编号) = 组 Then
                           列表.Add(数据.取行号(K.编号))
                       End If
                   End Sub)
        Return 列表.Max + 1
    End Function
    ''' <summary>
    ''' Splits both numbers with 数据.编号, moves only the row from 新编号 into the old number, and
    ''' rebuilds the result with 合成. Every other part of 旧编号 is kept.
    ''' </summary>
    Public Shared Function 换编号(旧编号 As Long, 新编号 As Long) As Long
        Dim D As New 数据.编号(旧编号)
        Dim D1 As New 数据.编号(新编号)
        D.行 = D1.行
        Return D.合成
    End Function
    ''' <summary>
    ''' Each call makes its own Dbconn and passes it the text through 文字. NewLite then runs on a new
    ''' thread, and the method returns without waiting for it.
    ''' </summary>
    Public Shared Sub 音画读库(ByVal 内容 As String)
        Dim G As New Dbconn
        G.文字 = 内容
        Dim T As New System.Threading.Thread(AddressOf G.NewLite)
        T.Start()
    End Sub
#End Region

End Class
