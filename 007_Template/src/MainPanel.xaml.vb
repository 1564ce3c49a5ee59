' Holds the settings of one template panel as properties on a WPF UserControl, most of them plain
' get/set pairs over private fields that other code fills in and reads back. The one property with
' side effects, 自锁, forwards its value to the DIVUL and DIVBG elements and turns off hit testing
' for the whole control while locked. Lists and brushes are stored by reference, so the code that
' sets them and this control share the same instance. Six events are declared for listeners to
' attach to, and the control also keeps a few private design fields with preset brushes.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports RalnoLio.模板

''' <summary>
''' MainPanel.xaml 的交互逻辑
''' </summary>
Partial Public Class MainPanel
    Inherits System.Windows.Controls.UserControl

    '静态属性============
    ''' <summary>
    ''' None of these properties validate, clamp or raise change notification. They are plain
    ''' CLR properties, so WPF bindings to them are not refreshed when a value changes.
    ''' </summary>
    Private _名称 As String
    ''' <summary>
    ''' 用于某些控件区分,内容为软件-信息
    ''' </summary>
    Public Property 名称 As String
        Get
            Return _名称
        End Get
        Set(ByVal value As String)
            _名称 = value
        End Set
    End Property

    Private _用户 As String
    Public Property 用户 As String
        Get
            Return _用户
        End Get
        Set(ByVal value As String)
            _用户 = value
        End Set
    End Property

    Private _可调 As String
    Public Property 可调 As String
        Get
            Return _可调
        End Get
        Set(ByVal value As String)
            _可调 = value
        End Set
    End Property

    Private _锁定 As String
    Public Property 锁定 As String
        Get
            Return _锁定
        End Get
        Set(ByVal value As String)
            _锁定 = value
        End Set
    End Property

    ''' <summary>
    ''' This property has no backing field. The value lives on DIVUL, and the getter reads only
    ''' DIVUL, so if DIVBG's 自锁 is changed elsewhere the two can disagree and this getter will not
    ''' show it.
    ''' </summary>
    Public Property 自锁 As Boolean
        Get
            Return DIVUL.自锁
        End Get
        Set(value As Boolean)
            ' When locking, this writes a trace line such as 自锁=====True   IsHitTestVisible
            ' =False, so the lock state and the resulting hit-test flag can be checked together in
            ' trace output.
            Trace.WriteLine("自锁=====" & value & "   IsHitTestVisible =" & (Not value))
            ' Both child elements get the same value before hit testing changes, which keeps DIVUL
            ' and DIVBG in step.
            DIVUL.自锁 = value
            DIVBG.自锁 = value
            ' Hit testing is the inverse of the lock. With 自锁 True, the control and every element
            ' inside it stop receiving mouse input, so a locked panel cannot be clicked until 自锁
            ' is set back to False.
            Me.IsHitTestVisible = Not value
        End Set
    End Property

    ''' <summary>
    ''' This is stored separately from 自锁, and nothing in this class links dragging to the lock or
    ''' to hit testing.
    ''' </summary>
    Private _拖动 As Boolean
    Public Property 拖动 As Boolean
        Get
            Return _拖动
        End Get
        Set(ByVal value As Boolean)
            _拖动 = value
        End Set
    End Property

    Private _版本 As CyvoTo.软件版本
    Public Property 版本() As CyvoTo.软件版本
        Get
            Return _版本
        End Get
        Set(ByVal value As CyvoTo.软件版本)
            _版本 = value
        End Set
    End Property

    Private _操作 As RalnoLio.Page.操作类型
    Public Property 操作() As RalnoLio.Page.操作类型
        Get
            Return _操作
        End Get
        Set(ByVal value As RalnoLio.Page.操作类型)
            _操作 = value
        End Set
    End Property

    ''' <summary>
    ''' ChuanTou, ChaiBI and TeShuGe, like 部首 and 拖动, start as False until set.
    ''' </summary>
    Private _ChuanTou As Boolean
    Public Property ChuanTou() As Boolean
        Get
            Return _ChuanTou
        End Get
        Set(ByVal value As Boolean)
            _ChuanTou = value
        End Set
    End Property

    Private _笔划 As RalnoLio.模板.笔画形态
    Public Property 笔划() As RalnoLio.模板.笔画形态
        Get
            Return _笔划
        End Get
        Set(ByVal value As RalnoLio.模板.笔画形态)
            _笔划 = value
        End Set
    End Property

    Private _叠加 As RalnoLio.模板.叠加形态
    Public Property 叠加() As RalnoLio.模板.叠加形态
        Get
            Return _叠加
        End Get
        Set(ByVal value As RalnoLio.模板.叠加形态)
            _叠加 = value
        End Set
    End Property

    Private _部首 As Boolean
    Public Property 部首() As Boolean
        Get
            Return _部首
        End Get
        Set(ByVal value As Boolean)
            _部首 = value
        End Set
    End Property


    Private _ChaiBI As Boolean
    Public Property ChaiBI() As Boolean
        Get
            Return _ChaiBI
        End Get
        Set(ByVal value As Boolean)
            _ChaiBI = value
        End Set
    End Property

    Private _TeShuGe As Boolean
    Public Property TeShuGe() As Boolean
        Get
            Return _TeShuGe
        End Get
        Set(ByVal value As Boolean)
            _TeShuGe = value
        End Set
    End Property


    ''' <summary>
    ''' Starts as Nothing. The setter keeps the caller's list itself, so items the caller adds or
    ''' removes later show up here, and readers must check for Nothing before use.
    ''' </summary>
    Private _标题 As List(Of String)
    Public Property 标题() As List(Of String)
        Get
            Return _标题
        End Get
        Set(ByVal value As List(Of String))
            _标题 = value
        End Set
    End Property

    Private _分页 As RalnoLio.模板.分页类型
    Public Property 分页() As RalnoLio.模板.分页类型
        Get
            Return _分页
        End Get
        Set(ByVal value As RalnoLio.模板.分页类型)
            _分页 = value
        End Set
    End Property

    Private _事件 As RalnoLio.模板.单元事件
    Public Property 事件() As RalnoLio.模板.单元事件
        Get
            Return _事件
        End Get
        Set(ByVal value As RalnoLio.模板.单元事件)
            _事件 = value
        End Set
    End Property

    Private _元素 As RalnoLio.模板.内容类型
    Public Property 元素() As RalnoLio.模板.内容类型
        Get
            Return _元素
        End Get
        Set(ByVal value As RalnoLio.模板.内容类型)
            _元素 = value
        End Set
    End Property

    ''' <summary>
    ''' Also starts as Nothing and shares the caller's list, unlike 特殊格 below, which begins as an
    ''' empty list.
    ''' </summary>
    Private _组合 As List(Of RalnoLio.模板.单元选项)
    Public Property 组合() As List(Of RalnoLio.模板.单元选项)
        Get
            Return _组合
        End Get
        Set(ByVal value As List(Of RalnoLio.模板.单元选项))
            _组合 = value
        End Set
    End Property

    ''' <summary>
    ''' Created empty along with the control, so it can be read and iterated before anything assigns
    ''' it. Assigning Nothing through the setter removes that guarantee.
    ''' </summary>
    Private _特殊格 As New List(Of RalnoLio.模板.特格)
    Public Property 特殊格() As List(Of RalnoLio.模板.特格)
        Get
            Return _特殊格
        End Get
        Set(ByVal value As List(Of RalnoLio.模板.特格))
            _特殊格 = value
        End Set
    End Property

    Private _字条 As RalnoLio.模板.生字条
    Public Property 字条() As RalnoLio.模板.生字条
        Get
            Return _字条
        End Get
        Set(ByVal value As RalnoLio.模板.生字条)
            _字条 = value
        End Set
    End Property

    ''' <summary>
    ''' The three spacing values start at 0 and accept any Double, including negatives, NaN or
    ''' infinity, with no check here.
    ''' </summary>
    Private _组距 As Double
    Public Property 组距() As Double
        Get
            Return _组距
        End Get
        Set(ByVal value As Double)
            _组距 = value
        End Set
    End Property

    Private _行距 As Double
    Public Property 行距() As Double
        Get
            Return _行距
        End Get
        Set(ByVal value As Double)
            _行距 = value
        End Set
    End Property

    Private _间距 As Double
    Public Property 间距() As Double
        Get
            Return _间距
        End Get
        Set(ByVal value As Double)
            _间距 = value
        End Set
    End Property

    ''' <summary>
    ''' Thickness is a structure, so the setter stores a copy, and changing a Thickness obtained
    ''' from the getter does not alter the stored value. All four sides start at 0.
    ''' </summary>
    Private _外框 As System.Windows.Thickness
    Public Property 外框() As System.Windows.Thickness
        Get
            Return _外框
        End Get
        Set(ByVal value As System.Windows.Thickness)
            _外框 = value
        End Set
    End Property

    Private _内框 As System.Windows.Thickness
    Public Property 内框() As System.Windows.Thickness
        Get
            Return _内框
        End Get
        Set(ByVal value As System.Windows.Thickness)
            _内框 = value
        End Set
    End Property

    Private _框透 As Single
    Public Property 框透() As Single
        Get
            Return _框透
        End Get
        Set(ByVal value As Single)
            _框透 = value
        End Set
    End Property

    Private _矢量 As RalnoLio.矢量图区
    Public Property 矢量() As RalnoLio.矢量图区
        Get
            Return _矢量
        End Get
        Set(ByVal value As RalnoLio.矢量图区)
            _矢量 = value
        End Set
    End Property

    Private _框距 As System.Windows.Thickness
    Public Property 框距() As System.Windows.Thickness
        Get
            Return _框距
        End Get
        Set(ByVal value As System.Windows.Thickness)
            _框距 = value
        End Set
    End Property

    ''' <summary>
    ''' Size is also a structure that is copied in and out, and it starts as 0 by 0.
    ''' </summary>
    Private _行列 As System.Windows.Size
    Public Property 行列() As System.Windows.Size
        Get
            Return _行列
        End Get
        Set(ByVal value As System.Windows.Size)
            _行列 = value
        End Set
    End Property

    ''' <summary>
    ''' 外行, 内行, 外列, 内列 and 跨行 are plain Integers starting at 0. Nothing here checks their ranges or
    ''' how they relate to each other.
    ''' </summary>
    Private _外行 As Integer
    Public Property 外行() As Integer
        Get
            Return _外行
        End Get
        Set(ByVal value As Integer)
            _外行 = value
        End Set
    End Property

    Private _内行 As Integer
    Public Property 内行() As Integer
        Get
            Return _内行
        End Get
        Set(ByVal value As Integer)
            _内行 = value
        End Set
    End Property

    Private _外列 As Integer
    Public Property 外列() As Integer
        Get
            Return _外列
        End Get
        Set(ByVal value As Integer)
            _外列 = value
        End Set
    End Property

    Private _内列 As Integer
    Public Property 内列() As Integer
        Get
            Return _内列
        End Get
        Set(ByVal value As Integer)
            _内列 = value
        End Set
    End Property

    Private _跨行 As Integer
    Public Property 跨行() As Integer
        Get
            Return _跨行
        End Get
        Set(ByVal value As Integer)
            _跨行 = value
        End Set
    End Property


    ''' <summary>
    ''' Starts as Nothing, like every other list setting except 特殊格.
    ''' </summary>
    Private _基组 As List(Of RalnoLio.模板.基本)
    Public Property 基组() As List(Of RalnoLio.模板.基本)
        Get
            Return _基组
        End Get
        Set(ByVal value As List(Of RalnoLio.模板.基本))
            _基组 = value
        End Set
    End Property

    Private _长度 As Integer
    Public Property 长度() As Integer
        Get
            Return _长度
        End Get
        Set(ByVal value As Integer)
            _长度 = value
        End Set
    End Property

    Private _补位 As Integer
    Public Property 补位() As Integer
        Get
            Return _补位
        End Get
        Set(ByVal value As Integer)
            _补位 = value
        End Set
    End Property

    ''' <summary>
    ''' A 模板 instance is created with the control, so 模组 can be used without any setter call.
    ''' Replacing it swaps the whole object, and anything still holding the previous one keeps the
    ''' previous one.
    ''' </summary>
    Private _模组 As New RalnoLio.模板
    Public Property 模组() As RalnoLio.模板
        Get
            Return _模组
        End Get
        Set(ByVal value As RalnoLio.模板)
            _模组 = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the private brushes below, this starts as Nothing, so code reading it must allow for
    ''' no brush having been set.
    ''' </summary>
    Private _整体背景 As System.Windows.Media.SolidColorBrush
    Public Property 整体背景() As System.Windows.Media.SolidColorBrush
        Get
            Return _整体背景
        End Get
        Set(ByVal value As System.Windows.Media.SolidColorBrush)
            _整体背景 = value
        End Set
    End Property

    ''' <summary>
    ''' Point is a structure that is copied in and out, and it starts at (0, 0).
    ''' </summary>
    Private _表格偏移 As Windows.Point
    Public Property 表格偏移() As Windows.Point
        Get
            Return _表格偏移
        End Get
        Set(ByVal value As Windows.Point)
            _表格偏移 = value
        End Set
    End Property

    Private _菜单 As RalnoLio.右键
    Public Property 菜单() As RalnoLio.右键
        Get
            Return _菜单
        End Get
        Set(ByVal value As RalnoLio.右键)
            _菜单 = value
        End Set
    End Property

    ''' <summary>
    ''' Listeners attach with AddHandler or Handles, and RaiseEvent on any of these events does
    ''' nothing when no listener is attached.
    ''' </summary>
    Public Event RePr As RePrEventHandler
    Public Event RePnum As RePnumEventHandler
    Public Event ReAction As ReActionEventHandler
    Public Event 返回操作 As 返回操作EventHandler

    Public Event Recard As RecardEventHandler
    Public Event ReEve As ReEveEventHandler

    '设计控件属性=========
    ''' <summary>
    ''' These backing fields have no public accessors here, so they keep their default values of
    ''' 0, Nothing or an empty Size until something in this class sets them; the frame, line and
    ''' sample-text brushes start black, as a row's do, so ModiMain does not blank them.
    ''' </summary>
    Private _Psize As System.Windows.Size
    Private _Fx As String
    Private _Tool As String
    Private _Bcolor As Media.SolidColorBrush = CyvoTo.颜色.黑色笔刷
    Private _Gcolor As SolidColorBrush = CyvoTo.颜色.黑色笔刷
    Private _Lcolor As SolidColorBrush = CyvoTo.颜色.黑色笔刷

End Class
