' A WPF property panel that edits a single 行 object. Each child editor's callback writes one field
' of 行 and then calls 返回, which hands a record to the shared request object QQ and runs QQ.执行 on a
' new thread. When QQ raises 数据执行 with 可以 true, the panel switches back to the UI dispatcher at
' SystemIdle priority and raises 返回数据 with 操作对象.其他. A few handlers, such as 文字样式, 表格旋转 and 单页字数,
' also raise 返回数据 directly with a specific target. 重载 copies the current 行 back into the editors,
' and the QQ handler is attached only in Loaded.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports Newtonsoft.Json
Imports CyvoTo
Imports CyvoTo.颜色
Imports CyvoTo.维度
Imports RalnoLio
Imports RalnoLio.模板
Imports QuaraLor


Partial Public Class 模块属性
	Public Sub New()

		' 此调用是设计器所必需的。
		InitializeComponent()

	End Sub
#Region "属性事件"
	Public Property 序号 As Integer = 0
	Public Property 已加载 As Boolean = False
	''' <summary>
	''' The edited object. Every handler below writes into it and 重载 reads from it, so assigning a
	''' new 行 redirects all later edits to that object.
	''' </summary>
	Public Property 行 As New 行
	Public Property 对象 As 从属对象 = 0
	''' <summary>
	''' 窗口产生数据需要回传时候的事件
	''' </summary>
	Public Event 返回数据(ByVal 行 As RalnoLio.模板.行, ByVal 对 As RalnoLio.模板.操作对象, ByVal 提示 As String)
	''' <summary>
	''' 窗口产生指令需要回传时候的事件
	''' </summary>
	Public Event 返回指令(ByVal 指令 As String, ByVal 编号 As Long)

