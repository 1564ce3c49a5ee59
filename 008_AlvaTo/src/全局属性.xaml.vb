' Lets the user edit one table template row, 行, through the child editor controls, one handler per
' editor. Each handler asks 指令 whether the current template kind (Type plus Sty) allows that edit,
' writes the new value into 行, and calls 返回. 返回 sends an operation record through the shared 请求 QQ
' on a worker thread. The reply handler, attached in Loaded, marshals the reply to the UI thread
' and raises 返回数据. 重载 runs the other way: after its request answers, 执行重载 copies every field of 行
' back into the editors.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports CyvoTo
Imports CyvoTo.维度
Imports CyvoTo.颜色
Imports RalnoLio
Imports RalnoLio.控件
Imports RalnoLio.全局
Imports RalnoLio.模板
Imports RalnoLio.属性
Imports RalnoLio.变换
Imports QuaraLor
Imports QuaraLor.系统字体
Imports Newtonsoft.Json

Public Class 全局属性
	Public Property 已加载 As Boolean = False
	''' <summary>
	''' Type and Sty together decide which edits 指令 refuses; the default "Auto" allows all of them.
	''' </summary>
	Public Property Type As String = "Auto"
	Public Property Sty As String = ""
	Public Property 行 As New 模板.行
	Public Property 执行 As Boolean = True
	Public Property 对象 As 模板.从属对象 = 模板.从属对象.表格
	''' <summary>
	''' Raised from 延迟执行 on the UI thread, where 提示 carries the text that 返回 sent, and raised
	''' directly by 文字字号_返回数据.
	''' </summary>
	Public Event 返回数据(行 As 模板.行, 对 As 操作对象, 提示 As String)
	''' <summary>
	''' Raised by 指令 to show a refusal message as 单元事件.通用文本.
	''' </summary>
	Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)
	''' <summary>
	''' Shared by every 返回 call, which hands its record over through QQ.CZ rather than as an
	''' argument.
	''' </summary>
	Private QQ As New 请求

	Public Sub 位置重载()
		位置.三相 = New CyvoTo.维度.三维(行.坐标.X, 行.坐标.Y)
	End Sub

	''' <summary>
	''' Not gated by 指令. When 行.为模 is set, the boundary is recomputed from the new point. The edit
	''' is reported as 表格位置, not 表格样式.
	''' </summary>
	Private Sub 位置_返回三维(值 As CyvoTo.维度.三维)
		行.坐标 = New Point(值.X, 值.Y)
		If 行.为模 Then
			行.边界.值 = 边界值(Me, 行.坐标, 行.尺寸, 10, "修坐标")
		End If
		返回("位置_返回三维", 操作对象.表格位置)
	End Sub

	Private Sub 行列_返回三维(值 As CyvoTo.维度.三维)
		' Each axis is capped at 50. For example, X = 80 and Y = 12 give 50 rows and 12 columns.
		If 指令("行列值") Then
			行.行数 = CInt(Math.Min(值.X, 50))
			行.列数 = CInt(Math.Min(值.Y, 50))
			返回("行列_返回三维", 操作对象.表格样式)
		End If

	End Sub

	Private Sub 单元尺寸_返回三维(值 As CyvoTo.维度.三维)
		If 指令("单元尺寸") Then
			行.尺寸 = New Size(值.X, 值.Y)
			返回("单元尺寸_返回三维", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 排列方式_返回选择(数据 As 项目选择.返回数据)
		Dim i As Integer = 数据.单选
		If 指令("排列方式") Then
			行.排列 = IIf(i = 0, 流式排列.上下, IIf(i = 1, 流式排列.左起, 流式排列.右起))
			返回("排列方式_返回选择", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 内容类型_返回选择(数据 As 项目选择.返回数据)
		If 指令("内容类型") Then
			' 整篇文字 and 整篇重复 reset 可调 to -1, as the command path does. An index outside 0–3
			' changes nothing but is still reported.
			Select Case 数据.单选
				Case 2
					行.重复 = 重复类型.全文重复
				Case 3
					行.重复 = 重复类型.跟写重复
				Case 1
					行.可调 = -1
					行.重复 = 重复类型.整篇重复
				Case 0
					行.可调 = -1
					行.重复 = 重复类型.整篇文字
			End Select
			返回("内容类型_返回选择", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 单元间距_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		If 指令("单元间距") Then
			Select Case 类型
				' Only text results set the spacing, but the edit is reported for any result type.
				Case 加载文件.返回类型.文本
					行.间距 = CyvoTo.替换.转数字(数据)
			End Select
			返回("单元间距_返回数据", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 外框粗细_返回边框(四 As Thickness)
		If 指令("外框粗细") Then
			行.边框 = 四
			返回("外框粗细_返回边框", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 外框间距_返回边框(四 As Thickness)
		' This edit is reported with empty data text.
		If 指令("外框间距") Then
			行.框距 = 四
			返回("", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 边框粗细_返回边框(四 As Thickness)
		If 指令("边框粗细") Then
			行.内框 = 四
			返回("外框间距_返回边框", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 例字颜色_返回颜色(色 As 色彩)
		If 指令("例字颜色") Then
			行.默认字色 = New SolidColorBrush(色.色彩)
			返回("例字颜色_返回颜色", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 描字颜色_返回颜色(色 As 色彩)
		If 指令("描字颜色") Then
			行.文字颜色 = New SolidColorBrush(色.色彩)
			返回("描字颜色_返回颜色", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 底格颜色_返回颜色(色 As 色彩)
		If 指令("底格颜色") Then
			行.底格颜色 = New SolidColorBrush(色.色彩)
			返回("底格颜色_返回颜色", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 线框颜色_返回颜色(色 As 色彩)
		If 指令("线框颜色") Then
			行.线框颜色 = New SolidColorBrush(色.色彩)
			返回("线框颜色_返回颜色", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 外框颜色_返回颜色(色 As 色彩)
		If 指令("外框颜色") Then
			行.外框颜色 = New SolidColorBrush(色.色彩)
			返回("外框颜色_返回颜色", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 文字样式_返回选择(数据 As 项目选择.返回数据)
		If 指令("文字样式") Then
			' The index path covers only five styles; 描红, 散点 and 笔势 are reachable only through
			' 文字样式_返回指令. An unmatched index or command leaves 字样 unchanged but is still reported.
			Select Case 数据.单选
				Case 0 : 行.字样 = 实心字样.例字
				Case 1 : 行.字样 = 实心字样.描字
				Case 2 : 行.字样 = 实心字样.空心
				Case 3 : 行.字样 = 实心字样.解析
				Case 4 : 行.字样 = 实心字样.空白
			End Select
			返回("文字样式_返回选择", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 文字样式_返回指令(CMD As String)
		If 指令("文字样式") Then
			Select Case CMD
				Case "例字" : 行.字样 = 实心字样.例字
				Case "描红" : 行.字样 = 实心字样.描红
				Case "空白" : 行.字样 = 实心字样.空白
				Case "散点" : 行.字样 = 实心字样.散点
				Case "解析" : 行.字样 = 实心字样.解析
				Case "笔势" : 行.字样 = 实心字样.笔势
				Case "空心" : 行.字样 = 实心字样.空心
			End Select
			返回("文字样式_返回指令", 操作对象.表格样式)
		End If
	End Sub

	''' <summary>
	''' The result comes only from 新输入's text, with □ turned into spaces. Empty text falls back to
	''' "示例文本".
	''' </summary>
	Private Function 切换文本拼音(文 As Boolean) As String
		Dim S As String = 新输入.文字
		S = S.Replace("□", " ")
		Return IIf(S = "", "示例文本", S)
	End Function

	Private Sub 默认类型_返回选择(数据 As 项目选择.返回数据)

	End Sub

	''' <summary>
	''' Maps a content type to its selector index. Any value not listed returns 0, the same index as
	''' 汉文.
	''' </summary>
	Private Function 获取类型(元素 As 模板.内容类型) As Integer
		Select Case 元素
			Case 模板.内容类型.汉文 : Return 0
			Case 模板.内容类型.部首 : Return 1
			Case 模板.内容类型.拼音 : Return 2
			Case 模板.内容类型.字母 : Return 3
			Case 模板.内容类型.扩展 : Return 4
			Case 模板.内容类型.控笔 : Return 5
			Case 模板.内容类型.图片 : Return 6
		End Select
		Return 0
	End Function

	Private Sub 默认底格_返回选择(数据 As 项目选择.返回数据)
	End Sub

	Private Sub 默认底格_返回指令(CMD As String)
		If 指令("默认底格") Then
			' Each name builds a new DLineS grid. Several names share a grid: "横格" and "线格" both
			' give 横格, and "线条" and "横线" both give 横线. An unknown name changes nothing but is
			' still reported.
			Select Case CMD
				Case "米字格" : 行.底格 = New DLineS With {.Name = "米字格"}
				Case "更多"
					' The picker dialog is modal. Its commands go to 接收指令, which reports any grid
					' it changes, so this branch returns without reporting.
					CMD = "更多底格"
					Dim C As New DigeSel With {.版本 = 软件版本.免费版}
					AddHandler C.返回指令, AddressOf 接收指令
					C.ShowDialog()
					Return
				Case "田字格" : 行.底格 = New DLineS With {.Name = "DL_田字21020_Ge"}
				Case "回字格" : 行.底格 = New DLineS With {.Name = "回字格"}
				Case "拼音格" : 行.底格 = New DLineS With {.Name = "拼音格"}
				Case "四线" : 行.底格 = New DLineS With {.Name = "两线三格"}
				Case "圆格" : 行.底格 = New DLineS With {.Name = "方圆格"}
				Case "方格" : 行.底格 = New DLineS With {.Name = "方格"}
				Case "横格", "线格" : 行.底格 = New DLineS With {.Name = "横格"}
				Case "线条" : 行.底格 = New DLineS With {.Name = "横线"}
				Case "横线" : 行.底格 = New DLineS With {.Name = "横线"}
				Case "纵线" : 行.底格 = New DLineS With {.Name = "纵线"}
			End Select
			返回("默认底格_返回指令")
		End If
	End Sub

	''' <summary>
	''' Handles commands from the grid dialogs. The designer is wired back to this same method, so
	''' it can itself rename or load a grid. 载入自定 parses the JSON of a whole 模板.行 but takes only its
	''' 底格.
	''' </summary>
	Private Sub 接收指令(指令 As 单元事件, 内容 As 事件内容)
		Select Case 指令
			Case 单元事件.打开底格设计器
				Dim C As New 底格设计器
				AddHandler C.返回指令, AddressOf 接收指令
				C.关闭 = 窗口关闭.关闭窗口
				C.ShowDialog()
			Case 单元事件.底格改名
				行.底格.Name = 内容.信息
				返回("接收指令")
			Case 单元事件.载入自定
				Dim tb As 模板.行 = JsonConvert.DeserializeObject(Of 模板.行)(内容.信息)
				行.底格 = tb.底格
				返回("接收指令")
		End Select
	End Sub

	''' <summary>
	''' Not gated by 指令. It raises 返回数据 directly, with target 单元内容, so it skips the request round
	''' trip and the modifier-key check in 延迟执行.
	''' </summary>
	Private Sub 文字字号_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		Select Case 类型
			Case 加载文件.返回类型.文本
				行.字号 = CyvoTo.替换.转数字(数据)
				RaiseEvent 返回数据(行, 操作对象.单元内容, "文字字号")
		End Select
	End Sub

	Private Sub 底背透明_返回颜色(色 As 色彩)
		If 指令("底格背景透明") Then
			行.背景颜色 = 颜色.笔刷(行.背景颜色.Color.A / 255 * 100, 色.色彩)
			返回("")
		End If
	End Sub

	Private Sub 背景形式_返回选择(数据 As 项目选择.返回数据)
		If 指令("背景形式") Then
			' Indexes 0–9 follow the same order as the names in 背景形式_返回指令.
			Select Case 数据.单选
				Case 0 : 行.使用背景 = 背景样式.无
				Case 1 : 行.使用背景 = 背景样式.全部
				Case 2 : 行.使用背景 = 背景样式.交替
				Case 3 : 行.使用背景 = 背景样式.反交
				Case 4 : 行.使用背景 = 背景样式.首列
				Case 5 : 行.使用背景 = 背景样式.奇列
				Case 6 : 行.使用背景 = 背景样式.偶列
				Case 7 : 行.使用背景 = 背景样式.首行
				Case 8 : 行.使用背景 = 背景样式.奇行
				Case 9 : 行.使用背景 = 背景样式.偶行
			End Select
			返回("背景形式_返回选择", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 背景形式_返回指令(CMD As String)
		If 指令("背景形式") Then
			Select Case CMD
				Case "无" : 行.使用背景 = 背景样式.无
				Case "全部" : 行.使用背景 = 背景样式.全部
				Case "交替" : 行.使用背景 = 背景样式.交替
				Case "反交" : 行.使用背景 = 背景样式.反交
				Case "首列" : 行.使用背景 = 背景样式.首列
				Case "奇列" : 行.使用背景 = 背景样式.奇列
				Case "偶列" : 行.使用背景 = 背景样式.偶列
				Case "首行" : 行.使用背景 = 背景样式.首行
				Case "奇行" : 行.使用背景 = 背景样式.奇行
				Case "偶行" : 行.使用背景 = 背景样式.偶行
			End Select
			返回("背景形式_返回指令", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 文字字体_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		Try
			Select Case 类型
				Case 加载文件.返回类型.字体
					If 指令("文字字体") Then
						' The data is the JSON of a 字库. A parse failure is caught and traced,
						' leaving 行.字体 unchanged. Under Sty "BhDan", 指令 refuses this edit with its
						' own message.
						Dim tb As 系统字体.字库 = JsonConvert.DeserializeObject(Of 系统字体.字库)(数据)
						行.字体 = tb.字体
						返回("文字字体_返回数据", 操作对象.表格样式)
					End If
			End Select
		Catch ex As Exception
			Trace.WriteLine(ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Uses its own local 请求, not QQ, and runs it on the calling thread. The request's data is 1 or
	''' 0; the reply goes to CZ_数据执行.
	''' </summary>
	Public Sub 重载(Optional 执 As Boolean = True)
		Dim CZ As New 操作记录
		CZ.操作 = "文字格属性返回"
		CZ.编号 = 行.编号
		CZ.数据 = IIf(执, 1, 0)
		Dim QQ As New 请求
		AddHandler QQ.数据执行, AddressOf CZ_数据执行
		QQ.执行(CZ)
	End Sub

	Private Sub CZ_数据执行(可以 As Boolean, 数据 As String, 目标 As 操作对象)
		If 可以 Then
			执行重载(IIf(CDbl(数据) = 0, False, True))
		End If
	End Sub

	''' <summary>
	''' Writes every field of 行 into its editor. 执行 holds the requested value while the editors are
	''' filled and is set back to True at the end.
	''' </summary>
	Private Sub 执行重载(执 As Object)
		执行 = 执
		新输入.文字 = 提取文字()
		位置.参数 = 行.坐标.ToString
		行列.参数 = 行.行数 & "," & 行.列数
		单元尺寸.参数 = 行.尺寸.ToString
		文字字号.仅赋值 = 行.字号
		单元间距.仅赋值 = 行.间距
		单元行距.仅赋值 = 行.行距
		跨行显示.仅赋值 = 行.跨行
		默认类型.默认 = 行.元素
		内容类型.默认 = 行.重复
		外框粗细.边宽 = 行.边框
		外框间距.边宽 = 行.框距
		边框粗细.边宽 = 行.内框
		排列方式.选项(IIf(行.排列 = 流式排列.上下, 0, IIf(行.排列 = 流式排列.左起, 1, 2)))
		外框透明.默认 = 行.外框透明度
		线框透明.默认 = 行.线框透明度
		文字透明.默认 = 行.文字透明度
		底格透明.默认 = 行.底格透明度
		默认底格.默认 = RalnoLio.变换.底格编号(行.底格.Name)
		底格背景.默认 = 行.背景透明
		表格旋转.默认 = 行.角度
		例字颜色.选色 = 行.默认字色
		描字颜色.选色 = 行.文字颜色
		底格颜色.选色 = 行.底格颜色
		底背透明.选色 = 颜色.笔刷(行.背景颜色.Color)
		背景颜色.选色 = 颜色.笔刷(行.整体背色.Color)
		背景透明.默认 = 行.整体背透
		文字样式.默认 = 行.字样
		线框颜色.选色 = 行.线框颜色
		外框颜色.选色 = 行.外框颜色
		文字字体.字体 = 行.字体
		执行 = True
	End Sub

	Public Sub 修改()
	End Sub

	''' <summary>
	''' In 补充 mode, returns the text of the supplement page for the current page, or "" when no such
	''' page exists. Every other mode returns 行.内容.
	''' </summary>
	Private Function 提取文字() As String
		Dim S As String = ""
		If 行.扩展.模式 = 页码扩展.内容模式.补充 Then
			Dim qq As Integer = 行.扩展.补充.FindIndex(Function(x) x.页码 = 行.扩展.总页.当前)
			If qq >= 0 Then S = 行.扩展.补充(qq).文字
		Else
			S = 行.内容
		End If
		Return S
	End Function

	Public Sub 设置坐标(P As Point)
		If 指令("设置坐标") Then
			位置.参数 = P.ToString
			返回("设置坐标", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 单元行距_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		If 指令("单元行距") Then
			行.行距 = CyvoTo.替换.转数字(数据)
			返回("单元行距_返回数据", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 控件关联_返回数据(类型 As 加载文件.返回类型, 数据 As String)

	End Sub

	''' <summary>
	''' Each side is set from whether its number is in the multi-selection: 0 left, 1 top, 2 right,
	''' 3 bottom.
	''' </summary>
	Private Sub 停靠规则_返回选择(数据 As 项目选择.返回数据)
		If 指令("停靠规则") Then
			行.边界.左 = CyvoTo.替换.数字在序列(0, 数据.多选)
			行.边界.上 = CyvoTo.替换.数字在序列(1, 数据.多选)
			行.边界.右 = CyvoTo.替换.数字在序列(2, 数据.多选)
			行.边界.下 = CyvoTo.替换.数字在序列(3, 数据.多选)
			返回("停靠规则_返回选择", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 停靠规则_返回指令(指令 As String)

	End Sub

	Private Sub 外框透明_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		If 指令("外框透明") Then
			行.外框透明度 = CyvoTo.替换.转数字(数据)
			返回("外框透明_返回数据", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 文字透明_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		If 指令("文字透明") Then
			行.文字透明度 = CyvoTo.替换.转数字(数据)
			返回("文字透明_返回数据", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 底格透明_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		If 指令("底格透明") Then
			行.底格透明度 = CyvoTo.替换.转数字(数据)
			返回("底格透明_返回数据", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 底格背景_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		Try
			If 指令("底格背景颜色") Then
				行.背景颜色 = CyvoTo.颜色.笔刷(CyvoTo.替换.转数字(数据), 行.背景颜色.Color)
				返回("底格背景_返回数据", 操作对象.表格样式)
			End If
		Catch ex As Exception
			Trace.WriteLine(ex.ToString)
		End Try
	End Sub

	Private Sub 背景颜色_返回颜色(色 As 色彩)
		If 指令("底格背景透明") Then
			行.整体背色 = 颜色.笔刷(行.整体背色.Color.A / 255 * 100, 色.色彩)
			返回("背景颜色_返回颜色", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 背景透明_返回数据(类型 As String, 数据 As String)
		Try
			If 指令("整体背景颜色") Then
				行.整体背色 = CyvoTo.颜色.笔刷(CyvoTo.替换.转数字(数据), 行.整体背色.Color)
				返回("背景透明_返回数据", 操作对象.表格样式)
			End If
		Catch ex As Exception
			Trace.WriteLine(ex.ToString)
		End Try
	End Sub

	Private Sub 表格旋转_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		If 指令("表格旋转") Then
			行.角度 = CyvoTo.替换.转数字(数据)
			返回("表格旋转_返回数据", 操作对象.表格样式)
		End If
	End Sub

	Public Sub 设置角度(V As Single)
		表格旋转.赋值 = V
	End Sub

	Private Sub 线框透明_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		If 指令("线框透明") Then
			行.线框透明度 = CyvoTo.替换.转数字(数据)
			返回("线框透明_返回数据", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 全局属性_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
		Try
			新输入.Width = Me.ActualWidth - 15
		Catch ex As Exception
		End Try
	End Sub

	Private Sub 排列方式_返回指令(Cmd As String)
		If 指令("排列方式") Then
			Select Case Cmd
				Case "左右上下" : 行.排列 = 流式排列.上下
				Case "左起纵向" : 行.排列 = 流式排列.左起
				Case "右起纵向" : 行.排列 = 流式排列.右起
			End Select
			返回("排列方式_返回指令", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 内容类型_返回指令(Cmd As String)
		If 指令("内容类型") Then
			' "首字重复" exists only on this command path. On the index path, index 2 gives 全文重复
			' instead.
			Select Case Cmd
				Case "整篇文字" : 行.可调 = -1 : 行.重复 = 重复类型.整篇文字
				Case "整篇重复" : 行.可调 = -1 : 行.重复 = 重复类型.整篇重复
				Case "首字重复" : 行.重复 = 重复类型.首字重复
				Case "例字跟写" : 行.重复 = 重复类型.跟写重复
			End Select
			返回("内容类型_返回指令", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 默认类型_返回指令(CMD As String)
		If 指令("默认类型") Then
			Select Case CMD
				' Every type also refills 内容 from the editor text, through 切换文本拼音.
				Case "汉字" : 行.元素 = 模板.内容类型.汉文 : 行.内容 = 切换文本拼音(True)
				Case "部首" : 行.元素 = 模板.内容类型.部首 : 行.内容 = 切换文本拼音(True)
				Case "拼音" : 行.元素 = 模板.内容类型.拼音 : 行.内容 = 切换文本拼音(True)
				Case "字母" : 行.元素 = 模板.内容类型.字母 : 行.内容 = 切换文本拼音(False)
				Case "笔画" : 行.元素 = 模板.内容类型.扩展 : 行.内容 = 切换文本拼音(True)
				Case "控笔" : 行.元素 = 模板.内容类型.控笔 : 行.内容 = 切换文本拼音(True)
				Case "图片" : 行.元素 = 模板.内容类型.图片 : 行.内容 = 切换文本拼音(True)
			End Select
			返回("默认类型_返回指令", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 新输入_文字更改(s As String)
		Dim htext As String = 新输入.文字
		htext = htext.Replace("□", " ")
		' In 补充 mode the trimmed text becomes a supplement page for the current page, converted to
		' cards and appended. 直接 and 渐变 store the untrimmed text. Any other mode stores nothing
		' but still reports.
		Select Case 行.扩展.模式
			Case 页码扩展.内容模式.补充
				Dim bc As New 页码扩展.补充页
				bc.页码 = 行.扩展.总页.当前
				bc.文字 = htext.Trim
				bc.文字转字卡()
				行.扩展.追加(bc)
			Case 页码扩展.内容模式.直接, 页码扩展.内容模式.渐变
				行.内容 = htext
		End Select
		返回("新输入", 操作对象.表格样式)
	End Sub

	Private Sub 全局属性_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		' Removing the handler before adding it keeps exactly one handler when Loaded fires more
		' than once.
		RemoveHandler QQ.数据执行, AddressOf QQ_数据执行
		AddHandler QQ.数据执行, AddressOf QQ_数据执行
	End Sub

	Private Sub 返回(数据 As String, Optional 目标 As 操作对象 = 操作对象.表格样式)
		Dim CZ As New 操作记录
		CZ.操作 = "文字格属性返回"
		CZ.编号 = 行.编号
		CZ.数据 = 数据
		CZ.目标 = 目标
		QQ.CZ = CZ
		' QQ.执行 runs on a new thread, so the UI does not wait for the request.
		Dim T As New System.Threading.Thread(AddressOf QQ.执行)
		T.Start()
	End Sub

	Private Sub QQ_数据执行(可以 As Boolean, 数据 As String, 目标 As 操作对象)
		If 可以 Then
			Dim R As New RunHandler(AddressOf 延迟执行)
			' The reply can arrive off the UI thread. Invoke runs 延迟执行 synchronously on the
			' control's thread, where the keyboard state and the subscribers' UI work belong.
			Dispatcher.Invoke(R, 数据, 目标)
		End If
	End Sub

	Public Delegate Sub RunHandler(数据 As String, 目标 As 操作对象)

	Private Sub 延迟执行(数据 As String, 目标 As 操作对象)
		Try
			' While left Alt or either Shift is held, 行 has already changed, but the change is not
			' announced.
			If Not Keyboard.IsKeyDown(Key.LeftAlt) And Not Keyboard.IsKeyDown(Key.LeftShift) And Not Keyboard.IsKeyDown(Key.RightShift) Then
				RaiseEvent 返回数据(行, 目标, 数据)
			End If
		Catch ex As Exception
			Throw ex
		End Try

	End Sub

	Private Sub 描字透明_返回数据(类型 As String, 数据 As String)

	End Sub

	Private Sub 横向校正_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		If 指令("横向校正") Then
			行.位移 = New Thickness(CyvoTo.替换.转数字(数据) / 行.尺寸.Width, 行.位移.Top, 0, 0)
			返回("横向校正_返回数据", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 纵向矫正_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		If 指令("纵向矫正") Then
			行.位移 = New Thickness(行.位移.Left, CyvoTo.替换.转数字(数据) / 行.尺寸.Height, 0, 0)
			返回("纵向矫正_返回数据", 操作对象.表格样式)
		End If
	End Sub

	Private Sub 跨行显示_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		If 指令("跨行显示") Then
			行.跨行 = CyvoTo.替换.转数字(数据)
			返回(" 跨行显示_返回数据", 操作对象.表格样式)
		End If
	End Sub
	''' <summary>
	''' Returns whether the named edit is allowed for the current Type and Sty. A refusal raises
	''' 返回指令 with a message built from 提示, and the caller then neither changes 行 nor reports. For
	''' example, Type "Rows" with Sty "RowCp2" refuses "单元间距". "Auto" and "HanYin" allow every edit.
	''' </summary>
	Private Function 指令(提示 As String) As Boolean
		Dim 错误 As String = "该模板无法进行" & 提示 & "的操作,您可以利用空白页面进行字帖的自主设计"
		Select Case Type
			Case "Auto", "HanYin"
				Return True
			Case "Rows"
				Select Case Sty
					Case "RowCp2"
						Select Case 提示
							Case "跨行显示", "单元间距"
								RaiseEvent 返回指令(单元事件.通用文本, New 事件内容(50, 错误))
								Return False
							Case Else
								Return True
						End Select
					Case Else

						Select Case 提示
							Case "跨行显示"
								RaiseEvent 返回指令(单元事件.通用文本, New 事件内容(50, 错误))
								Return False

							Case Else
								Return True
						End Select
				End Select
			Case "Wrap"
				Select Case Sty
					Case "GenXie"
						Select Case 提示
							Case "排列方式", "内容类型", "单元间距", "表格旋转", "默认类型", "底格背景", "背景形式"
								RaiseEvent 返回指令(单元事件.通用文本, New 事件内容(50, 错误))
								Return False
							Case Else
								Return True
						End Select
					Case Else
						Return True
				End Select
			Case "SW"
				Select Case 提示
					Case "排列方式", "内容类型", "表格旋转", "默认类型", "跨行显示", "底格背景", "背景形式"
						RaiseEvent 返回指令(单元事件.通用文本, New 事件内容(50, 错误))
						Return False
					Case Else
						Return True
				End Select
			' Any Type not listed above is judged by Sty. The default Sty list refuses the most
			' edits, adding 单元尺寸, 边框粗细 and 外框间距.
			Case Else
				Select Case Sty
					Case "BhDan"
						Select Case 提示
							Case "排列方式", "内容类型", "单元间距", "单元行距", "表格旋转", "默认类型", "跨行显示", "底格背景", "背景形式", "行列值"
								RaiseEvent 返回指令(单元事件.通用文本, New 事件内容(50, 错误))
								Return False
							Case "文字字体"
								RaiseEvent 返回指令(单元事件.通用文本, New 事件内容(50, "笔顺部分的字体无法被更改"))
								Return False
							Case Else
								Return True
						End Select
					Case "TXZYK"
						Select Case 提示
							Case "排列方式", "内容类型", "单元间距", "单元行距", "表格旋转", "默认类型", "跨行显示", "底格背景", "背景形式", "行列值"
								RaiseEvent 返回指令(单元事件.通用文本, New 事件内容(50, 错误))
								Return False
							Case Else
								Return True
						End Select
					Case Else
						Select Case 提示
							Case "排列方式", "内容类型", "单元间距", "单元行距", "表格旋转", "默认类型", "跨行显示", "底格背景", "背景形式", "行列值", "", "单元尺寸", "边框粗细", "外框间距"
								RaiseEvent 返回指令(单元事件.通用文本, New 事件内容(50, 错误))
								Return False
							Case Else
								Return True
						End Select
				End Select
		End Select
	End Function

End Class
