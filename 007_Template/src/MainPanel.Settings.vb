' Part of the MainPanel control that stores its page, grid, font and text settings and pushes them
' into the boxes hosted in MainBox, choosing the box type by Ptype. ModiPage turns the Page name
' and Fx orientation into a control size with a 40-unit margin, passes the bare page size to DIVUL
' and DIVBG, and then calls ModiXY so the boxes follow the new page. ModiEli and ModiFont copy the
' shared grid flags and font settings onto every box of the current type. Setting 内容 rebuilds the
' card list through NewCli, and 新内容 edits one character and keeps CardLi in step with the text.
' Most methods catch their own exceptions and write them to the trace or log instead of
' rethrowing.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Effects
Imports CyvoTo
Imports FenmetraControls
Imports RalnoLio
Imports RalnoLio.Page
Imports Newtonsoft.Json.Linq

Partial Public Class MainPanel
    Inherits UserControl
    Private PageCode As String = ""
    ''' <summary>
    ''' The page counter starts at 1, while 卡组分页 numbers pages from 0.
    ''' </summary>
    Private 当前页 As Integer = 1
    ''' <summary>
    ''' WBLI and RBLI are the box lists that SetTit walks to refresh titles.
    ''' </summary>
    Private WBLI As List(Of WrapBox) = New List(Of WrapBox)
    Private RBLI As List(Of RowsBox) = New List(Of RowsBox)
    ''' <summary>
    ''' Starts at A4 portrait plus the same 40-unit margin that ModiPage adds, so the control has a
    ''' size before any page setting arrives.
    ''' </summary>
    Public Sub New() 
        Try
            InitializeComponent()
            Width = 打印纸.A4.纵向.Width + 40
            Height = 打印纸.A4.纵向.Height + 40
        Catch ex As Exception
            ' A failure while loading the XAML is logged rather than thrown, so the control can
            ' still be constructed.
            Tlog.写日志(ex)
        End Try
    End Sub