#End Region
#Region "从属更改"
	''' <summary>
	''' Template rows (为模) show only the association settings; other rows show the page and
	''' content-mode editors instead. It runs on every visibility change, so it matches whatever 行
	''' is current when the panel appears.
	''' </summary>
	Private Sub 属性切换()
		If 行.为模 Then
			所属页面.Visibility = Visibility.Collapsed
			内容模式.Visibility = Visibility.Collapsed
			关联设置.Visibility = Visibility.Visible
		Else
			所属页面.Visibility = Visibility.Visible
			内容模式.Visibility = Visibility.Visible
			关联设置.Visibility = Visibility.Collapsed
		End If
	End Sub
#End Region
#Region "基本属性"
	Public Sub 位置重载()
		位置.三相 = New 三维(行.坐标.X, 行.坐标.Y, 0)
	End Sub
	''' <summary>
	''' Z is discarded. The boundary is recomputed from the new coordinate and the current size only
	''' for template rows.
	''' </summary>
	Private Sub 位置_返回三维(ByVal 值 As 三维)
		行.坐标 = New Point(值.X, 值.Y)
		If 行.为模 Then
			行.边界.值 = 属性.边界值(Me, 行.坐标, 行.尺寸, 10, "修坐标")
		End If
		返回("位置_返回三维")
	End Sub
	''' <summary>
	''' X becomes the column count and Y the row count. CInt uses banker's rounding, so 2.5 becomes
	''' 2.
	''' </summary>
	Private Sub 行列_返回三维(ByVal 值 As 三维)
		行.行数 = CInt(值.Y)
		行.列数 = CInt(值.X)
		返回("行列_返回三维")
	End Sub
	Private Sub 单元尺寸_返回三维(ByVal 值 As 三维)
		行.尺寸 = New Size(值.X, 值.Y)
		返回("单元尺寸_返回三维")
	End Sub
#End Region
#Region "内容设置"
	''' <summary>
	''' In 单页独立 mode the trimmed text is stored as a 补充页 for the current page through 追加, and 行.内容
	''' is left untouched. The other two modes overwrite 行.内容 and call 内容转音画.
	''' </summary>
	Private Sub 输入_TextChanged(sender As Object, e As TextChangedEventArgs)
		Select Case 行.扩展.模式
			Case 页码扩展.内容模式.内容统一
				行.内容 = 新输入.文字
				行.内容转音画("", 0, 2)
			Case 页码扩展.内容模式.单页独立
				Dim 补 As New 页码扩展.补充页
				补.页码 = 行.扩展.总页.当前
				补.文字 = 新输入.文字.Trim
				补.文字转字卡()
				行.扩展.追加(补)
			Case 页码扩展.内容模式.分页文本
				行.内容 = 新输入.文字
				行.内容转音画("", 0, 2)
		End Select
		返回("输入_TextChanged")
	End Sub
	''' <summary>
	''' Index 0 gives 左右上下 and 1 gives 左起纵向; every other index falls through to 右起纵向.
	''' </summary>
	Private Sub 排列方式_返回选择(数据 As 项目选择.返回数据)
		行.排列 = IIf(数据.单选 = 0, 流式排列.左右上下, IIf(数据.单选 = 1, 流式排列.左起纵向, 流式排列.右起纵向))
		返回("排列方式_返回选择")
	End Sub
	''' <summary>
	''' Only index 0 resets 可调 to "-1". An index outside 0–2 changes nothing but is still reported.
	''' </summary>
	Private Sub 内容类型_返回选择(数据 As 项目选择.返回数据)
		Select Case 数据.单选
			Case 1
				行.重复 = 重复类型.逐字重复
			Case 2
				行.重复 = 重复类型.跟写语汇
			Case 0
				行.可调 = "-1"
				行.重复 = 重复类型.整篇文字
		End Select
		返回("内容类型_返回选择")
	End Sub
	''' <summary>
	''' Only text results are applied; any other result type is ignored and not reported.
	''' </summary>
	Private Sub 单元间距_返回数据(ByVal 类型 As 加载文件.返回类型, ByVal 数据 As String)
		Select Case 类型
			Case 加载文件.返回类型.文本
				行.间距 = 替换.转数字(数据)
				返回("单元间距_返回数据")
		End Select
	End Sub
	Private Sub 外框粗细_返回边框(ByVal 四 As System.Windows.Thickness)
		行.边框 = 四
		返回("外框粗细_返回边框")
	End Sub
	Private Sub 外框间距_返回边框(ByVal 四 As System.Windows.Thickness)
		行.框距 = 四
		返回("外框间距_返回边框")
	End Sub
	Private Sub 边框粗细_返回边框(ByVal 四 As System.Windows.Thickness)
		行.内框 = 四
		返回("边框粗细_返回边框")
	End Sub

	''' <summary>
	''' 色彩组件
	''' </summary>
	Private Sub 例字颜色_返回颜色(色 As 色彩)
		行.默认字色 = New System.Windows.Media.SolidColorBrush(色.色彩)
		返回("例字颜色_返回颜色")
	End Sub
	Private Sub 描字颜色_返回颜色(色 As 色彩)
		行.文字颜色 = New System.Windows.Media.SolidColorBrush(色.色彩)
		返回("描字颜色_返回颜色")
	End Sub
	Private Sub 底格颜色_返回颜色(色 As 色彩)
		行.底格颜色 = New System.Windows.Media.SolidColorBrush(色.色彩)
		返回("底格颜色_返回颜色")
	End Sub
	Private Sub 线框颜色_返回颜色(色 As 色彩)
		行.线框颜色 = New System.Windows.Media.SolidColorBrush(色.色彩)
		返回("线框颜色_返回颜色")
	End Sub
	Private Sub 外框颜色_返回颜色(色 As 色彩)
		行.外框颜色 = New System.Windows.Media.SolidColorBrush(色.色彩)
		返回("外框颜色_返回颜色")
	End Sub
#End Region
#Region "默认设置"
	''' <summary>
	''' Each case notifies listeners immediately with its own target, and then 返回 schedules a
	''' second, delayed notification with 操作对象.其他, so subscribers hear about the change twice.
	''' </summary>
	Private Sub 文字样式_返回选择(数据 As 项目选择.返回数据)
		Select Case 数据.单选
			Case 0
				行.字样 = 实心字样.例字
				RaiseEvent 返回数据(行, 操作对象.文字样式, "文字样式")
			Case 1
				行.字样 = 实心字样.描红
				RaiseEvent 返回数据(行, 操作对象.描红, "文字样式")
			Case 2
				行.字样 = 实心字样.空心
				RaiseEvent 返回数据(行, 操作对象.文字内容, "文字样式")
			Case 3
				行.字样 = 实心字样.解析
				RaiseEvent 返回数据(行, 操作对象.主体内容, "文字样式")
			Case 4
				行.字样 = 实心字样.空白
				RaiseEvent 返回数据(行, 操作对象.单元图片, "文字样式")
		End Select
		返回("文字样式_返回选择")
	End Sub
	''' <summary>
	''' 文字颜色 is reset to 描红笔刷 before the switch, so only "例字" ends up black. An unknown command
	''' still changes the color but sends no report.
	''' </summary>
	Private Sub 文字样式_返回指令(指令 As String)
		行.文字颜色 = 描红笔刷
		Select Case 指令
			Case "例字"
				行.字样 = 实心字样.例字
				行.文字颜色 = 黑色笔刷
				返回("文字样式指令")
			Case "描红"
				行.字样 = 实心字样.描红
				返回("文字样式指令")
			Case "空白"
				行.字样 = 实心字样.空白
				返回("文字样式指令")
			Case "解析"
				行.字样 = 实心字样.解析
				返回("文字样式指令")
			Case "笔势"
				行.字样 = 实心字样.笔势
				返回("文字样式指令")
			Case "空心"
				行.字样 = 实心字样.空心
				返回("文字样式指令")
		End Select
	End Sub
	''' <summary>
	''' The flag is not read. An empty input yields "示例文本"; otherwise the input text is returned as
	''' is.
	''' </summary>
	Private Function 切换文本拼音(文 As Boolean) As String
		Dim 字 As String = 新输入.文字
		Return IIf(字 = "", "示例文本", 字)
	End Function
	''' <summary>
	''' Indices 0–6 follow the same order that 获取类型 maps back, so the two stay in step.
	''' </summary>
	Private Sub 默认类型_返回选择(数据 As 项目选择.返回数据)
		Select Case 数据.单选
			Case 0
				行.元素 = 内容类型.汉字
				行.内容 = 切换文本拼音(True)
			Case 1
				行.元素 = 内容类型.部首
				行.内容 = 切换文本拼音(True)
			Case 2
				行.元素 = 内容类型.拼音
				行.内容 = 切换文本拼音(True)
			Case 3
				行.元素 = 内容类型.字母
				行.内容 = 切换文本拼音(False)
			Case 4
				行.元素 = 内容类型.笔画
				行.内容 = 切换文本拼音(True)
			Case 5
				行.元素 = 内容类型.控笔
				行.内容 = 切换文本拼音(True)
			Case 6
				行.元素 = 内容类型.图片
				行.内容 = 切换文本拼音(True)
		End Select
		返回("默认类型_返回选择")
	End Sub
	''' <summary>
	''' Inverse of the 默认类型 index order. Any unlisted element falls back to 0, the same index as 汉字.
	''' </summary>
	Private Function 获取类型(ByVal 元素 As 内容类型) As Integer
		Select Case 元素
			Case 内容类型.汉字
				Return 0
			Case 内容类型.部首
				Return 1
			Case 内容类型.拼音
				Return 2
			Case 内容类型.字母
				Return 3
			Case 内容类型.笔画
				Return 4
			Case 内容类型.控笔
				Return 5
			Case 内容类型.图片
				Return 6
			Case Else
				Return 0
		End Select
	End Function
	Private Sub 默认底格_返回选择(数据 As 项目选择.返回数据)
	End Sub
	''' <summary>
	''' "更多" opens the DigeSel dialog modally, and its results arrive through 接收指令; it exits without
	''' reporting. "横格" and "线格" share a grid, and "线条" and "横线" both produce "横线". An unknown
	''' command still reports.
	''' </summary>
	Private Sub 默认底格_返回指令(指令 As String)

		Select Case 指令
			Case "更多"
				指令 = "更多底格"
				Dim 更多 As New DigeSel
				更多.版本 = 软件版本.是
				AddHandler 更多.返回指令, AddressOf 接收指令
				更多.ShowDialog()
				Exit Sub
			Case "米字格"
				行.底格 = New DLineS With {.Name = "DL_田米21020_Ge"}
			Case "田字格"
				行.底格 = New DLineS With {.Name = "DL_田字21020_Ge"}
			Case "回字格"
				行.底格 = New DLineS With {.Name = "回字格"}
			Case "拼音格"
				行.底格 = New DLineS With {.Name = "拼音格"}
			Case "四线"
				行.底格 = New DLineS With {.Name = "两线三格"}
			Case "圆格"
				行.底格 = New DLineS With {.Name = "方圆格"}
			Case "方格"
				行.底格 = New DLineS With {.Name = "方格"}
			Case "横格", "线格"
				行.底格 = New DLineS With {.Name = "横格"}
			Case "线条"
				行.底格 = New DLineS With {.Name = "横线"}
			Case "横线"
				行.底格 = New DLineS With {.Name = "横线"}
			Case "纵线"
				行.底格 = New DLineS With {.Name = "纵线"}
		End Select

		返回("默认底格_返回指令")
	End Sub
	''' <summary>
	''' DigeSel and 底格设计器 both report here. 底格尺寸设置 opens the designer, which feeds back into this
	''' same handler. 进入元素 renames the existing 底格, so 行.底格 must already be set. 元素粘贴 deserializes a
	''' whole 行 from JSON but copies only its 底格.
	''' </summary>
	Private Sub 接收指令(指令 As 单元事件, 内容 As 事件内容)
		Select Case 指令
			Case Is = 单元事件.底格尺寸设置
				Dim 底格窗口 As New 底格设计器
				AddHandler 底格窗口.返回指令, AddressOf 接收指令
				底格窗口.关闭 = 窗口关闭.删除
				底格窗口.ShowDialog()
			Case Is = 单元事件.进入元素
				行.底格.Name = 内容.信息
				返回("接收指令")
			Case Is = 单元事件.元素粘贴
				Dim 元素 As 行 = JsonConvert.DeserializeObject(Of 行)(内容.信息)
				行.底格 = 元素.底格
				返回("接收指令")
		End Select
	End Sub
	Private Sub 文字字号_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		Select Case 类型
			Case 加载文件.返回类型.文本
				行.字号 = 替换.转数字(数据)
				返回("文字字号_返回数据")
		End Select
	End Sub
	''' <summary>
	''' The current alpha is kept as a 0–100 value: an alpha of 128 gives 128/255*100 = 50.2, and
	''' CInt makes that 50. Only the hue comes from the picker.
	''' </summary>
	Private Sub 底背透明_返回颜色(色 As 色彩)
		行.背景颜色 = CyvoTo.颜色.笔刷(CInt(行.背景颜色.Color.A / 255 * 100), 色.色彩)
		返回("底背透明_返回颜色")
	End Sub
	''' <summary>
	''' Indices 0–9 follow the same order as the names handled in 背景形式_返回指令.
	''' </summary>
	Private Sub 背景形式_返回选择(数据 As 项目选择.返回数据)
		Select Case 数据.单选
			Case 0
				行.使用背景 = 背景样式.无
			Case 1
				行.使用背景 = 背景样式.全部
			Case 2
				行.使用背景 = 背景样式.交替
			Case 3
				行.使用背景 = 背景样式.反交
			Case 4
				行.使用背景 = 背景样式.首列
			Case 5
				行.使用背景 = 背景样式.奇列
			Case 6
				行.使用背景 = 背景样式.偶列
			Case 7
				行.使用背景 = 背景样式.首行
			Case 8
				行.使用背景 = 背景样式.奇行
			Case 9
				行.使用背景 = 背景样式.偶行
		End Select
		返回("背景形式_返回选择")
	End Sub
	Private Sub 背景形式_返回指令(指令 As String)
		Select Case 指令
			Case "无"
				行.使用背景 = 背景样式.无
			Case "全部"
				行.使用背景 = 背景样式.全部
			Case "交替"
				行.使用背景 = 背景样式.交替
			Case "反交"
				行.使用背景 = 背景样式.反交
			Case "首列"
				行.使用背景 = 背景样式.首列
			Case "奇列"
				行.使用背景 = 背景样式.奇列
			Case "偶列"
				行.使用背景 = 背景样式.偶列
			Case "首行"
				行.使用背景 = 背景样式.首行
			Case "奇行"
				行.使用背景 = 背景样式.奇行
			Case "偶行"
				行.使用背景 = 背景样式.偶行
		End Select
		返回("背景形式_返回指令")
	End Sub
	''' <summary>
	''' Malformed font JSON is written to Trace and swallowed, and no report is sent.
	''' </summary>
	Private Sub 文字字体_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		Try
			Select Case 类型
				Case 加载文件.返回类型.字体
					Dim 字库 As 系统字体.字库 = JsonConvert.DeserializeObject(Of 系统字体.字库)(数据)
					行.字体 = 字库.字体
					返回("文字字体_返回数据")
			End Select
		Catch ex As Exception
			Trace.WriteLine(ex.ToString)
		End Try
	End Sub
#End Region
#Region "关键重载"
	''' <summary>
	''' 与本页相同 and 独立 are mirror images. The first yields 0 when the current page equals the stored
	''' 该页 and 5 otherwise; the second does the reverse. Unlisted types fall back to 1.
	''' </summary>
	Private Function 所属页() As Integer
		Select Case 行.扩展.类型
			Case 页码扩展.扩展类型.与本页相同
				If 行.扩展.总页.当前 = 行.扩展.该页 Then
					Return 0
				Else
					Return 5
				End If
			Case 页码扩展.扩展类型.独立
				If 行.扩展.总页.当前 = 行.扩展.该页 Then
					Return 5
				Else
					Return 0
				End If
			Case 页码扩展.扩展类型.其他页
				Return 1
			Case 页码扩展.扩展类型.奇数页
				Return 2
			Case 页码扩展.扩展类型.偶数页
				Return 3
			Case 页码扩展.扩展类型.自定义页
				Return 4
			Case Else
				Return 1
		End Select
	End Function
	''' <summary>
	''' Only fills the editors and never calls 返回. Grid size is written as columns then rows, so 4
	''' columns and 3 rows give "4,3", and spacing is written as "行距,间距".
	''' </summary>
	Public Sub 重载()
		新输入.文字 = 提取文字()
		位置.参数 = 行.坐标.ToString
		尺寸.参数 = 行.列数 & "," & 行.行数
		单元尺寸.参数 = 行.尺寸.ToString
		文字字号.仅赋值 = 行.字号
		外框粗细.边宽 = 行.边框
		外框间距.边宽 = 行.框距
		自增.参数 = 行.行列.Tostring
		间距.参数 = 行.行距 & "," & 行.间距
		文本长度.仅赋值 = 行.长度
		所属页面.默认 = 所属页()
		内容模式.默认 = IIf(行.扩展.模式 = 页码扩展.内容模式.内容统一, 0, IIf(行.扩展.模式 = 页码扩展.内容模式.单页独立, 1, 2))
		外框透明.默认 = 行.外框透明度
		线框透明.默认 = 行.线框透明度
		文字透明.默认 = 行.文字透明度
		底格透明.默认 = 行.底格透明度
		底格背景.默认 = 行.背景透明
		表格旋转.默认 = 行.角度
		描字颜色.选色 = 行.文字颜色
		底格颜色.选色 = 行.底格颜色
		底背透明.选色 = CyvoTo.颜色.笔刷(行.背景颜色.Color)
		线框颜色.选色 = 行.线框颜色
		外框颜色.选色 = 行.外框颜色
		文字字体.字体 = 行.字体
		停靠规则.选项(属性.边界转换(行.边界))
	End Sub
	Public Sub 修改()
	End Sub

#End Region
	''' <summary>
	''' In 单页独立 mode it takes the first 补充 entry whose 页码 is the current page, or "" if there is
	''' none. The other modes use 行.内容.
	''' </summary>
	Private Function 提取文字() As String
		Dim 文 As String = ""
		If 行.扩展.模式 = 页码扩展.内容模式.单页独立 Then
			Dim i As Integer = 行.扩展.补充.FindIndex(Function(x) x.页码 = 行.扩展.总页.当前)
			If i >= 0 Then
				文 = 行.扩展.补充(i).文字
			Else
				文 = ""
			End If
		Else
			文 = 行.内容
		End If
		Return 文
	End Function
#Region "页码扩展"
	''' <summary>
	''' Whatever the type, 该页 is set to the current page and 页码 to the raw data; 所属页 later compares
	''' against this 该页. An unknown type still updates both fields.
	''' </summary>
	Private Sub 所属页面_返回数据(类型 As String, 数据 As String)
		Select Case 类型
			Case "当前页"
				行.扩展.类型 = 页码扩展.扩展类型.与本页相同
			Case "其他页"
				行.扩展.类型 = 页码扩展.扩展类型.独立
			Case "所有页"
				行.扩展.类型 = 页码扩展.扩展类型.其他页
			Case "奇数页"
				行.扩展.类型 = 页码扩展.扩展类型.奇数页
			Case "偶数页"
				行.扩展.类型 = 页码扩展.扩展类型.偶数页
			Case "自定页"
				行.扩展.类型 = 页码扩展.扩展类型.自定义页
		End Select
		行.扩展.该页 = 行.扩展.总页.当前
		行.扩展.页码 = 数据
		返回("所属页面_返回数据")
	End Sub
	Private Sub 内容模式_返回选择(数据 As 项目选择.返回数据)
	End Sub
	''' <summary>
	''' The input is refilled after the mode change, so the editor shows the text the new mode
	''' reads.
	''' </summary>
	Private Sub 内容模式_返回指令(指令 As String)
		Select Case 指令
			Case "统一"
				行.扩展.模式 = 页码扩展.内容模式.内容统一
			Case "独自"
				行.扩展.模式 = 页码扩展.内容模式.单页独立
			Case "分页"
				行.扩展.模式 = 页码扩展.内容模式.分页文本
		End Select
		新输入.文字 = 提取文字()
		返回("内容模式_返回指令")
	End Sub
#End Region
#Region "特殊操作"
	Public Sub 设置坐标(P As Point)
	End Sub
	''' <summary>
	''' Copies only the row and column counts and refreshes the size editor as Size(columns, rows).
	''' </summary>
	Public Sub 重加载(L As 行)
		行.行数 = L.行数
		行.列数 = L.列数
		尺寸.参数 = New Size(行.列数, 行.行数).ToString
	End Sub
	Private Sub 单元行距_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		行.行距 = 替换.转数字(数据)
		返回("跨行显示_返回数据")
	End Sub
	Private Sub 控件关联_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		Select Case 类型
			Case 加载文件.返回类型.指令
				Select Case 数据
					Case "添加关联"
						RaiseEvent 返回指令("添加关联", 行.编号)
					Case "控件关联"
				End Select
		End Select
	End Sub
	''' <summary>
	''' Multi-select indices 0, 1, 2 and 3 set the left, top, right and bottom edges respectively.
	''' </summary>
	Private Sub 停靠规则_返回选择(数据 As 项目选择.返回数据)
		行.边界.左 = 替换.数字在序列(0, 数据.多选)
		行.边界.上 = 替换.数字在序列(1, 数据.多选)
		行.边界.右 = 替换.数字在序列(2, 数据.多选)
		行.边界.下 = 替换.数字在序列(3, 数据.多选)
		返回("跨行显示_返回数据")
	End Sub
	Private Sub 停靠规则_返回指令(指令 As String)
	End Sub
	Private Sub 外框透明_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		行.外框透明度 = 替换.转数字(数据)
		返回("跨行显示_返回数据")
	End Sub
	Private Sub 文字透明_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		行.文字透明度 = 替换.转数字(数据)
		返回("跨行显示_返回数据")
	End Sub
	Private Sub 底格透明_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		行.底格透明度 = 替换.转数字(数据)
		返回("跨行显示_返回数据")
	End Sub
	''' <summary>
	''' Conversion or brush errors are swallowed, and no report is sent.
	''' </summary>
	Private Sub 底格背景_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		Try
			行.背景颜色 = CyvoTo.颜色.笔刷(替换.转数字(数据), 行.背景颜色.Color)
			返回("跨行显示_返回数据")
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Reports immediately with the 转动 target and skips the delayed path.
	''' </summary>
	Private Sub 表格旋转_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		行.角度 = 替换.转数字(数据)
		RaiseEvent 返回数据(行, 操作对象.转动, "表格旋转")
	End Sub
	Private Sub 线框透明_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		行.线框透明度 = 替换.转数字(数据)
		返回("跨行显示_返回数据")
	End Sub
	''' <summary>
	''' Keeps the input 15 units narrower than the panel. A panel narrower than 15 would give a
	''' negative Width, which WPF rejects; the exception is ignored here.
	''' </summary>
	Private Sub 文字格属性_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
		Try
			新输入.Width = Me.ActualWidth - 15
		Catch ex As Exception

		End Try
	End Sub
	Private Sub 排列方式_返回指令(指令 As String)
		Select Case 指令
			Case "左右上下"
				行.排列 = 流式排列.左右上下
			Case "左起纵向"
				行.排列 = 流式排列.左起纵向
			Case "右起纵向"
				行.排列 = 流式排列.右起纵向
		End Select
		返回("跨行显示_返回数据")
	End Sub
	Private Sub 内容类型_返回指令(指令 As String)
		Select Case 指令
			Case "整篇文字"
				行.可调 = "-1"
				行.重复 = 重复类型.整篇文字
			Case "单字重复"
				行.重复 = 重复类型.单字重复
			Case "例字跟写"
				行.重复 = 重复类型.跟写语汇
		End Select
		返回("跨行显示_返回数据")
	End Sub
	Private Sub 默认类型_返回指令(指令 As String)
		Select Case 指令
			Case "汉字"
				行.元素 = 内容类型.汉字
				行.内容 = 切换文本拼音(True)
			Case "部首"
				行.元素 = 内容类型.部首
				行.内容 = 切换文本拼音(True)
			Case "拼音"
				行.元素 = 内容类型.拼音
				行.内容 = 切换文本拼音(True)
			Case "字母"
				行.元素 = 内容类型.字母
				行.内容 = 切换文本拼音(False)
			Case "笔画"
				行.元素 = 内容类型.笔画
				行.内容 = 切换文本拼音(True)
			Case "控笔"
				行.元素 = 内容类型.控笔
				行.内容 = 切换文本拼音(True)
			Case "图片"
				行.元素 = 内容类型.图片
				行.内容 = 切换文本拼音(True)
		End Select
		返回("跨行显示_返回数据")
	End Sub
	''' <summary>
	''' Same three-way split as 输入_TextChanged, but calls 音画初赋值 instead of 内容转音画.
	''' </summary>
	Private Sub 新输入_文字更改(s As String)
		Select Case 行.扩展.模式
			Case 页码扩展.内容模式.内容统一
				行.内容 = 新输入.文字
				行.音画初赋值()
			Case 页码扩展.内容模式.单页独立
				Dim 补 As New 页码扩展.补充页
				补.页码 = 行.扩展.总页.当前
				补.文字 = 新输入.文字.Trim
				补.文字转字卡()
				行.扩展.追加(补)
			Case 页码扩展.内容模式.分页文本
				行.内容 = 新输入.文字
				行.音画初赋值()
		End Select
		返回("跨行显示_返回数据")
	End Sub
	Private Sub 文字格属性_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
		属性切换()
	End Sub
