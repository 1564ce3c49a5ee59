' A WPF property panel that edits one character-grid record held in 行. Each child editor's
' callback writes one field of 行 and then calls 返回, which wraps a tag naming the change in an 操作记录
' and sends it through a 请求. When the request approves, the work is marshalled onto the dispatcher
' and raised as 返回数据 with the whole record. Loading runs the other way: 重载 also goes through a 请求,
' and on approval 执行重载 copies every field of 行 back into the editors. The content mode in 行.扩展
' decides whether typed text lands in 行.内容 or in a supplement entry keyed by the current page.
Imports CyvoTo.消息
Imports CyvoTo.维度
Imports CyvoTo.替换
Imports CyvoTo.颜色
Imports RalnoLio
Imports RalnoLio.全局
Imports RalnoLio.属性
Imports RalnoLio.变换
Imports RalnoLio.模板
Imports RalnoLio.文字格
Imports QuaraLor
Imports QuaraLor.控制
Imports Newtonsoft.Json
Imports System.Printing
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Public Class 文字格属性
  Inherits UserControl
  Public Property 已加载 As Boolean = False
  Public Property 行 As New 行
  ''' <summary>
  ''' 执行重载 sets this to its flag while the editors are refilled, and sets it back to True
  ''' afterwards.
  ''' </summary>
  Public Property 执行 As Boolean = True
  Public Property 对象 As 从属对象 = 0
  ''' <summary>
  ''' Raised from 延迟执行 with the whole record, the target area and the tag string passed to 返回.
  ''' </summary>
  Public Event 返回数据(行 As 行, 对 As 操作对象, 提示 As String)
  ''' <summary>
  ''' Carries a command together with 行.编号. It is raised for "添加关联" and for text-input commands.
  ''' </summary>
  Public Event 返回指令(指令 As String, 编号 As Long)
  ''' <summary>
  ''' Template rows (为模) hide the page-scope and content-mode editors and show the association
  ''' settings instead. This runs on every reload and every visibility change.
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

  ''' <summary>
  ''' Refreshes the position editor from 行.坐标, using only its X and Y.
  ''' </summary>
  Public Sub 位置重载()
    位置.三相 = New 三维(行.坐标.X, 行.坐标.Y)
  End Sub
  ''' <summary>
  ''' Reports with target 位置控制 instead of the default 文字控制.
  ''' </summary>
  Private Sub 位置_返回三维(值 As 三维)
    行.坐标 = New Point(值.X, 值.Y)
    ' For template rows, 边界 is recomputed from the new position and the current size, so the
    ' docking data follows the move.
    If 行.为模 Then
      行.边界.值 = 边界值(Me, 行.坐标, 行.尺寸, 10, "修坐标")
    End If
    返回("位置_返回三维", 操作对象.位置控制)
  End Sub

  ''' <summary>
  ''' X becomes the row count and Y the column count, each capped at 50. For example, an input of
  ''' (80, 12) gives 50 rows and 12 columns.
  ''' </summary>
  Private Sub 行列_返回三维(值 As 三维)
    行.行数 = Math.Min(值.X, 50)
    行.列数 = Math.Min(值.Y, 50)
    返回("行列_返回三维")
  End Sub

  Private Sub 单元尺寸_返回三维(值 As 三维)
    行.尺寸 = New Size(值.X, 值.Y)
    返回("单元尺寸_返回三维")
  End Sub

  ''' <summary>
  ''' Index 0 maps to 左右_上下 and 1 to 左起_纵向. Any other index falls to 右起_纵向, which matches the
  ''' inverse mapping in 执行重载.
  ''' </summary>
  Private Sub 排列方式_返回选择(数据 As 项目选择.返回数据)
    Dim 选 As Integer = 数据.单选
    行.排列 = IIf(选 = 0, 流式排列.左右_上下, IIf(选 = 1, 流式排列.左起_纵向, 流式排列.右起_纵向))
    返回("排列方式_返回选择")
  End Sub

  Private Sub 内容类型_返回选择(数据 As 项目选择.返回数据)
    ' Indexes 0 and 1 also reset 可调 to "-1", while 2 and 3 leave it alone. An index outside 0–3
    ' changes nothing but is still reported.
    Select Case 数据.单选
      Case 2 : 行.重复 = 重复类型.连续换行
      Case 3 : 行.重复 = 重复类型.第二单元
      Case 1 : 行.可调 = "-1" : 行.重复 = 重复类型.整篇重复
      Case 0
        行.可调 = "-1"
        行.重复 = 重复类型.显示整篇
    End Select
    返回("内容类型_返回选择")
  End Sub

  ''' <summary>
  ''' Only text-type returns are applied. Other types are ignored without a 返回.
  ''' </summary>
  Private Sub 单元间距_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    Select Case 类型
      Case 加载文件.返回类型.文本
        行.间距 = 转数字(数据)
        返回("单元间距_返回数据")
    End Select
  End Sub

  Private Sub 外框粗细_返回边框(四 As Thickness)
    行.边框 = 四
    返回("外框粗细_返回边框")
  End Sub

  Private Sub 外框间距_返回边框(四 As Thickness)
    行.框距 = 四
    返回("外框间距_返回边框")
  End Sub

  Private Sub 边框粗细_返回边框(四 As Thickness)
    行.内框 = 四
    返回("边框粗细_返回边框")
  End Sub

  ''' <summary>
  ''' Each of these colour handlers replaces the brush with a new SolidColorBrush of the chosen
  ''' colour.
  ''' </summary>
  Private Sub 例字颜色_返回颜色(色 As 色彩)
    行.默认字色 = New SolidColorBrush(色.色彩)
    返回("例字颜色_返回颜色")
  End Sub

  Private Sub 描字颜色_返回颜色(色 As 色彩)
    行.文字颜色 = New SolidColorBrush(色.色彩)
    返回("描字颜色_返回颜色")
  End Sub

  Private Sub 底格颜色_返回颜色(色 As 色彩)
    行.底格颜色 = New SolidColorBrush(色.色彩)
    返回("底格颜色_返回颜色")
  End Sub

  Private Sub 线框颜色_返回颜色(色 As 色彩)
    行.线框颜色 = New SolidColorBrush(色.色彩)
    返回("线框颜色_返回颜色")
  End Sub

  Private Sub 外框颜色_返回颜色(色 As 色彩)
    行.外框颜色 = New SolidColorBrush(色.色彩)
    返回("外框颜色_返回颜色")
  End Sub

  Private Sub 文字样式_返回选择(数据 As 项目选择.返回数据)
    ' An index outside 0–4 leaves 字样 unchanged but is still reported.
    Select Case 数据.单选
      Case 0 : 行.字样 = 实心字样.例字
      Case 1 : 行.字样 = 实心字样.例红
      Case 2 : 行.字样 = 实心字样.空心
      Case 3 : 行.字样 = 实心字样.描红
      Case 4 : 行.字样 = 实心字样.透明
    End Select
    返回("文字样式_返回选择")
  End Sub

  Private Sub 文字样式_返回指令(指令 As String)
    行.文字颜色 = 描红笔刷
    Select Case 指令
      Case "例字" : 行.字样 = 实心字样.例字
      Case "描红" : 行.字样 = 实心字样.红字
      Case "空白" : 行.字样 = 实心字样.透明
      Case "散点" : 行.字样 = 实心字样.散点
      Case "解析" : 行.字样 = 实心字样.描红
      Case "笔势" : 行.字样 = 实心字样.白描
      Case "空心" : 行.字样 = 实心字样.空心
    End Select
    返回("文字样式")
  End Sub

  ''' <summary>
  ''' The flag is ignored. The result is the current input text, or "示例文本" when that text is empty.
  ''' </summary>
  Private Function 切换文本拼音(文 As Boolean) As String
    Dim 内容 As String = 新输入.文字
    Return IIf(内容 = "", "示例文本", 内容)
  End Function

  Private Sub 默认类型_返回选择(数据 As 项目选择.返回数据)

  End Sub
  ''' <summary>
  ''' Maps a content type to a selector index from 0 to 6. Unlisted types map to 0.
  ''' </summary>
  Private Function 获取类型(元素 As 模板.内容类型) As Integer
    Select Case 元素
      Case 模板.内容类型.汉字 : Return 0
      Case 模板.内容类型.部首 : Return 1
      Case 模板.内容类型.拼音 : Return 2
      Case 模板.内容类型.字母 : Return 3
      Case 模板.内容类型.笔画 : Return 4
      Case 模板.内容类型.控笔 : Return 5
      Case 模板.内容类型.图片 : Return 6
      Case Else : Return 0
    End Select
  End Function
  Private Sub 默认底格_返回选择(数据 As 项目选择.返回数据)

  End Sub
  Private Sub 默认底格_返回指令(指令 As String)
    Select Case 指令
      ' "更多" opens DigeSel modally and wires its commands to 接收指令. It returns without 返回, because
      ' any change arrives later through 接收指令.
      Case "更多"
        指令 = "更多底格"
        Dim 底设 As New DigeSel With {.版本 = CyvoTo.软件版本.分发}
        AddHandler 底设.返回指令, AddressOf 接收指令
        底设.ShowDialog()
        Return
      Case "米字格" : 行.底格 = New DLineS With {.Name = "DL_田米21020_Ge"}
      Case "田字格" : 行.底格 = New DLineS With {.Name = "DL_田字21020_Ge"}
      Case "回字格" : 行.底格 = New DLineS With {.Name = "回字格"}
      Case "拼音格" : 行.底格 = New DLineS With {.Name = "拼音格"}
      Case "四线" : 行.底格 = New DLineS With {.Name = "两线三格"}
      Case "圆格" : 行.底格 = New DLineS With {.Name = "方圆格"}
      Case "方格" : 行.底格 = New DLineS With {.Name = "方格"}
      Case "横格" : 行.底格 = New DLineS With {.Name = "横格"}
      ' Some commands share a grid name: "横格" and "线格" both give 横格, and "线条" and "横线" both give
      ' 横线.
      Case "线格" : 行.底格 = New DLineS With {.Name = "横格"}
      Case "线条" : 行.底格 = New DLineS With {.Name = "横线"}
      Case "横线" : 行.底格 = New DLineS With {.Name = "横线"}
      Case "纵线" : 行.底格 = New DLineS With {.Name = "纵线"}
    End Select
    返回("默认底格_返回指令")
  End Sub
  ''' <summary>
  ''' 底格设计 opens a designer that is wired back to this same handler and hidden on close, with no 返回.
  ''' 底格增设 deserializes a whole 行 from JSON but keeps only its 底格. 底格名称 renames the current 底格 in
  ''' place.
  ''' </summary>
  Private Sub 接收指令(指令 As 单元事件, 内容 As 事件内容)
    Select Case 指令
      Case 单元事件.底格设计 : Dim Tsel As New 底格设计器
        AddHandler Tsel.返回指令, AddressOf 接收指令
        Tsel.关闭 = 窗口关闭.隐藏 : Tsel.ShowDialog()
      Case 单元事件.底格增设 : Dim 读值 As 行 = JsonConvert.DeserializeObject(Of 行)(内容.信息)
        行.底格 = 读值.底格 : 返回("接收指令")
      Case 单元事件.底格名称 : 行.底格.Name = 内容.信息 : 返回("接收指令")
    End Select
  End Sub

  Private Sub 文字字号_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    Select Case 类型
      Case 加载文件.返回类型.文本
        行.字号 = 转数字(数据)
        返回("文字字号")
    End Select
  End Sub

  ''' <summary>
  ''' The existing alpha is converted to a percent and passed back, so picking a colour keeps the
  ''' transparency. For example, A = 128 gives 128/255*100 ≈ 50.2.
  ''' </summary>
  Private Sub 底背透明_返回颜色(色 As 色彩)
    行.背景颜色 = 笔刷(行.背景颜色.Color.A / 255 * 100, 色.色彩)
    返回("底背透明")
  End Sub

  Private Sub 背景形式_返回选择(数据 As 项目选择.返回数据)
    ' Indexes 0–9 map in order to the ten background styles. Any other index is still reported.
    Select Case 数据.单选
      Case 0 : 行.使用背景 = 背景样式.均无
      Case 1 : 行.使用背景 = 背景样式.均满
      Case 2 : 行.使用背景 = 背景样式.交替
      Case 3 : 行.使用背景 = 背景样式.反差
      Case 4 : 行.使用背景 = 背景样式.首列
      Case 5 : 行.使用背景 = 背景样式.奇列
      Case 6 : 行.使用背景 = 背景样式.偶列
      Case 7 : 行.使用背景 = 背景样式.首行
      Case 8 : 行.使用背景 = 背景样式.奇行
      Case 9 : 行.使用背景 = 背景样式.偶行
    End Select
    返回("背景形式=选择")
  End Sub

  Private Sub 背景形式_返回指令(指令 As String)
    Select Case 指令
      Case "无" : 行.使用背景 = 背景样式.均无
      Case "全部" : 行.使用背景 = 背景样式.均满
      Case "交替" : 行.使用背景 = 背景样式.交替
      Case "反交" : 行.使用背景 = 背景样式.反差
      Case "首列" : 行.使用背景 = 背景样式.首列
      Case "奇列" : 行.使用背景 = 背景样式.奇列
      Case "偶列" : 行.使用背景 = 背景样式.偶列
      Case "首行" : 行.使用背景 = 背景样式.首行
      Case "奇行" : 行.使用背景 = 背景样式.奇行
      Case "偶行" : 行.使用背景 = 背景样式.偶行
    End Select
    返回("背景形式==指令")
  End Sub

  ''' <summary>
  ''' The font editor returns JSON for a 系统字体.字库, and only its 字体 is kept. A parse failure is
  ''' written to the trace, and nothing is reported.
  ''' </summary>
  Private Sub 文字字体_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    Try
      Select Case 类型
        Case 加载文件.返回类型.字体
          Dim 读值 As 系统字体.字库 = JsonConvert.DeserializeObject(Of 系统字体.字库)(数据)
          行.字体 = 读值.字体
          返回("文字字体")
      End Select
    Catch ex As Exception
      Trace.WriteLine(ex.ToString)
    End Try
  End Sub

  ''' <summary>
  ''' Editors are not refilled directly. The flag travels as 1 or 0 in 操作记录.数据, and 执行重载 runs only
  ''' when the request answers 可以.
  ''' </summary>
  Public Sub 重载(Optional 执 As Boolean = True)
    Dim CZ As New 操作记录 : CZ.操作 = "文字格属性返回" : CZ.编号 = 行.编号 : CZ.数据 = IIf(执, 1, 0)
    Dim QQ As New 请求 : AddHandler QQ.数据执行, AddressOf CZ_数据执行
    QQ.执行(CZ)
  End Sub
  Private Sub CZ_数据执行(可以 As Boolean, 数据 As String, 目标 As 操作对象)
    If 可以 Then
      ' A 数据 of 0 becomes False, and any other value becomes True.
      Dim 执 As Boolean = IIf(数据 = 0, False, True)
      执行重载(执)
    End If
  End Sub
  ''' <summary>
  ''' 属性切换 runs first so that visibility matches the record before refilling. 所属页() may rewrite
  ''' 行.扩展.类型 as a side effect. The content mode maps 统一 to 0, 分开 to 1 and anything else to 2.
  ''' </summary>
  Private Sub 执行重载(执)
    执行 = 执
    属性切换()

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
    所属页面.默认 = 所属页()
    内容模式.默认 = IIf(行.扩展.模式 = 页码扩展.内容模式.统一, 0, IIf(行.扩展.模式 = 页码扩展.内容模式.分开, 1, 2))
    排列方式.选项(IIf(行.排列 = 流式排列.左右_上下, 0, IIf(行.排列 = 流式排列.左起_纵向, 1, 2)))

    外框透明.默认 = 行.外框透明度
    线框透明.默认 = 行.线框透明度
    文字透明.默认 = 行.文字透明度
    底格透明.默认 = 行.底格透明度
    默认底格.默认 = 底格编号(行.底格.Name)
    底格背景.默认 = CInt(行.背景颜色.Color.A / 255 * 100)

    背景颜色.选色 = 笔刷(行.整体背色.Color)
    背景透明.默认 = CInt(行.整体背色.Color.A / 255 * 100)

    背景形式.默认 = 行.使用背景
    表格旋转.默认 = 行.角度
    例字颜色.选色 = 行.默认字色
    描字颜色.选色 = 行.文字颜色
    底格颜色.选色 = 行.底格颜色
    底背透明.选色 = 笔刷(行.背景颜色.Color)

    线框颜色.选色 = 行.线框颜色
    外框颜色.选色 = 行.外框颜色
    文字字体.字体 = 行.字体
    停靠规则.选项(边界转换(行.边界))
    执行 = True
  End Sub
  Public Sub 修改()
  End Sub
  ''' <summary>
  ''' In 分开 mode, text comes from the supplement entry whose 页码 equals the current page. For
  ''' example, with the current page at 3 and entries for pages 1 and 3, entry 3's text is used. If
  ''' no entry matches, the result is empty. Other modes use 行.内容.
  ''' </summary>
  Private Function 提取文字() As String
    Dim 内容 As String = ""
    If 行.扩展.模式 = 页码扩展.内容模式.分开 Then
      Trace.WriteLine("行.扩展.总页.当前====" & 行.扩展.总页.当前)
      Dim O As Integer = 行.扩展.补充.FindIndex(Function(x) x.页码 = 行.扩展.总页.当前)
      If O >= 0 Then
        内容 = 行.扩展.补充(O).文字
      Else
        内容 = ""
      End If
    Else
      内容 = 行.内容
    End If
    Return 内容
  End Function
  Private Sub 所属页面_返回数据(类型 As String, 数据 As String)
    Select Case 类型
      ' The page the scope was chosen on is recorded as 该页, and 数据 is stored as the page
      ' specification. Both happen for any type, including an unknown one.
      Case "当前页" : 行.扩展.类型 = 页码扩展.扩展类型.当前页
      Case "其他页" : 行.扩展.类型 = 页码扩展.扩展类型.其他页
      Case "所有页" : 行.扩展.类型 = 页码扩展.扩展类型.全文用
      Case "奇数页" : 行.扩展.类型 = 页码扩展.扩展类型.奇数页
      Case "偶数页" : 行.扩展.类型 = 页码扩展.扩展类型.偶数页
      Case "自定页" : 行.扩展.类型 = 页码扩展.扩展类型.自定页
    End Select
    行.扩展.该页 = 行.扩展.总页.当前
    行.扩展.页码 = 数据
    返回("所属页面_返回数据")
  End Sub
  ''' <summary>
  ''' Normalises 当前页/其他页 against the page now being viewed. A 当前页 scope recorded on page 2 and
  ''' viewed from page 5 becomes 其他页 and returns 5. A 其他页 scope viewed from its own page becomes 当前页
  ''' and returns 0.
  ''' </summary>
  Private Function 所属页() As Integer
    Select Case 行.扩展.类型
      Case 页码扩展.扩展类型.当前页
        If 行.扩展.该页 = 行.扩展.总页.当前 Then
          Return 0
        Else
          行.扩展.类型 = 页码扩展.扩展类型.其他页
          Return 5
        End If
      Case 页码扩展.扩展类型.全文用 : Return 1
      Case 页码扩展.扩展类型.奇数页 : Return 2
      Case 页码扩展.扩展类型.偶数页 : Return 3
      Case 页码扩展.扩展类型.自定页 : Return 4
      Case 页码扩展.扩展类型.其他页
        If 行.扩展.该页 = 行.扩展.总页.当前 Then
          行.扩展.类型 = 页码扩展.扩展类型.当前页 : Return 0
        Else
          Return 5
        End If
      Case Else : Return 0
    End Select
  End Function

  Private Sub 内容模式_返回选择(数据 As 项目选择.返回数据)
    Select Case 数据.单选
      Case 0 : 行.扩展.模式 = 页码扩展.内容模式.统一
      Case 1 : 行.扩展.模式 = 页码扩展.内容模式.分开
      Case 2 : 行.扩展.模式 = 页码扩展.内容模式.分页
    End Select
    返回("内容模式_返回选择")
  End Sub
  Private Sub 内容模式_返回指令(指令 As String)
    Select Case 指令
      Case "统一" : 行.扩展.模式 = 页码扩展.内容模式.统一
      ' The command "独自" selects the 分开 mode.
      Case "独自" : 行.扩展.模式 = 页码扩展.内容模式.分开
      Case "分页" : 行.扩展.模式 = 页码扩展.内容模式.分页
    End Select
    返回("内容模式")
  End Sub
  ''' <summary>
  ''' Only the editor's text is set here, and the change is reported with 位置控制. 行.坐标 is not written
  ''' by this method itself.
  ''' </summary>
  Public Sub 设置坐标(P As Point)
    位置.参数 = P.ToString
    返回("设置坐标", 操作对象.位置控制)
  End Sub

  Private Sub 单元行距_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    Select Case 类型
      Case 加载文件.返回类型.文本
        行.行距 = 转数字(数据)
        返回("单元行距_返回数据")
    End Select
  End Sub
  Private Sub 控件关联_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    Select Case 类型
      ' Only "添加关联" raises 返回指令 with the record's id. "控件关联" and any other data do nothing, and no
      ' 返回 is sent.
      Case 加载文件.返回类型.指令
        Select Case 数据
          Case "添加关联" : RaiseEvent 返回指令("添加关联", 行.编号)
            Exit Select
          Case "控件关联"
            Exit Select
        End Select
        Exit Select
    End Select
  End Sub

  ''' <summary>
  ''' Edges left, top, right and bottom take the membership of indexes 0–3 in the multi-selection.
  ''' For example, a selection of {0, 2} sets 左 and 右 but not 上 or 下. 执行重载 reverses this through
  ''' 边界转换.
  ''' </summary>
  Private Sub 停靠规则_返回选择(数据 As 项目选择.返回数据)
    行.边界.左 = 数字在序列(0, 数据.多选)
    行.边界.上 = 数字在序列(1, 数据.多选)
    行.边界.右 = 数字在序列(2, 数据.多选)
    行.边界.下 = 数字在序列(3, 数据.多选)
    返回("停靠规则_返回选择")
  End Sub

  Private Sub 停靠规则_返回指令(指令 As String)

  End Sub

  ''' <summary>
  ''' Unlike the text editors, the transparency handlers do not check 类型.
  ''' </summary>
  Private Sub 外框透明_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    行.外框透明度 = 转数字(数据)
    返回("外框透明_返回数据")
  End Sub

  Private Sub 文字透明_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    行.文字透明度 = 转数字(数据)
    返回("文字透明_返回数据")
  End Sub

  Private Sub 底格透明_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    行.底格透明度 = 转数字(数据)
    返回("底格透明_返回数据")
  End Sub

  ''' <summary>
  ''' Sets the cell background alpha from a percent while keeping its colour. Errors are traced and
  ''' swallowed.
  ''' </summary>
  Private Sub 底格背景_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    Try
      行.背景颜色 = 笔刷(转数字(数据), 行.背景颜色.Color)
      返回("背景颜色")
    Catch ex As Exception
      Trace.WriteLine(ex.ToString)
    End Try
  End Sub

  ''' <summary>
  ''' Rotation changes are reported with target 方向控制.
  ''' </summary>
  Private Sub 表格旋转_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    行.角度 = 转数字(数据)
    返回("表格旋转", 操作对象.方向控制)
  End Sub

  Public Sub 设置角度(V As Single)
    表格旋转.赋值 = V
  End Sub

  Private Sub 线框透明_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    行.线框透明度 = 转数字(数据)
    返回("线框透明_返回数据")
  End Sub
  ''' <summary>
  ''' The input box tracks the panel width minus 15. A panel narrower than 15 gives a negative
  ''' width, which throws, and that exception is swallowed here.
  ''' </summary>
  Private Sub 文字格属性_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
    Try
      新输入.Width = ActualWidth - 15
    Catch ex As Exception
    End Try
  End Sub

  Private Sub 排列方式_返回指令(指令 As String)
    Select Case 指令
      Case "左右上下" : 行.排列 = 流式排列.左右_上下
      Case "左起纵向" : 行.排列 = 流式排列.左起_纵向
      Case "右起纵向" : 行.排列 = 流式排列.右起_纵向
    End Select
    返回("排列方式_返回指令")
  End Sub

  Private Sub 内容类型_返回指令(指令 As String)
    Select Case 指令
      ' Only the two whole-text modes reset 可调. "例字跟写" maps to 第二单元, and 首字重复 is reachable only
      ' through this command path.
      Case "整篇文字" : 行.可调 = "-1" : 行.重复 = 重复类型.显示整篇
      Case "整篇重复" : 行.可调 = "-1" : 行.重复 = 重复类型.整篇重复
      Case "首字重复" : 行.重复 = 重复类型.首字重复
      Case "例字跟写" : 行.重复 = 重复类型.第二单元
    End Select
    返回("内容类型")
  End Sub

  Private Sub 默认类型_返回指令(指令 As String)
    Select Case 指令
      ' Each type switch also replaces 行.内容 with the current input text, or with the placeholder
      ' when the input is empty.
      Case "汉字" : 行.元素 = 模板.内容类型.汉字 : 行.内容 = 切换文本拼音(True)
      Case "部首" : 行.元素 = 模板.内容类型.部首 : 行.内容 = 切换文本拼音(True)
      Case "拼音" : 行.元素 = 模板.内容类型.拼音 : 行.内容 = 切换文本拼音(True)
      Case "字母" : 行.元素 = 模板.内容类型.字母 : 行.内容 = 切换文本拼音(False)
      Case "笔画" : 行.元素 = 模板.内容类型.笔画 : 行.内容 = 切换文本拼音(True)
      Case "控笔" : 行.元素 = 模板.内容类型.控笔 : 行.内容 = 切换文本拼音(True)
      Case "图片" : 行.元素 = 模板.内容类型.图片 : 行.内容 = 切换文本拼音(True)
    End Select
    返回("默认类型")
  End Sub


  ''' <summary>
  ''' Placeholder squares "□" are turned back into spaces. 统一 and 分页 write 行.内容 and call 音画初赋值. 分开
  ''' builds a supplement entry for the current page, converts it with 文字转字卡 and appends it through
  ''' 扩展.追加.
  ''' </summary>
  Private Sub 新输入_文字更改(s As String)
    Dim 文 = 新输入.文字
    文 = 文.Replace("□", " ")
    Select Case 行.扩展.模式
      Case 页码扩展.内容模式.统一
        行.内容 = 文
        行.音画初赋值()
      Case 页码扩展.内容模式.分开
        Dim 单 As New 页码扩展.补充页
        单.页码 = 行.扩展.总页.当前
        单.文字 = 文
        单.文字转字卡()
        行.扩展.追加(单)
      Case 页码扩展.内容模式.分页
        行.内容 = 文
        行.音画初赋值()
    End Select
    返回("新输入")
  End Sub
  Private Sub 文字格属性_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
    属性切换()
  End Sub
  ''' <summary>
  ''' Every edit funnels through here, tagged with the handler name and 行.编号. The default target is
  ''' 文字控制.
  ''' </summary>
  Private Sub 返回(数据 As String, Optional 目标 As 操作对象 = 操作对象.文字控制)
    Dim CZ As New 操作记录 : CZ.操作 = "文字格属性返回" : CZ.编号 = 行.编号 : CZ.数据 = 数据 : CZ.目标 = 目标
    Dim QQ As New 请求 With {.CZ = CZ} : AddHandler QQ.数据执行, AddressOf QQ_数据执行 : QQ.执行(CZ)
  End Sub
  Private Sub QQ_数据执行(可以 As Boolean, 数据 As String, 目标 As 操作对象)
    If 可以 Then
      ' Dispatcher.Invoke runs 延迟执行 synchronously on the UI thread.
      Dim Run As New RunHandler(AddressOf 延迟执行)
      Dispatcher.Invoke(Run, 数据, 目标)
    End If
  End Sub
  Delegate Sub RunHandler(数据 As String, 目标 As 操作对象)
  Private Sub 延迟执行(数据 As String, 目标 As 操作对象)
    Try
      ' While LeftAlt, LeftShift or RightShift is held, 行 is already changed but 返回数据 is not
      ' raised. RightAlt is not checked.
      If Not Keyboard.IsKeyDown(Key.LeftAlt) And
     Not Keyboard.IsKeyDown(Key.LeftShift) And
     Not Keyboard.IsKeyDown(Key.RightShift) Then
        RaiseEvent 返回数据(行, 目标, 数据)
      End If
    Catch ex As Exception
      Throw ex
    End Try
  End Sub
  Private Sub 描字透明_返回数据(类型 As String, 数据 As String)
  End Sub

  ''' <summary>
  ''' The horizontal offset is stored as a fraction of the cell width. For example, 10 with a width
  ''' of 50 gives Left = 0.2. Top is kept, and Right and Bottom are set to 0.
  ''' </summary>
  Private Sub 横向校正_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    Select Case 类型
      Case 加载文件.返回类型.文本
        行.位移 = New Thickness(转数字(数据) / 行.尺寸.Width, 行.位移.Top, 0, 0)
        返回("横向校正")
    End Select
  End Sub

  ''' <summary>
  ''' The vertical offset is the same calculation against the cell height, with Left kept.
  ''' </summary>
  Private Sub 纵向矫正_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    Select Case 类型
      Case 加载文件.返回类型.文本
        行.位移 = New Thickness(行.位移.Left, 转数字(数据) / 行.尺寸.Height, 0, 0)
        返回("纵向矫正")
    End Select
  End Sub

  Private Sub 跨行显示_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    Select Case 类型
      Case 加载文件.返回类型.文本
        行.跨行 = 转数字(数据)
        返回("跨行显示")
    End Select
  End Sub

  Private Sub 按行分组_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    Select Case 类型
      Case 加载文件.返回类型.文本
        行.内行 = 转数字(数据)
        返回("按行分组")
    End Select
  End Sub

  Private Sub 按列分组_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    Select Case 类型
      Case 加载文件.返回类型.文本
        行.内列 = 转数字(数据)
        返回("按列分组")
    End Select
  End Sub

  Private Sub 跨列显示_返回数据(类型 As 加载文件.返回类型, 数据 As String)
    Select Case 类型
      Case 加载文件.返回类型.文本
        行.跨列 = 转数字(数据)
        返回("跨列显示")
    End Select
  End Sub

  ''' <summary>
  ''' The overall background keeps its current alpha, in the same way as 底背透明.
  ''' </summary>
  Private Sub 背景颜色_返回颜色(色 As 色彩)
    行.整体背色 = 笔刷(行.整体背色.Color.A / 255 * 100, 色.色彩)
    返回("背景颜色_返回颜色")
  End Sub

  Private Sub 背景透明_返回数据(类型 As String, 数据 As String)
    Try
      行.整体背色 = 笔刷(转数字(数据), 行.整体背色.Color)
      返回("背景透明_返回数据")
    Catch ex As Exception
      Trace.WriteLine(ex.ToString)
    End Try
  End Sub

  ''' <summary>
  ''' Only 文字指令 commands are forwarded with the record id. Any exception is swallowed.
  ''' </summary>
  Private Sub 新输入_返回指令(指令 As 单元事件, s As String)
    Try
      Select Case 指令
        Case 单元事件.文字指令
          RaiseEvent 返回指令(s, 行.编号)
      End Select
    Catch ex As Exception
    End Try
  End Sub

End Class
