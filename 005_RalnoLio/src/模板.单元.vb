' Describes the page template's building blocks as property bags with ready defaults. 单元 holds one
' cell's settings: position, content, grid, font, colours and actions. 字卡 extends it with card
' layout and annotation settings. 字卡.转单元 turns a card into a plain 单元 carrying only its card and
' position numbers, so it can be placed as an ordinary cell. 笔顺组 bundles one 笔顺 with a list of
' cards and group spacing. 笔顺 holds one character's stroke data with its grid, row and font
' settings.
Imports CyvoTo
Imports System.Windows
Imports System.Windows.Media
Partial Public Class 模板
    Inherits 基件
    ''' <summary>
    ''' Every property has an initializer, so a new cell is usable without setup, and defaults
    ''' created with New, such as 卡片, 规则 and 底格, are built separately for each instance.
    ''' </summary>
    Public Class 单元
        Inherits 基件
        '单元所有属性
        Public Property Id As Long = 0            '位置编号
        Public Property 文号 As Integer = 0
        Public Property 外列 As Integer = 1
        Public Property 顺序 As Integer = 0
        Public Property 线框 As Single = 0.5
        '内容属性
        Public Property 状态 As 内容类型 = 内容类型.文本
        Public Property 属性 As 内容属性 = 内容属性.独立内容
        Public Property 特格 As Boolean = False
        Public Property 控类 As DLineS.类型 = DLineS.类型.示例
        '高级属性
        Public Property 卡片 As Card = New Card
        Public Property 规则 As 同步规则 = New 同步规则
        Public Property 锁定 As 锁定状态 = 锁定状态.锁定
        '底格形态
        Public Property 形态 As 笔画形态 = 笔画形态.递加
        Public Property 叠加 As 叠加形态 = 叠加形态.空白
        Public Property 留白 As 留白状态 = 留白状态.空白
        Public Property 底格 As DLineS = New DLineS With {.Name = "米字格"}
        '字符格式
        Public Property 字体 As Media.FontFamily = 字体库.正楷
        Public Property 字号 As Double = 45
        Public Property 缩放 As Single = 1
        Public Property 字样 As 实心字样 = 实心字样.实心字
        '框体样式
        Public Property 位移 As Thickness = New Thickness(0)
        Public Property 文字颜色 As SolidColorBrush = 颜色.可调笔刷
        Public Property 底字颜色 As SolidColorBrush = 颜色.淡红笔刷
        Public Property 底格颜色 As SolidColorBrush = 颜色.可调笔刷
        Public Property 线框颜色 As SolidColorBrush = 颜色.可调笔刷
        Public Property 背景颜色 As SolidColorBrush = 颜色.微透笔刷
        Public Property 文字透明 As Double = 100
        Public Property 底字透明 As Double = 100
        Public Property 底格透明 As Double = 100
        Public Property 线框透明 As Double = 100
        ''' <summary>
        ''' The background starts at 0, while the text, under-character, grid and frame values start
        ''' at 100.
        ''' </summary>
        Public Property 背景透明 As Double = 0
        Public Property 边框 As Thickness = New Thickness(0)
        '动作属性
        Public Property 鼠标 As 鼠标动作 = 鼠标动作.无
        Public Property 事件 As 单元事件 = 单元事件.无
    End Class
    Public Class 字卡
        Inherits 单元
        '定制：字卡
        Public Property 间距 As Integer = 0
        Public Property 列数 As Integer = 10
        Public Property 类型 As 字卡类型 = 字卡类型.音字同步
        ''' <summary>
        ''' Each card gets its own four-entry list in this order, so editing one card's 组合 leaves
        ''' other cards unchanged.
        ''' </summary>
        Public Property 组合 As List(Of 字卡子类) = New List(Of 字卡子类) From {字卡子类.拼音, 字卡子类.汉字, 字卡子类.结构, 字卡子类.笔画}
        '档案属性
        Public Property 音高 As Double = 30
        Public Property 字高 As Double = 60
        '字符格式
        Public Property 标注字体 As Media.FontFamily = 字体库.宋体
        Public Property 标注字号 As Double = 14
        Public Property 标注定位 As 内容位置 = 内容位置.左中
        '数据转换
        Public Function 转单元() As 单元
            Dim x As New 单元
            x.卡片 = 卡片
            x.编号 = 编号
            x.文号 = 文号
            x.页码 = 页码
            x.组号 = 组号
            x.行号 = 行号
            x.列号 = 列号
            Return x
        End Function
    End Class
    Public Class 笔顺组
        Public Enum 类型
            重复
            补全
            行数自适应
        End Enum
        Public Property 笔顺 As 笔顺 = New 笔顺
        Public Property 多字 As String = "易字帖"
        Public Property 字卡 As List(Of Card) = New List(Of Card)
        ''' <summary>
        ''' Initializers run in declaration order, so 字卡 is already an empty list here and 组数 starts
        ''' at 0; it is not recomputed when cards are added later.
        ''' </summary>
        Public Property 组数 As Integer = 字卡.Count
        Public Property 总行 As Integer = 0
        Public Property 组距 As Integer = 0
        Public Property 方式 As Integer = 0
    End Class
    Partial Public Class 笔顺
        Inherits 基件
        '数据主体
        Public Property Id As Integer = 0
        Public Property 顺序 As Integer = 0
        Public Property 单字 As String = "易"
        Public Property 首笔 As Integer = 0
        Public Property 笔势 As 笔势字 = New 笔势字
        Public Property 笔划 As 笔顺库 = New 笔顺库

        Public Property 形态 As 笔画形态 = 笔画形态.递加
        Public Property 叠加 As 叠加形态 = 叠加形态.空白
        Public Property 留白 As 留白状态 = 留白状态.空白
        Public Property 重复 As 重复类型 = 重复类型.一次
        ''' <summary>
        ''' The As New form gives each stroke entry its own grid object, named like the cell's
        ''' default grid.
        ''' </summary>
        Public Property 底格 As New DLineS With {.Name = "米字格"}
        Public Property 行式 As 笔顺行式 = 笔顺行式.复行
        Public Property 列数 As Integer = 1
        Public Property 行数 As Integer = 0 '排行尺度：0行或1行，超过1行的填充处理
        '字符格式
        Public Property 字号 As Double = 50
        Public Property 字样 As 实心字样 = 实心字样.描红字
        '附加属性
        Public Property 首列 As Boolean = True '是否首列
        Public Property 首行 As Boolean = True
        Public Property 边框 As Thickness = New Thickness(1)
        Public Property 外框 As Thickness = New Thickness(0)
        Public Property 间距 As Double = 0.0
        Public Property 行距 As Double = 0.0
    End Class
End Class