#End Region
#Region "异步"
	''' <summary>
	''' QQ.CZ is a single shared slot, so each call overwrites the record left by the one before.
	''' Every call starts its own thread running QQ.执行.
	''' </summary>
	Private Sub 返回(数据 As String)
		Dim CZ As New 全局.操作记录
		CZ.操作 = "模块属性返回"
		CZ.编号 = 行.编号
		CZ.数据 = 数据
		QQ.CZ = CZ
		Dim 线程1 As New System.Threading.Thread(AddressOf QQ.执行)
		线程1.Start()
	End Sub
	''' <summary>
	''' Runs on the worker thread. Invoke blocks that thread until the UI thread runs the delegate
	''' at idle priority, and the caller's tag becomes the 提示 of the event.
	''' </summary>
	Private Sub QQ_数据执行(可以 As Boolean, 数据 As String, 目标 As RalnoLio.模板.操作对象)
		If 可以 Then
			Application.Current.Dispatcher.Invoke(DispatcherPriority.SystemIdle, New Action(Sub() 延迟执行(数据)))
		End If
	End Sub
	''' <summary>
	''' Exceptions thrown by subscribers are swallowed here.
	''' </summary>
	Private Sub 延迟执行(Optional 提示 As String = "")
		Try
			RaiseEvent 返回数据(行, 操作对象.其他, 提示)
		Catch ex As Exception

		End Try
	End Sub

	Private Sub 描字透明_返回数据(类型 As String, 数据 As String)
	End Sub

	''' <summary>
	''' The offset is stored as a fraction of the cell width: 20 with a width of 80 gives 0.25. A
	''' width of zero gives Infinity or NaN.
	''' </summary>
	Private Sub 横向校正_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		行.位移 = New Thickness(替换.转数字(数据) / 行.尺寸.Width, 行.位移.Top, 0, 0)
		返回("跨行显示_返回数据")
	End Sub

	Private Sub 纵向矫正_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		行.位移 = New Thickness(行.位移.Left, 替换.转数字(数据) / 行.尺寸.Height, 0, 0)
		返回("跨行显示_返回数据")
	End Sub

	Private Sub 跨行显示_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		行.跨行 = 替换.转数字(数据)
		返回("跨行显示_返回数据")
	End Sub

	Private Sub 单页字数_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		Select Case 类型
			Case 加载文件.返回类型.文本
				行.长度 = 替换.转数字(数据)
				RaiseEvent 返回数据(行, 操作对象.其他, "单页字数")
		End Select
	End Sub
	''' <summary>
	''' Unlike 行列_返回三维, X goes to 行 and Y to 列 here.
	''' </summary>
	Private Sub 自增_返回三维(值 As 三维)
		行.行列.列 = CInt(值.Y)
		行.行列.行 = CInt(值.X)
		返回("自增_返回三维")
	End Sub
	''' <summary>
	''' X is the row spacing and Y the cell spacing, matching the "行距,间距" text written by 重载.
	''' </summary>
	Private Sub 间距_返回三维(值 As 三维)
		行.行距 = 值.X
		行.间距 = 值.Y
		返回("间距_返回三维")
	End Sub
	Private Sub 文本长度_返回数据(类型 As 加载文件.返回类型, 数据 As String)
		Select Case 类型
			Case 加载文件.返回类型.文本
				行.长度 = 替换.转数字(数据)
				RaiseEvent 返回数据(行, 操作对象.其他, "单页字数")
		End Select
	End Sub

	''' <summary>
	''' Removing the handler before adding it keeps a single subscription if Loaded fires again.
	''' Until this runs, the delayed path raises nothing.
	''' </summary>
	Private Sub 模块属性_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		RemoveHandler QQ.数据执行, AddressOf QQ_数据执行
		AddHandler QQ.数据执行, AddressOf QQ_数据执行
		QQ.延时 = 500
	End Sub

	''' <summary>
	''' Shared by every 返回 call and by the 数据执行 handler.
	''' </summary>
	Private QQ As New 全局.请求

	''' <summary>
	''' Keeps the existing alpha as a percentage in the same way as 底背透明_返回颜色.
	''' </summary>
	Private Sub 整体背景_返回颜色(色 As 色彩)
		行.整体背色 = CyvoTo.颜色.笔刷(CInt(行.整体背色.Color.A / 255 * 100), 色.色彩)
		返回("整体背景_返回颜色")
	End Sub

	Private Sub 整体透明_返回数据(类型 As String, 数据 As String)
		行.整体背色 = CyvoTo.颜色.笔刷(替换.转数字(数据), 行.整体背色.Color)
		返回("整体透明_返回数据")
	End Sub

#End Region

End Class
