Imports CyvoTo, CyvoTo.摆放, System.ComponentModel, Newtonsoft.Json, CyvoTo.替换
Imports System.Windows
Imports System.Windows.Media

Partial Public Class 模板

    Inherits 基件

    ''' <summary>
    ''' 生字条（一词一条）
    ''' </summary>
    Public Class 生字条
        ''' <summary>
        ''' 页码
        ''' </summary>
        Public Property 页码 As Long = 1
        ''' <summary>
        ''' 组号
        ''' </summary>
        Public Property 组号 As Long = 1
        ''' <summary>
        ''' 行号
        ''' </summary>
        Public Property 行号 As Long = 1
        ''' <summary>
        ''' 列号
        ''' </summary>
        Public Property 列号 As Long = 1
        ''' <summary>
        ''' 编号
        ''' </summary>
        Public Property 编号 As Long = 1

        ''' <summary>
        ''' 生字条内容
        ''' </summary>
        Public Property 内容 As New List(Of 单元选项)

        ''' <summary>
        ''' 单元格角
        ''' </summary>
        Public Property 倒角 As Integer = 3

        ''' <summary>
        ''' 字体
        ''' </summary>
        Public Property 字体 As FontFamily = 字体库.雅黑

        ''' <summary>
        ''' 网格间距
        ''' </summary>
        Public Property 间距 As Integer = 5
        ''' <summary>
        ''' 笔画宽度
        ''' </summary>
        Public Property 笔宽 As Integer = 0

        ''' <summary>
        ''' 笔画样式
        ''' </summary>
        Public Property 笔样 As 笔画形态 = 笔画形态.递加

        ''' <summary>
        ''' 前景颜色
        ''' </summary>
        Public Property 签色 As SolidColorBrush = 颜色.可调笔刷
        ''' <summary>
        ''' 背景颜色
        ''' </summary>
        Public Property 背色 As SolidColorBrush = 颜色.可调笔刷
        ''' <summary>
        ''' 背景透明度
        ''' </summary>
        Public Property 背透 As Double = 1

    End Class

    ''' <summary>
    ''' 特格
    ''' </summary>
    Partial Public Class 特格

        ''' <summary>
        ''' 动作
        ''' </summary>
        Public Enum 动作
            加载
            字样
            字体
            底格
        End Enum

        ''' <summary>
        ''' 采用复合规则连接事件
        ''' </summary>
        Public Property 规则 As 同步规则

        ''' <summary>
        ''' 采用相同事件 动作
        ''' </summary>
        Public Property 事件 As 单元事件

        ''' <summary>
        ''' 克隆
        ''' </summary>
        Public Shared Function 新(T As 特格) As 特格
            ' Cloning goes through a JSON round trip, so the copy holds only what Newtonsoft.Json
            ' writes and reads back, and it shares no object references with T. A Nothing argument
            ' serializes to null and comes back as Nothing.
            Dim O = JsonConvert.SerializeObject(T)
            Return JsonConvert.DeserializeObject(Of 特格)(O)

        End Function

    End Class

    ''' <summary>
    ''' 图元
    ''' </summary>
    Public Class 图元
        Inherits 基件

        ''' <summary>
        ''' 粗细 and 倒角 are read-only properties. They are computed from the current 线框 and 圆角
        ''' each time they are read.
        ''' </summary>
        Public Class SVG

            ''' <summary>
            ''' 外边距
            ''' </summary>
            Public Property 线框 As Thickness = New Thickness(1)

            ''' <summary>
            ''' 辅助线宽度
            ''' </summary>
            Public Property 线宽 As Single = 1

            ''' <summary>
            ''' 粗细
            ''' </summary>
            Public ReadOnly Property 粗细 As Double
                Get
                    Return 边框.最大(线框)
                End Get
            End Property

            ''' <summary>
            ''' 圆角率
            ''' </summary>
            Public Property 圆角 As Thickness = New Thickness(0)

            ''' <summary>
            ''' 倒角率
            ''' </summary>
            Public ReadOnly Property 倒角 As Double
                Get
                    Return 边框.最大(圆角)
                End Get
            End Property

            ''' <summary>
            ''' 图源
            ''' </summary>
            Public Property 原图 As 矢量源 = New 矢量源

            ''' <summary>
            ''' 虚线形式
            ''' </summary>
            Public Property 虚线 As String = ""

            ''' <summary>
            ''' 线色
            ''' </summary>
            Public Property 线色 As SolidColorBrush = 颜色.笔刷(颜色.中国.黑)

            ''' <summary>
            ''' 线透
            ''' </summary>
            Public Property 线透 As Double = 100

            ''' <summary>
            ''' 填充色
            ''' </summary>
            Public Property 填充 As SolidColorBrush = 颜色.笔刷(颜色.中国.黑)

            ''' <summary>
            ''' 透明度
            ''' </summary>
            Public Property 透明 As Double = 15

            ''' <summary>
            ''' 缩放
            ''' </summary>
            Public Property 缩放 As Thickness = New Thickness(0)

        End Class

        ''' <summary>
        ''' Members take the values 0, 1, 2… in declaration order. Reordering or inserting members
        ''' changes what any stored numeric value means.
        ''' </summary>
        Public Enum 图元类型
            矩形
            圆形
            线条
            矢化
            矢量
            图元
            新画
        End Enum

        ''' <summary>
        ''' As with 图元类型, the order here fixes each member's numeric value.
        ''' </summary>
        Public Enum 方向类型
            水平
            垂直
            对角
            斜角
        End Enum

        ''' <summary>
        ''' 阴影
        ''' </summary>
        ''' <returns></returns>
        Public Property 阴影 As 阴影 = New 阴影

        ''' <summary>
        ''' 改色
        ''' </summary>
        ''' <returns></returns>
        Public Property 改色 As 颜色处理 = 颜色处理.原色

        ''' <summary>
        ''' 叠放次序
        ''' </summary>
        ''' <returns></returns>
        Public Property 顺序 As Integer = 0

        ''' <summary>
        ''' 图源
        ''' </summary>
        ''' <returns></returns>
        Public Property 类型 As 图元类型 = 图元类型.矢量

        ''' <summary>
        ''' 方位
        ''' </summary>
        ''' <returns></returns>
        Public Property 方向 As 方向类型 = 方向类型.水平

        ''' <summary>
        ''' 矢量最小化(svg)物料路径集
        ''' </summary>
        ''' <returns></returns>
        Public Property 路径 As New List(Of SVG)

        ''' <summary>
        ''' 透明度
        ''' </summary>
        ''' <returns></returns>
        Public Property 透明度 As Double = 100

        ''' <summary>
        ''' Reading the first path never yields Nothing. An empty list gets one default SVG added,
        ''' so this call can change 路径.
        ''' </summary>
        Public Function 首项() As SVG
            If 路径.Count <= 0 Then
                路径.Add(New SVG())
            End If
            Return 路径.First()
        End Function

    End Class

    ''' <summary>
    ''' 图片物料
    ''' </summary>
    Public Class 图片
        Inherits 基件

        ''' <summary>
        ''' 镜像方式
        ''' </summary>
        Public Enum 对称形式
            无
            水平
            垂直
            对角
            两向 = 对角
        End Enum

        ''' <summary>
        ''' 布局方式
        ''' </summary>
        Public Enum 布局形式
            无
            全显
            平铺
            拉伸
            原尺寸 = 无
            自适应 = 全显
            展开 = 拉伸
        End Enum

        ''' <summary>
        ''' 器皿所在模板
        ''' </summary>
        Public Property 径向 As Integer = 0

        ''' <summary>
        ''' 缩放
        ''' </summary>
        Public Property 缩放 As Size = New Size(1, 1)

        ''' <summary>
        ''' 宽高比
        ''' </summary>
        Public Property 比例 As Single = 1

        ''' <summary>
        ''' 模糊化值
        ''' </summary>
        Public Property 模糊 As Single = 0

        ''' <summary>
        ''' 透明度：0～100 越大越不透明
        ''' </summary>
        ''' <returns></returns>
        Public Property 透明 As Double = 100

        ''' <summary>
        ''' 亮度：50～150 中间值为100
        ''' </summary>
        ''' <returns></returns>
        Public Property 亮度 As Double = 100

        ''' <summary>
        ''' 笔触密度
        ''' </summary>
        Public Property 密度 As Double = 100
        ''' <summary>
        ''' 画笔湿度
        ''' </summary>
        Public Property 水密 As Double = 100

        ''' <summary>
        ''' 布局方式
        ''' </summary>
        Public Property 布局 As 布局形式 = 布局形式.拉伸

        ''' <summary>
        ''' 镜像
        ''' </summary>
        Public Property 平铺 As 对称形式 = 对称形式.无

        ''' <summary>
        ''' 是否为背景
        ''' </summary>
        Public Property 背景 As Boolean = False

        ''' <summary>
        ''' 是否全幅（没有留白）
        ''' </summary>
        Public Property 全幅 As Boolean = False

        ''' <summary>
        ''' The initializer does not run the 图源 setter. Until 图源 is assigned, the getter returns a
        ''' single space and 比例 keeps its default of 1.
        ''' </summary>
        Private _图源 As String = " "

        ''' <summary>
        ''' 触发图像加载并确定宽高比
        ''' </summary>
        ''' <returns></returns>
        Public Property 图源 As String
            Get
                Return _图源
            End Get
            Set(value As String)
                ' The path is stored before any loading. 图源 keeps the new value even when the file
                ' cannot be read, and in that case 比例 keeps whatever it held before.
                _图源 = value
                ' Any failure is ignored here, whether the file is missing, the format is
                ' unsupported or the path is Nothing. Assigning 图源 never throws.
                Try
                    ' Using disposes the image, which releases the file that System.Drawing holds
                    ' open. VB's / divides in floating point, so an 800×600 file gives 比例 = 1.3333
                    ' rather than 1.
                    Using IMG = System.Drawing.Image.FromFile(value)
                        比例 = IMG.Width / IMG.Height
                    End Using
                Catch ex As Exception
                End Try
            End Set
        End Property

        ''' <summary>
        ''' 图片：布局区
        ''' </summary>
        ''' <returns></returns>
        Public Property 区域 As New Rect With {
                .X = 0,
                .Y = 0,
                .Width = 0,
                .Height = 0
            }

        ''' <summary>
        ''' 镜像
        ''' </summary>
        ''' <returns></returns>
        Public Property 镜像 As New 镜像(False, False)

        ''' <summary>
        ''' 透视
        ''' </summary>
        ''' <returns></returns>
        Public Property 可见 As Visibility = Visibility.Visible

        Public Property 在页 As String = ""

        ''' <summary>
        ''' Only the members listed below reach Bgpic. 比例, 亮度, 密度, 水密, 布局, 平铺, 全幅, 区域 and 改色 are not
        ''' carried over.
        ''' </summary>
        Public Function 转PAGEPIC() As Bgpic
            ' Show is True only for Visibility.Visible. Hidden and Collapsed both give False.
            Return New Bgpic With {
                .Name = 编号,
                .Index = 径向,
                .Path = 图源,
                .Size = 尺寸,
                .Scale = 缩放,
                .坐标 = 坐标,
                .Ran = 角度,
                .Opc = 透明,
                .PageN = 在页,
                .背景 = 背景,
                .模糊 = 模糊,
                .镜像 = 镜像,
                .Show = IIf(可见 = Visibility.Visible, True, False)
            }
        End Function

    End Class

    ''' <summary>
    ''' 矢量图像
    ''' </summary>
    Partial Public Class 矢量

        Public Property 可见 As Visibility = Visibility.Visible

        ''' <summary>
        ''' 编号
        ''' </summary>
        ''' <returns></returns>
        Public Property 编号 As Long = -1

        ''' <summary>
        ''' 图形类型
        ''' </summary>
        Public Property 类型 As 图形 = 图形.指示

        Private _矢量 As String = ""

        ''' <summary>
        ''' 矢量图源：在WIN2D里它就是笔触的完全体
        ''' </summary>
        ''' <returns></returns>
        Public Property 矢量 As String
            Get
                Return _矢量
            End Get
            Set(value As String)
                ' The string is stored exactly as given. Nothing parses or checks it on
                ' assignment.
                _矢量 = value
            End Set
        End Property

        ''' <summary>
        ''' 线的类型
        ''' </summary>
        Public Property 线形 As 线型 = 线型.实线

        ''' <summary>
        ''' 轮廓线的厚度
        ''' </summary>
        Public Property 线号 As Single = 1

        ''' <summary>
        ''' 轮廓线的颜色
        ''' </summary>
        Public Property 线色 As SolidColorBrush = New SolidColorBrush(Color.FromRgb(255, 0, 0))

        ''' <summary>
        ''' 轮廓线的不透明度
        ''' </summary>
        Public Property 线透 As Integer = 100

        ''' <summary>
        ''' 填充色
        ''' </summary>
        Public Property 背色 As SolidColorBrush = New SolidColorBrush(Color.FromRgb(255, 0, 0))

        ''' <summary>
        ''' 填充色不透明度
        ''' </summary>
        Public Property 背透 As Integer = 0


        ''' <summary>
        ''' 文字短语的填充色不透明度
        ''' </summary>
        Public Property 字透 As Integer = 100
        ''' <summary>
        ''' ttf短语内容
        ''' </summary>
        ''' <returns></returns>
        Public Property 文本 As String = "请在右侧列表中选择此项并设置文本内容和样式"

        Public Property 字号 As Single = 45

        Public Property 字体 As FontFamily = 字体库.楷体

        Public Property 字色 As SolidColorBrush = 颜色.黑色笔刷

        Public Property 比例 As Double = 1

        ''' <summary>
        ''' 矢量图形所包含的点阵：开放路径时起点至终点，封闭路径按左上顺时针
        ''' </summary>
        ''' <returns></returns>
        Public Property 点阵 As List(Of 三点) = New List(Of 三点)

        ''' <summary>
        ''' 圆心角半径
        ''' </summary>
        Public Property 半径 As Single = 10

        Public Property 角度 As Single = 0
        ''' <summary>
        ''' 置顶
        ''' </summary>
        ''' <returns></returns>
        Public Property 置顶 As Boolean = False

        Partial Public Class 三点

            ''' <summary>
            ''' 起点 and 中点 start at (0,0) through their initializers, and the constructor sets 终点 the
            ''' same way. A new triple therefore has all three points at the origin.
            ''' </summary>
            Public Sub New()
                终点 = New Point(0, 0)
            End Sub

            Public Property 起点 As Point = New Point(0, 0)

            Public Property 中点 As Point = New Point(0, 0)

        End Class

        ''' <summary>
        ''' Collects every point of every triple in start, middle, end order. An empty 点阵 makes C =
        ''' -1, so the loop is skipped and an empty list is returned.
        ''' </summary>
        Public Function 坐标库() As List(Of Point)
            Dim PS As New List(Of Point)
            Dim C = 点阵.Count - 1
            For I = 0 To C
                PS.Add(点阵(I).起点)
                PS.Add(点阵(I).中点)
                PS.Add(点阵(I).终点)
            Next

            ' Duplicates are removed by exact Point equality. Two triples where the first ends at
            ' the second's start give 5 points instead of 6. Coordinates that differ only
            ' slightly, such as 1.0 and 1.0000001, are both kept.
            Dim HS As New HashSet(Of Point)
            For Each P In PS
                HS.Add(P)
            Next
            Return HS.ToList()


        End Function

        ''' <summary>
        ''' Each triple's own 移动 is applied by index. An empty 点阵 does nothing, and a Nothing 点阵
        ''' throws on Count.
        ''' </summary>
        Public Sub 移动(CG As Point)
            Dim All = 点阵.Count - 1
            For I = 0 To All
                点阵(I).移动(CG)
            Next

        End Sub

    End Class

End Class
