Imports CyvoTo

' The attributes the main program's forms set on the property rows, under the names they use there.
' Title/标题 name the row, 编号 tells rows apart, 范围 ("min,max") bounds the value; the rest are kept
' for the forms that read them back.

Partial Public Class 二维输入
    Public Property 标题 As String
        Get
            Return 项目名称
        End Get
        Set(value As String)
            项目名称 = value
        End Set
    End Property
    Public Property 编号 As String = ""
    Public Property 图XY As String = ""
    Public Property X轴 As String = ""
    Public Property Y轴 As String = ""
    ''' <summary>The link mode (长宽比) of the two values.</summary>
    Public Property Z轴 As Integer
        Get
            Return 三相.Z
        End Get
        Set(value As Integer)
            三相.Z = value
        End Set
    End Property
End Class

Partial Public Class 加载文件
    Public Property 标题 As String
        Get
            Return 项目名称
        End Get
        Set(value As String)
            项目名称 = value
        End Set
    End Property
    Public Property Title As String
        Get
            Return 项目名称
        End Get
        Set(value As String)
            项目名称 = value
        End Set
    End Property
    ''' <summary>The text shown, set without reporting; a dependency property, as 属性表单 binds it.</summary>
    Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register("Text", GetType(String), GetType(加载文件), New PropertyMetadata("", Sub(d, e) CType(d, 加载文件).仅赋值 = e.NewValue))
    Public Property Text As String
        Get
            Return 仅赋值
        End Get
        Set(value As String)
            SetValue(TextProperty, value)
            仅赋值 = value
        End Set
    End Property
    Public Property 默认目录 As String
        Get
            Return 文件夹
        End Get
        Set(value As String)
            文件夹 = value
        End Set
    End Property
    Public Property 目录 As String
        Get
            Return 文件夹
        End Get
        Set(value As String)
            文件夹 = value
        End Set
    End Property
    Public Property Mode As String = ""
    ''' <summary>"隐藏" hides the button strip.</summary>
    Public Property 点击功能 As String
        Get
            Return _点击功能
        End Get
        Set(value As String)
            _点击功能 = value
            按钮.Visibility = If(value = "隐藏", Visibility.Collapsed, Visibility.Visible)
        End Set
    End Property
    Private _点击功能 As String = ""
    ''' <summary>The buttons (comma-separated) of a row not given 文本.</summary>
    Public Property 自定列表 As String
        Get
            Return _自定列表
        End Get
        Set(value As String)
            _自定列表 = value
            If 文本 = "" Then 文本 = value
        End Set
    End Property
    Private _自定列表 As String = ""
    Public Property 图片地址 As String = ""
    Public Property 图片提示 As String = ""
    Public Property 选择提示 As String = ""
    Public Property 加载提示 As String = ""
    Public Property 空白金色 As Boolean = False
    Public Property 缩放 As Double = 0
    Public Property 浏览内容 As Boolean = False
    Public Property 文件格式 As String = ""
End Class

Partial Public Class 滑块选项
    Public Property 标题 As String
        Get
            Return 项目名称
        End Get
        Set(value As String)
            项目名称 = value
        End Set
    End Property
    Public Property 编号 As String = ""
    Public Property 样式 As String = ""
    Public Property 标尺 As Double = 0
    ''' <summary>"min,max" of the slider.</summary>
    Public Property 范围 As String
        Get
            Return 最小值 & "," & 最大值
        End Get
        Set(value As String)
            Dim v = Split(value, ",")
            If v.Length = 2 AndAlso IsNumeric(v(0)) AndAlso IsNumeric(v(1)) Then
                最小值 = CDbl(v(0))
                最大值 = CDbl(v(1))
            End If
        End Set
    End Property
    Public Property 最新值 As Double
        Get
            Return 选值
        End Get
        Set(value As Double)
            选值 = value
        End Set
    End Property
End Class

Partial Public Class 预设输入
    Public Property 标题 As String
        Get
            Return 项目名称
        End Get
        Set(value As String)
            项目名称 = value
        End Set
    End Property
    Public Property Title As String
        Get
            Return 项目名称
        End Get
        Set(value As String)
            项目名称 = value
        End Set
    End Property
    Public Property 编号 As String = ""
    Public Property 图标 As String = ""
    Public Property 前缀 As String = ""
    Public Property 未赋值 As String = ""
    Public Property 文字形式 As String = ""
    Public Property 值单位 As String
        Get
            Return 后缀
        End Get
        Set(value As String)
            后缀 = value
        End Set
    End Property
    ''' <summary>"min,max" the typed value is held to.</summary>
    Public Property 范围 As String
        Get
            Return 极小值 & "," & 极大值
        End Get
        Set(value As String)
            Dim v = Split(value, ",")
            If v.Length = 2 AndAlso IsNumeric(v(0)) AndAlso IsNumeric(v(1)) Then
                极小值 = CInt(v(0))
                极大值 = CInt(v(1))
            End If
        End Set
    End Property
    ''' <summary>The presets: a comma list, or 预设数据 items whose captions become the options.</summary>
    Public WriteOnly Property 预设 As Object
        Set(value As Object)
            If TypeOf value Is String Then
                待选项 = value
            ElseIf TypeOf value Is IEnumerable Then
                待选项 = String.Join(",", CType(value, IEnumerable).OfType(Of 预设数据).Select(Function(x) x.文))
            End If
        End Set
    End Property
End Class

Partial Public Class 颜色选择
    Public Property 标题 As String
        Get
            Return 项目名称
        End Get
        Set(value As String)
            项目名称 = value
        End Set
    End Property
    Public Property Title As String
        Get
            Return 项目名称
        End Get
        Set(value As String)
            项目名称 = value
        End Set
    End Property
    Public Property 编号 As String = ""
    Public Property 图标 As String = ""
    ''' <summary>An orientation, as 属性表单 sets it ("Vertical").</summary>
    Public Property 单斜 As Orientation = Orientation.Horizontal
    Public Property 总色 As String = ""
    Public Property 显示数量 As Integer = 0
    Public Property 颜色边按钮 As Boolean = False
    Public Property 单击选择 As Boolean = False
End Class

Partial Public Class 选择输入
    Public Property 预设 As String = ""
    Public Property 显隐 As String = ""
    Public Property 适应 As Boolean = False
    ''' <summary>The options as 选择数据 items: their commands become the choices.</summary>
    Public WriteOnly Property 选项 As IEnumerable
        Set(value As IEnumerable)
            待选项 = String.Join(",", value.OfType(Of 选择数据).Select(Function(x) x.命令))
        End Set
    End Property
End Class

Partial Public Class 边框输入
    Public Property Title As String
        Get
            Return 项目名称
        End Get
        Set(value As String)
            项目名称 = value
        End Set
    End Property
    Public Property 图标 As String = ""
End Class

Partial Public Class 输入按钮
    Public Property 默认 As String
        Get
            Return 文字
        End Get
        Set(value As String)
            文字 = value
        End Set
    End Property
    Public Property MaxLines As Integer
        Get
            Return 输入.MaxLines
        End Get
        Set(value As Integer)
            输入.MaxLines = value
        End Set
    End Property
End Class

Partial Public Class ColorPick
    Public Property H1 As Double = 0
    Public Property W1 As Double = 0
    Public Property DisBack As Boolean = True
End Class