#Region "Page的属性"
    Private _Logo As Elogo = New Elogo
    Public Property Logo As Elogo
        Get
            Return _Logo
        End Get
        Set(value As Elogo)
            _Logo = value
        End Set
    End Property

    Private _Page As String = "A4"
    Public Property Page As String
        Get
            Return _Page
        End Get
        Set(value As String)
            _Page = value
        End Set
    End Property
    Public Property Psize As Size
        Get
            Return _Psize
        End Get
        Set(value As Size)
            _Psize = value
        End Set
    End Property

    Private _总页数 As Integer = 1
    Public Property 总页数 As Integer
        Get
            Return _总页数
        End Get
        Set(value As Integer)
            _总页数 = value
        End Set
    End Property
    Private _Ptype As String = "Auto"
    Public Property Ptype As String
        Get
            Return _Ptype
        End Get
        Set(value As String)
            _Ptype = value
        End Set
    End Property
    Private _Sty As String = ""
    Public Property Sty As String
        Get
            Return _Sty
        End Get
        Set(value As String)
            _Sty = value
        End Set
    End Property
    Public Property Fx As String
        Get
            Return _Fx
        End Get
        Set(value As String)
            _Fx = value
        End Set
    End Property
    Private _Pnum As Integer = 0
    Public Property Pnum As Integer
        Get
            Return _Pnum
        End Get
        Set(value As Integer)
            _Pnum = value
        End Set
    End Property
    Private _sNum As Integer = 0
    Public Property sNum As Integer
        Get
            Return _sNum
        End Get
        Set(value As Integer)
            _sNum = value
        End Set
    End Property
    Public Property Tool As String
        Get
            Return _Tool
        End Get
        Set(value As String)
            _Tool = value
        End Set
    End Property
    Private _字号 As Double = 50
    Public Property 字号 As Double
        Get
            Return _字号
        End Get
        Set(value As Double)
            _字号 = value
        End Set
    End Property

    ''' <summary>
    ''' Wrap and HanYin boxes receive this value as their grid size. In Drag mode ModiXY overwrites
    ''' it with a size taken from the control's pixel size, so afterwards it no longer holds the 12
    ''' by 16 default.
    ''' </summary>
    Private _XYnum As New Size(12, 16)
    Public Property XYnum As Size
        Get
            Return _XYnum
        End Get
        Set(value As Size)
            _XYnum = value
        End Set
    End Property
    Private _字样 As 模板.实心字样 = 模板.实心字样.正宋
    Public Property 字样 As 模板.实心字样
        Get
            Return _字样
        End Get
        Set(value As 模板.实心字样)
            _字样 = value
        End Set
    End Property
    Private _背景透明 As Integer = 0
    Public Property 背景透明 As Integer
        Get
            Return _背景透明
        End Get
        Set(value As Integer)
            _背景透明 = value
        End Set
    End Property
    Private _边框透明 As Integer = 100
    Public Property 边框透明 As Integer
        Get
            Return _边框透明
        End Get
        Set(value As Integer)
            _边框透明 = value
        End Set
    End Property
    Private _底格透明 As Integer = 100
    Public Property 底格透明 As Integer
        Get
            Return _底格透明
        End Get
        Set(value As Integer)
            _底格透明 = value
        End Set
    End Property
    Private _文字透明 As Integer = 100
    Public Property 文字透明 As Integer
        Get
            Return _文字透明
        End Get
        Set(value As Integer)
            _文字透明 = value
        End Set
    End Property

    Private _Otype As String = "Auto"
    Public Property Otype As String
        Get
            Return _Otype
        End Get
        Set(value As String)
            _Otype = value
        End Set
    End Property

    Private _单元尺寸 As Size = New Size(60, 60)
    Public Property 单元尺寸 As Size
        Get
            Return _单元尺寸
        End Get
        Set(value As Size)
            _单元尺寸 = value
        End Set
    End Property
    Private _Weiyi As Thickness = New Thickness(0, 0, 0, 0)
    Public Property Weiyi As Thickness
        Get
            Return _Weiyi
        End Get
        Set(value As Thickness)
            _Weiyi = value
        End Set
    End Property
    Private _CardLi As CardLI = New CardLI
    Public Property CardLi As CardLI
        Get
            Return _CardLi
        End Get
        Set(value As CardLI)
            _CardLi = value
        End Set
    End Property

    Private _背景色 As Media.SolidColorBrush = 颜色.白色笔刷
    Public Property 背景色 As Media.SolidColorBrush
        Get
            Return _背景色
        End Get
        Set(value As Media.SolidColorBrush)
            _背景色 = value
        End Set
    End Property
    Private _背色形式 As 模板.背景样式 = 模板.背景样式.纯色
    Public Property 背色形式 As 模板.背景样式
        Get
            Return _背色形式
        End Get
        Set(value As 模板.背景样式)
            _背色形式 = value
        End Set
    End Property
    Private _字体 As Media.FontFamily = 模板.字体库.楷体
    Public Property 字体 As Media.FontFamily
        Get
            Return _字体
        End Get
        Set(value As Media.FontFamily)
            _字体 = value
        End Set
    End Property
    Private _底格 As String = "米字格"
    Public Property 底格 As String
        Get
            Return _底格
        End Get
        Set(value As String)
            _底格 = value
        End Set
    End Property
    Private _书写 As String = "横向书写"
    Public Property 书写 As String
        Get
            Return _书写
        End Get
        Set(value As String)
            _书写 = value
        End Set
    End Property
    Private _重复 As 模板.重复类型 = 模板.重复类型.每单元重复
    Public Property 重复 As 模板.重复类型
        Get
            Return _重复
        End Get
        Set(value As 模板.重复类型)
            _重复 = value
        End Set
    End Property

    Private _Input As String = ""
    Public Property 内容 As String
        Get
            Return _Input
        End Get
        Set(value As String)
            _Input = value
            ' Every assignment, including the one inside 新内容, rebuilds the card list through
            ' NewCli before the caller continues.
            NewCli(False)
        End Set
    End Property
    ''' <summary>
    ''' Puts one character card at a 0-based position and keeps CardLi.LI aligned one-to-one with
    ''' the characters of _Input.
    ''' </summary>
    Sub 新内容(字 As Card, 位置 As Integer)
        ' Assigning through 内容 instead of _Input runs NewCli(False) first, and the loop below then
        ' repairs or extends the list.
        Try
            内容 = 替换.文本更新(_Input, 字.汉字, 位置, 1)
            For i = 0 To Len(_Input) - 1
                ' 替换.提取 is called with the 1-based position i + 1, while the card list is indexed
                ' from 0 by i.
                Dim txt As String = 替换.提取(_Input, i + 1, 1)
                ' Existing cards are kept unless they sit at 位置 and hold a different character.
                ' Past the end of the list, 字 is appended at 位置 and every other index gets a new
                ' card numbered i. For example, if the text now has 3 characters, the list has 2
                ' and 位置 is 2, only 字 is appended.
                If i < CardLi.LI.Count Then
                    If i = 位置 AndAlso CardLi.LI(i).汉字 <> 字.汉字 Then CardLi.LI(i) = 字
                ElseIf i = 位置 Then
                    CardLi.LI.Add(字)
                Else
                    CardLi.LI.Add(New CyvoTo.Card With {.编号 = i, .字序 = i, .汉字 = txt})
                End If
            Next
            新赋值(位置)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Gives each card the page number Int(编号 / sNum). With sNum = 12, cards 0 to 11 fall on page 0
    ''' and card 12 on page 1, so sNum must already hold the count of cards per page.
    ''' </summary>
    Public Sub 卡组分页()
        For Each item As Card In CardLi.LI
            item.页码 = Int(item.编号 / sNum)
        Next
    End Sub
#End Region
    Private _DgColor As Media.Brush = New Media.SolidColorBrush(Media.Color.FromRgb(0, 0, 0))

    Private _TColor As Media.Brush = New Media.SolidColorBrush(Media.Color.FromRgb(0, 0, 0))

    Private 图片组 As List(Of ED_IMG) = New List(Of ED_IMG)

    Private 拖动中 As Boolean = False
    Private 起点 As Point = New Point(0, 0)

    Private 坐标 As Point = New Point(0, 0)
    Private 文字格表格延时 As 延迟 = New 延迟
    Private 表格 As 表格操作 = New 表格操作

    ''' <summary>
    ''' Doevent is called before the control is resized.
    ''' </summary>
    Public Sub ModiPage()
        Doevent()
        Try
            Dim ps As Size = New Size(1, 1)
            ' An empty name falls back to A4. Both K8 and 8K, and both K16 and 16K, are accepted.
            ' Any other name keeps the current Psize, so a custom size can be set through Psize
            ' with an unlisted Page value.
            Select Case Page
                Case "" : ps = 打印纸.A4.纵向
                Case "A3" : ps = 打印纸.A3.纵向
                Case "A4" : ps = 打印纸.A4.纵向
                Case "A5" : ps = 打印纸.A5.纵向
                Case "B5" : ps = 打印纸.B5.纵向
                Case "K8", "8K" : ps = 打印纸.K8B.纵向
                Case "K16", "16K" : ps = 打印纸.K16.纵向
                Case Else : ps = Psize
            End Select
            Psize = ps
            Trace.WriteLine("ModiPage=======" & Page & "   Psize=====" & Psize.ToString & "   方向=====" & Fx)
            ' Only the exact string 纵向 means portrait. Any other Fx value swaps the sides, so A5
            ' landscape gets a width of the A5 height plus 40.
            If Fx = "纵向" Then
                Width = ps.Width + 40
                Height = ps.Height + 40
            Else
                Width = ps.Height + 40
                Height = ps.Width + 40
            End If
            ' Subtracting the 40-unit margin gives DIVUL and DIVBG the page size after
            ' orientation, not the control size.
            DIVUL.页尺寸 = New Size(Width - 40, Height - 40)
            DIVBG.页尺寸 = New Size(Width - 40, Height - 40)
            ' The box grids are recalculated last, because the Drag case reads the new Width and
            ' Height.
            ModiXY()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    Public Sub SetTit()
        Try
            ' Both lists get the same 标题, and each box redraws its title itself through SetTit.
            WBLI.ForEach(Sub(x)
                             x.标题 = 标题
                             x.SetTit()
                         End Sub)
            RBLI.ForEach(Sub(x)
                             x.标题 = 标题
                             x.SetTit()
                         End Sub)

        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    Public Sub ModiXY()
        Try
            ' Each For Each casts every child of MainBox to the type for the current Ptype. A
            ' child of another type raises an exception, the catch below traces it, and the
            ' remaining boxes are not updated. The Rows and SW cases change nothing here.
            Select Case Ptype
                Case "Auto"
                    ' The Auto page is redrawn in place with the new rows and columns.
                    ModiMain()
                Case "Rows"
                Case "Drag"
                    ' Drag mode sizes the drag area from the control size minus fixed margins of
                    ' 145 and 180, writing into the shared _XYnum field.
                    _XYnum.Width = Width - 145
                    _XYnum.Height = Height - 180
                    For Each item As DragBox In MainBox.Children
                        ' The grid size is assigned only when it differs, so boxes that already
                        ' match are not reset. HanYin boxes below are always reassigned.
                        If item.XyNum <> _XYnum Then
                            item.XyNum = _XYnum
                        End If
                    Next
                Case "Wrap"
                    For Each item As WrapBox In MainBox.Children
                        If item.XYN <> _XYnum Then
                            item.XYN = _XYnum
                        End If
                    Next
                Case "SW"
                Case "Baxing"
                    For Each item As FixBox In MainBox.Children
                        ' FixBox has no grid-size property here, so it recalculates its rows and
                        ' columns from its own state.
                        item.行列()
                    Next
                Case "HanYin"
                    For Each item As HYBox In MainBox.Children
                        item.XYN = _XYnum
                    Next
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' 提示 is a caller tag that reaches DIVUL together with the ModiEli marker. Div is not read in
    ''' this method.
    ''' </summary>
    Public Sub ModiEli(Optional 提示 As String = "", Optional Div As Boolean = True)
        Try
            Select Case Ptype
                ' The three grid flags are copied onto the row object of each box before the box
                ' refreshes itself. Rows boxes take only 特殊格. Drag, SW and PinYin boxes get no
                ' flags, but DIVUL is still updated below.
                Case "Auto"
                    For Each item As AutoBox In MainBox.Children
                        item.行.可调 = 可调
                        item.行.锁定 = 锁定
                        item.行.特殊格 = 特殊格
                        item.SetEli()
                    Next
                Case "Rows"
                    For Each item As RowsBox In MainBox.Children
                        item.L.特殊格 = 特殊格
                        item.SetEli(False)
                    Next
                Case "HanYin"
                    For Each item As HYBox In MainBox.Children
                        item.L.锁定 = 锁定
                        item.L.可调 = 可调
                        item.L.特殊格 = 特殊格
                        item.SetEli(False)
                    Next
                Case "Wrap"
                    For Each item As WrapBox In MainBox.Children
                        item.L.锁定 = 锁定
                        item.L.可调 = 可调
                        item.L.特殊格 = 特殊格
                        item.特殊格设置()

                    Next
                Case "Baxing"
                    For Each item As FixBox In MainBox.Children
                        item.行.锁定 = 锁定
                        item.行.可调 = 可调
                        item.行.特殊格 = 特殊格
                        item.设置全部()
                    Next
            End Select
            ' DIVUL is updated for every Ptype, including types with no branch above. The -1
            ' argument is passed for every call made from here.
            DIVUL.版本 = 版本
            DIVUL.特格赋值(特殊格, -1, 提示 & ">>ModiEli")
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the shared font settings to the boxes of the current Ptype. Each box type accepts a
    ''' different subset of the settings.
    ''' </summary>
    Public Sub ModiFont()
        Try
            Select Case Ptype
                Case "Auto"
                    For Each item As AutoBox In MainBox.Children
                        item.行.字号 = 字号
                        item.行.字体 = 字体
                        item.行.元素 = 元素
                        item.行.字样 = 字样
                        item.SetTxt(False)
                    Next
                Case "Rows"
                Case "Drag"
                    ' Drag boxes take the style as Shiti and only the font family. 字号 is not
                    ' passed to them.
                    For Each item As DragBox In MainBox.Children
                        item.Shiti = 字样
                        item.FontFamily = 字体
                    Next
                Case "Baxing"
                    For Each item As FixBox In MainBox.Children
                    Next
                Case "PinYin"
                    ' PinYin boxes take the size and family as ordinary control font properties
                    ' and then rebuild their text with SetFont.
                    For Each item As PYBox In MainBox.Children
                        item.FontSize = 字号
                        item.FontFamily = 字体
                        item.SetFont()
                    Next
                Case "HanYin"
                    For Each item As HYBox In MainBox.Children
                        ' HanYin boxes get the same four settings as Auto boxes, but through their
                        ' L object, and then refresh with SetT.
                        item.L.字号 = 字号
                        item.L.字体 = 字体
                        item.L.元素 = 元素
                        item.L.字样 = 字样
                        item.SetT()
                    Next
                Case "Wrap"
                    For Each item As WrapBox In MainBox.Children
                    Next
                Case "SW"
                    For Each item As SWBox In MainBox.Children

                    Next
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

End Class
