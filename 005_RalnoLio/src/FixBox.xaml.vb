' Holds the state of a WPF UserControl: public layout settings (分页, 行, 笔), several lists of child
' element types, four events, and a FixClass descriptor Fib built from those settings and lists.
' Field initializers run first, in declaration order. The constructor then sets the page defaults
' and loads the XAML. NewInt styles MainGrid afterwards, and 背衬 passes the background through to
' Mbox.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports RalnoLio.模板

Partial Public Class FixBox
    Inherits UserControl

    Public Property 计 As New 计数器
    Public Property 整移 As New Point(0, 0)
    Public Property 菜单 As New 右键
    Public Property 版本 As CyvoTo.软件版本 = Nothing
    Public Property 字条 As New 模板.生字条

    Dim Kongxinzi As New StrKongxin With {.KxLine = 0, .Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))}

    Public Event ReEve As ReEveEventHandler
    Public Event ReWorkArea As ReWorkAreaEventHandler
    Public Event Recard As RecardEventHandler
    Public Event 返回指令 As 返回指令EventHandler

    '要设置
    Public Property 分页 As New 模板.分页 With {.类型 = 模板.分页类型.常数分页}
    ''' <summary>
    ''' 行 is declared above Fib because Fib's initializer reads 行.字样 and 行.字体, and VB runs field
    ''' initializers in declaration order.
    ''' </summary>
    Public Property 行 As New 模板.行 With {.形态 = 笔画形态.递加, .间距 = 0}
    Public Property 笔 As New 模板.笔顺
    '集合
    Dim CbList As New List(Of Cbox)
    Dim PList As New List(Of Pbox)
    Dim PbList As New List(Of pathCh)
    Dim CBLi As New List(Of ColBox)
    Dim 姓名 As New 姓名档
    Dim 流库 As New List(Of FenmetraControls.流文本)
    Dim Ul As New List(Of Li_Pbox)
    Dim ULLI As New List(Of 组行)
    Dim UL_LI As New List(Of UL_LI)
    Dim BsLi As New List(Of BS_Pbox)
    Dim MbLi As New List(Of DWB)


    Dim NDLi As New List(Of Border)
    Dim BDLi As New List(Of Border)
    Dim BTLi As New List(Of Border)
    Dim BBli As New List(Of Border)

    Dim CP5 As New Cp_005
    Dim CP6Li As New List(Of Cp_006)
    Dim Cp2Li As New List(Of RowCp2)
    Dim CP2 As New CP2SP
    Dim CP4 As New CP4SP
    Dim BSZ As New 笔顺组
    Dim ROW As New Li_Pbox
    Dim IDUL As New PY_ID_UL
    Dim M As New DWB

    Dim WrapLI As New List(Of WrapPanel)

    Dim MuBan_Border As New Border
    Dim PA As New Path
    Dim CCB As New ColBox

    ''' <summary>
    ''' 父尺寸 is set to A4 portrait before InitializeComponent, so it already holds that value while
    ''' the XAML loads. The black Foreground is applied only after the XAML has loaded.
    ''' </summary>
    Public Sub New()
        字数每页 = 0
        Bai = True
        父尺寸 = CyvoTo.打印纸.A4().纵向
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
    End Sub
    Public Property XYN As New System.Windows.Size(1, 1)
    ''' <summary>
    ''' Fib holds the same PList, MbLi and BDLi list objects as this control, not copies, so
    ''' anything added through either side is seen by both. Its defaults are 5 columns, 5 rows,
    ''' 54×54 cells and font size 32.
    ''' </summary>
    Dim Fib As New FixClass With {
    .GridSize = New Size(594, 594), .CellElist = .Tolist(""), .CellHlist = .Tolist(""),
    .CellSize = New Size(54, 54), .CellType = "米字格", .ColNull = .Tolist(""),
    .Column = 5, .Row = 5, .FontSize = 32,
    .Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0)), .Move = 0,
    .Pblist = PList, .DWBLI = MbLi, .BDLi = BDLi, .Shiti = 行.字样, .FontFamily = 行.字体,
    .Jinmi = True}
    Dim Fis As New FixSub

    Public Property Ftyp As String = "baxing"
    Dim _Pnum As Integer = 0

    Dim NewStyle As String = "无"
    Dim _Style As String = ""
    Dim 字数每行 As Integer = 1


    ''' <summary>
    ''' Intstyle is applied to MainGrid first, then 返回属性 runs on the styled result.
    ''' </summary>
    Public Sub NewInt()
        Intstyle(Me.MainGrid, False)
        返回属性()
    End Sub
    ''' <summary>MainPanel.ModiBGOP's backing: on Mbox, which 设置坐标 and DG move to the table offset, so it lies behind the cells.</summary>
    Public Property 背衬 As Brush
        Get
            Return Mbox.Background
        End Get
        Set(value As Brush)
            Mbox.Background = value
        End Set
    End Property


End Class
