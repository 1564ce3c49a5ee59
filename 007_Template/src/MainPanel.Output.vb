' Builds the panel's one content box and exports its rendered view. AddObj empties MainBox, picks
' a box type from a mode string, copies the panel's grid, font, colour and opacity settings into
' it, and wires its events to small forwarders that re-raise them as the panel's own events. It
' then lays out the vector overlay and applies the background opacity. The export methods render
' NewRennovex at Pdpi through GridToBmp, giving a PDF image, an in-memory bitmap, a TIFF bitmap or
' PNG files. SaveMade stamps a corner mark on the memory bitmap before saving, and AddDrag later
' pushes a new card list into the drag box that AddObj placed.
Imports RalnoLio
Imports System.Windows
Imports System.Windows.Controls
Imports iTextSharp.text

Partial Public Class MainPanel
    Inherits UserControl

    ''' <summary>
    ''' Rebuilds MainBox for mode O ("Auto", "Drag", "PinYin", "HanYin", "Rows", "Wrap", "Div",
    ''' "SW", "CV" or "Baxing"). Any other string adds nothing, but the vector overlay and
    ''' background opacity are still applied after the Select.
    ''' </summary>
    Private Sub AddObj(ByVal O As String)
        Try
            ' Clearing comes first, so MainBox holds at most the one box built below, and is left
            ' empty by the "Div" case or an unknown mode.
            Me.MainBox.Children.Clear()
            Me.DIVUL.版本 = Me.版本
            ' DIVUL's background is reset on every call; only the "Div" case gives it a brush
            ' again.
            Me.DIVUL.背景 = Nothing
            Select Case O
                Case "Auto"
                    Dim Obj As New RalnoLio.AutoBox
                    Obj.AllowDrop = True
                    AddHandler Obj.PreviewMouseLeftButtonDown, AddressOf Obj_PreviewMouseLeftButtonDown
                    AddHandler Obj.返回指令, AddressOf 接收指令
                    Obj.行.行数 = Me.XYnum.Height
                    Obj.行.列数 = Me.XYnum.Width
                    ' A "线格" grid is turned into a direction-specific name: with 书写 = "横向书写" it
                    ' becomes "横向线格", otherwise "纵向线格". Any other 底格 name passes through
                    ' unchanged.
                    Obj.行.底格 = New RalnoLio.DLineS With {.Name = IIf(Me.底格 = "线格", IIf(Me.书写 = "横向书写", "横向线格", "纵向线格"), Me.底格)}
                    Obj.父尺寸 = Me.Psize
                    Obj.行.坐标 = Me.表格偏移
                    Obj.行.元素 = Me.元素
                    Obj.行.内容 = Me.内容
                    Obj.行.页码 = 1
                    Obj.行.扩展.模式 = 模板.页码扩展.内容模式.分页
                    Obj.版本 = Me.版本
                    Obj.行.排列 = 变换.书写替换(Me.书写)
                    Obj.行.字样 = Me.字样
                    Obj.行.字体 = Me.字体
                    Obj.行.可调 = Me.可调
                    Obj.行.特殊格 = Me.特殊格
                    Obj.行.底格透明度 = Me.底格透明
                    Obj.行.文字透明度 = Me.文字透明
                    Obj.行.尺寸 = Me.单元尺寸
                    Obj.行.字号 = Me.字号
                    Obj.行.框距 = Me.框距
                    Obj.行.行距 = Me.行距
                    Obj.行.边框 = Me.外框
                    Obj.行.内框 = Me.内框
                    Obj.行.外框颜色 = Me.DgColor
                    Obj.行.外框透明度 = Me.框透
                    ' As ModiMain gives it: the grid's own background (SetLi) is the panel's, none by default, so at 桌布透视 0 the mouse reaches a picture under it.
                    Obj.行.整体背色 = Me.整体背景
                    Obj.SnapsToDevicePixels = True
                    ' The conversion call runs before 音画 is assigned from CardLi.LI on the next
                    ' line, so the panel's card list is what the row ends up holding.
                    Obj.行.内容转音画("", 0, 2)
                    Obj.行.音画 = Me.CardLi.LI
                    Obj.行.重复 = Me.重复
                    AddHandler Obj.ReEve, AddressOf Obj_ReEve
                    AddHandler Obj.RePnum, AddressOf Obj_RePnum
                    Me.MainBox.Children.Add(Obj)
                    ' SetLi runs only after the box has been added to MainBox.
                    Obj.SetLi()
                Case "Drag"
                    Dim Obj As New DragBox
                    AddHandler Obj.ReEve, AddressOf Obj_ReEve
                    AddHandler Obj.返回指令, AddressOf 接收指令
                    Obj.sty = Me.Sty
                    ' The drag box is sized straight from the column and row counts, not from
                    ' counts times 单元尺寸 as PinYin and Rows are.
                    Obj.Width = Me._XYnum.Width
                    Obj.CLI = Me.CardLi
                    Obj.Height = Me._XYnum.Height
                    Obj.Dop = Me.底格透明
                    Obj.Wop = Me.文字透明
                    Me.MainBox.Children.Add(Obj)
                Case "PinYin"
                    Dim objA As New PYBox
                    AddHandler objA.RePage, AddressOf Obj_RePage
                    AddHandler objA.返回指令, AddressOf 接收指令
                    ' Width is columns times cell width plus 16; for example 10 columns of 60-wide
                    ' cells gives 616. Height is worked out the same way from rows.
                    objA.Width = _XYnum.Width * 单元尺寸.Width + 16
                    objA.Height = _XYnum.Height * 单元尺寸.Height + 16
                    objA.Sty = Sty
                    objA.Ftyp = _Otype
                    objA.Cs = 单元尺寸
                    objA.Di = IIf(底格 = "线格", IIf(书写 = "横向书写", "横向线格", "纵向线格"), 底格)
                    objA.XYN = _XYnum
                    objA.Con = 内容
                    objA.FontF = 字体
                    objA.Dop = 底格透明
                    objA.Wop = 文字透明
                    objA.Shiti = 字样
                    ' ModiShiti runs after every property above is set and before the box joins
                    ' MainBox.
                    objA.ModiShiti()
                    Me.MainBox.Children.Add(objA)
                Case "HanYin"
                    Dim Obj As New HYBox
                    Obj.AllowDrop = True
                    AddHandler Obj.PreviewMouseLeftButtonDown, AddressOf Obj_PreviewMouseLeftButtonDown
                    AddHandler Obj.RePage, AddressOf Obj_RePage
                    AddHandler Obj.返回指令, AddressOf 接收指令
                    Obj.Sty = Me.Sty
                    Obj.版本 = Me.版本
                    Obj.Ftyp = _Otype
                    Obj.L.间距 = 间距
                    Obj.L.可调 = Me.可调
                    Obj.L.锁定 = 锁定
                    Obj.L.尺寸 = 单元尺寸
                    Obj.L.坐标 = 表格偏移
                    Obj.L.字样 = Me.字样
                    Obj.L.字号 = 字号
                    Obj.L.重复 = 重复
                    Obj.L.字体 = 字体
                    Obj.L.文字透明度 = Me.文字透明
                    Obj.L.框距 = 框距
                    Obj.L.边框 = Me.外框
                    Obj.L.内框 = Me.内框
                    ' This box takes Bcolor for its outer frame and DgColor for the grid, while
                    ' the Auto box uses DgColor for its outer frame.
                    Obj.L.外框颜色 = Me.Bcolor
                    Obj.L.线框颜色 = Me.Gcolor
                    Obj.L.底格颜色 = Me.DgColor
                    Obj.L.背景颜色 = Me.背景色
                    Obj.L.使用背景 = Me.背色形式
                    Obj.L.外框透明度 = Me.框透
                    Obj.L.底格透明度 = Me.底格透明
                    Obj.L.线框透明度 = Me.边框透明
                    Obj.L.默认字色 = Me.Lcolor
                    Obj.L.文字颜色 = Me.TColor
                    Obj.L.行距 = Me.行距
                    Obj.L.跨行 = Me.跨行
                    ' Unlike Auto, Rows and Wrap, the 底格 name is passed raw here, with no "线格"
                    ' direction mapping.
                    Obj.L.底格 = New RalnoLio.DLineS With {.Name = Me.底格}
                    Obj.XYN = _XYnum
                    Obj.CLI = Me.CardLi
                    Obj.Con = 内容
                    Me.MainBox.Children.Add(Obj)
                Case "Rows"
                    Dim obj As New RowsBox
                    obj.AllowDrop = True
                    AddHandler obj.PreviewMouseLeftButtonDown, AddressOf Obj_PreviewMouseLeftButtonDown
                    AddHandler obj.RePage, AddressOf Obj_RePage
                    AddHandler obj.ReAction, AddressOf obj_ReAction
                    AddHandler obj.返回指令, AddressOf 接收指令
                    ' Only the width is set, using columns times cell width plus 16; the height is
                    ' left to RowsBox.
                    obj.Width = _XYnum.Width * 单元尺寸.Width + 16
                    obj.CLI = Me.CardLi
                    obj.Sty = Me.Sty
                    obj.Ftyp = _Otype
                    obj.分页.当前 = 1
                    obj.基组 = Me.基组
                    obj.版本 = Me.版本
                    obj.L.行距 = Me.行距
                    obj.L.组距 = Me.组距
                    obj.L.首行 = True
                    obj.L.形态 = Me.笔划
                    obj.特殊 = Me.TeShuGe
                    obj.L.特殊格 = Me.特殊格
                    obj.字条 = Me.字条
                    obj.行列 = Me.行列
                    obj.组合 = Me.组合
                    obj.L.内行 = Me.内行
                    obj.L.内列 = Me.内列
                    obj.L.列数 = Me.XYnum.Width
                    obj.L.行数 = Me.XYnum.Height
                    obj.L.间距 = Me.间距
                    obj.L.可调 = Me.可调
                    obj.L.锁定 = 锁定
                    obj.L.尺寸 = 单元尺寸
                    obj.L.坐标 = 表格偏移
                    obj.L.字样 = Me.字样
                    obj.L.字号 = Me.字号
                    obj.L.重复 = Me.重复
                    obj.L.字体 = Me.字体
                    obj.L.文字透明度 = Me.文字透明
                    obj.L.默认字色 = Me.Lcolor
                    obj.L.文字颜色 = Me.TColor
                    obj.L.跨行 = 跨行
                    obj.L.框距 = 框距
                    obj.L.边框 = 外框
                    obj.L.内框 = 内框
                    obj.L.外框颜色 = Me.Bcolor
                    obj.L.线框颜色 = Me.Gcolor
                    obj.L.底格颜色 = Me.DgColor
                    obj.L.背景颜色 = Me.背景色
                    obj.L.使用背景 = Me.背色形式
                    obj.L.外框透明度 = Me.框透
                    obj.L.底格透明度 = Me.底格透明
                    obj.L.线框透明度 = Me.边框透明
                    obj.L.内容 = Me.内容
                    obj.L.内容转音画("", 0, 2)
                    obj.部首 = Me.部首
                    obj.L.底格 = New RalnoLio.DLineS With {.Name = IIf(Me.底格 = "线格", IIf(Me.书写 = "横向书写", "横向线格", "纵向线格"), Me.底格)}
                    ' The cell event type is derived from 元素 through 模板.内容类型转单元事件, and 元素 itself
                    ' is then stored as well.
                    obj.L.事件 = 模板.内容类型转单元事件(元素)
                    obj.L.元素 = Me.元素
                    obj.XYN = _XYnum
                    obj.分页.单页 = Me.sNum
                    obj.分页.类型 = Me.分页
                    Me.MainBox.Children.Add(obj)
                Case "Wrap"
                    Dim obj As New WrapBox
                    obj.AllowDrop = True
                    AddHandler obj.PreviewMouseLeftButtonDown, AddressOf Obj_PreviewMouseLeftButtonDown
                    AddHandler obj.ReCard, AddressOf Obj_ReCard
                    AddHandler obj.返回指令, AddressOf 接收指令
                    obj.版本 = Me.版本
                    obj.菜单 = 菜单
                    obj.XYN = _XYnum
                    obj.L.扩展.总页.当前 = Me.当前页
                    ' Wrap runs in the content-only mode and starts at the panel's 当前页, whereas
                    ' Auto uses the paging mode starting at page 1.
                    obj.L.扩展.模式 = RalnoLio.模板.页码扩展.内容模式.仅内容
                    obj.L.底格 = New RalnoLio.DLineS With {.Name = IIf(Me.底格 = "线格", IIf(Me.书写 = "横向书写", "横向线格", "纵向线格"), Me.底格)}
                    obj.L.间距 = 0
                    obj.L.边框 = 外框
                    obj.L.框距 = 框距
                    obj.标题 = Me.标题
                    obj.L.组距 = Me.组距
                    obj.字条 = 字条
                    obj.L.字体 = 字体
                    obj.L.行数 = Me.XYnum.Height
                    obj.L.列数 = Me.XYnum.Width
                    obj.L.尺寸 = 单元尺寸
                    obj.L.坐标 = 表格偏移
                    obj.Snum = Me.sNum
                    obj.L.字号 = Me.字号
                    obj.L.字样 = Me.字样
                    obj.L.重复 = Me.重复
                    obj.L.跨行 = Me.跨行
                    obj.L.行距 = 行距
                    obj.L.内行 = Me.内行
                    obj.L.内列 = Me.内列
                    obj.L.框距 = 框距
                    obj.L.边框 = Me.外框
                    obj.L.内框 = 内框
                    obj.L.外框颜色 = Me.Bcolor
                    obj.L.线框颜色 = Me.Gcolor
                    obj.L.底格颜色 = Me.DgColor
                    obj.L.背景颜色 = Me.背景色
                    obj.L.使用背景 = Me.背色形式
                    obj.L.外框透明度 = Me.框透
                    obj.L.底格透明度 = Me.底格透明
                    obj.L.线框透明度 = Me.边框透明
                    obj.L.锁定 = 锁定
                    obj.L.可调 = 可调
                    obj.L.内容 = Me.内容
                    obj.L.内容转音画("", 0, 2)
                    ' The data flows the other way from Auto: the box's converted 音画 replaces the
                    ' panel's card list, and that same CardLi is then given to the box as both OLI
                    ' and LI.
                    CardLi.LI = obj.L.音画
                    obj.Ftyp = Me._Otype
                    obj.Sty = Sty
                    obj.OLI = Me.CardLi
                    obj.LI = Me.CardLi
                    obj.L.文字透明度 = Me.文字透明
                    obj.L.文字颜色 = Me.TColor
                    ' Every Wrap box is also kept in WBLI as well as in MainBox.
                    Me.WBLI.Add(obj)
                    Me.MainBox.Children.Add(obj)
                    ' SetAll runs last, once every property is set and the box is in MainBox.
                    obj.SetAll()
                Case "Div"
                    ' No box is added in this mode; DIVUL only gets a transparent brush in place
                    ' of the Nothing set above.
                    Me.DIVUL.背景 = CyvoTo.颜色.透明笔刷
                    ' For the 扫盲班 version the case stops here. Every other version is sent a 放入
                    ' instruction with 编号 0 and a notice text through 返回指令.
                    If Me.版本 = CyvoTo.软件版本.扫盲班 Then Exit Select
                    Dim E As New 模板.事件内容 With {.编号 = 0}
                    E.信息 = "尊敬的" & Me.版本.ToString & "用户,感谢您的厚爱与支持。" & vbCrLf & "自由排版设计的功能，暂时不对非专业版用户开放" & vbCrLf & "非专业版用户可进行一系列的试用操作,但无法进行生成打印" & vbCrLf & "请理解"
                    RaiseEvent 返回指令(模板.单元事件.放入, E)
                Case "SW"
                    Dim Obj As New SWBox
                    AddHandler Obj.RePage, AddressOf Obj_RePage
                    AddHandler Obj.返回指令, AddressOf Me.接收指令

                    ' SW cards come back one at a time, so they go to SWB_ReCard rather than
                    ' Obj_ReCard.
                    AddHandler Obj.ReCard, AddressOf SWB_ReCard
                    Obj.Ftyp = Me.Otype
                    Obj.L.音画 = Me.CardLi.LI
                    Obj.L.行数 = Me.XYnum.Height
                    Obj.L.列数 = Me.XYnum.Width
                    Obj.L.尺寸 = 单元尺寸
                    Obj.L.间距 = Me.间距
                    Obj.L.行距 = 行距
                    Obj.L.文字透明度 = Me.文字透明
                    Obj.L.边框 = Me.外框
                    Obj.L.框距 = 框距
                    Me.MainBox.Children.Add(Obj)
                    ' Content is assigned and SetCon is called only after the box is in MainBox.
                    Obj.L.内容 = Me.内容
                    Obj.SetCon()
                Case "CV"
                    Dim Obj As New CVBox
                    Obj.AllowDrop = True
                    AddHandler Obj.PreviewMouseLeftButtonDown, AddressOf Obj_PreviewMouseLeftButtonDown
                    ' The CV box gets only drag support and the mouse handler; none of the panel's
                    ' settings are copied into it.
                    Me.MainBox.Children.Add(Obj)
                Case "Baxing"
                    Dim Obj As New FixBox
                    Obj.AllowDrop = True
                    AddHandler Obj.PreviewMouseLeftButtonDown, AddressOf Obj_PreviewMouseLeftButtonDown

                    AddHandler Obj.ReAction, AddressOf obj_ReAction
                    AddHandler Obj.返回指令, AddressOf 接收指令

                    Obj.Sty = Me.Sty
                    Obj.行.特殊格 = 特殊格
                    Obj.分页.类型 = 分页
                    Obj.Ftyp = Me.Otype
                    ' As with Drag, the size comes straight from the column and row counts.
                    Obj.Width = Me._XYnum.Width
                    Obj.Height = Me._XYnum.Height
                    Obj.版本 = Me.版本
                    Obj.菜单 = 菜单
                    Obj.字条 = 字条
                    Obj.行.底格 = New RalnoLio.DLineS With {.Name = IIf(Me.底格 = "线格", IIf(Me.书写 = "横向书写", "横向线格", "纵向线格"), Me.底格)}
                    Obj.父尺寸 = Me.Psize
                    Obj.行.坐标 = Me.表格偏移
                    Obj.行.元素 = Me.元素
                    Obj.行.内容 = Me.内容
                    Obj.行.音画 = Me.CardLi.LI
                    Obj.行.重复 = Me.重复
                    Obj.行.页码 = 1
                    Obj.版本 = Me.版本
                    Obj.行.重复 = Me.重复
                    Obj.行.字样 = Me.字样
                    Obj.行.字体 = Me.字体
                    Obj.行.可调 = Me.可调
                    Obj.行.文字透明度 = Me.文字透明
                    Obj.行.尺寸 = 单元尺寸
                    Obj.行.字号 = 字号
                    Obj.行.框距 = 框距
                    Obj.行.边框 = 外框
                    Obj.行.内框 = 内框
                    Obj.行.整体背色 = 整体背景
                    Obj.行.外框颜色 = Me.Bcolor
                    Obj.行.线框颜色 = Me.Gcolor
                    Obj.行.底格颜色 = Me.DgColor
                    Obj.行.背景颜色 = Me.背景色
                    Obj.行.使用背景 = Me.背色形式
                    Obj.行.外框透明度 = Me.框透
                    Obj.行.底格透明度 = Me.底格透明
                    Obj.行.线框透明度 = Me.边框透明
                    Obj.行.默认字色 = Me.Lcolor
                    Obj.行.文字颜色 = Me.TColor


                    Obj.行.间距 = Me.间距
                    Obj.行.行距 = Me.行距
                    Obj.行.跨行 = Me.跨行
                    ' This later assignment replaces the mapped 底格 set further up, so FixBox
                    ' receives the 底格 name unmapped.
                    Obj.行.底格 = New RalnoLio.DLineS With {.Name = Me.底格}

                    Obj.行.位移 = Me.Weiyi
                    ' The FixBox row and column counts come from 外行 and 外列, not from XYnum.
                    Obj.行.行数 = Me.外行
                    Obj.行.列数 = Me.外列
                    Obj.行.内行 = Me.内行
                    Obj.行.内列 = Me.内列
                    Obj.行.形态 = Me.笔划
                    Obj.行.叠加 = Me.叠加
                    Obj.行.组距 = Me.组距
                    Obj.行.可调 = Me.可调
                    Obj.行.锁定 = Me.锁定
                    Obj.行.尺寸 = Me.单元尺寸
                    Obj.笔.长度 = Me.长度
                    Obj.笔.补位 = Me.补位
                    ' Bai is True only when 书写 is exactly "横向书写".
                    Obj.Bai = IIf(Me.书写 = "横向书写", True, False)
                    Obj.字数每页 = Me.sNum
                    Obj.行.字体 = Me.字体
                    ' NewInt builds the box from the values above, so it must come after them and
                    ' before the box is added.
                    Obj.NewInt()
                    Me.MainBox.Children.Add(Obj)
            End Select
            Me.矢量区.Visibility = Me.矢量.可见
            Me.矢量区.Width = Me.矢量.区域.Width
            Me.矢量区.Height = Me.矢量.区域.Height
            ' The vector area is placed by its region's top-left X and Y as a margin, with zero
            ' right and bottom margins.
            Me.矢量区.Margin = New Thickness(Me.矢量.区域.X, Me.矢量.区域.Y, 0, 0)

            ' Drawing is skipped only when the area is Collapsed, so a Hidden area is still drawn.
            If Me.矢量.可见 <> Visibility.Collapsed Then

                Me.矢量区.绘制(Me.矢量.标记)
            End If
            ' Background opacity is reapplied for every mode, including "Div" and unknown ones.
            Me.ModiBGOP(背景透明)

        Catch ex As Exception
            ' Failures are written to Trace and swallowed. MainBox may then be empty or hold a
            ' partly configured box.
            Trace.WriteLine(ex.ToString)
        End Try


    End Sub
#Region "Recard"
    Private Sub Obj_ReCard(Cs As CyvoTo.CardLI)
        RaiseEvent Recard(Cs)
    End Sub
    Private Sub SWB_ReCard(c As CyvoTo.Card)
        ' The card is written back into the panel's list at the index given by its HanYin 编号, and
        ' the whole list is then raised.
        Me.CardLi.LI(CType(c, CyvoTo.HanYin).编号) = c
        RaiseEvent Recard(Me.CardLi)
    End Sub
#End Region
    Public Event RePage As RePageEventHandler

    Private Sub Obj_RePage(ByVal n As Object, ByVal i As Object)
        RaiseEvent RePage(n, i)
    End Sub
    Private Sub 接收指令(ByVal 事件 As 模板.单元事件, ByVal 内容 As 模板.事件内容)
        RaiseEvent 返回指令(事件, 内容)
    End Sub
    Private Sub 委托指令(ByVal 事件 As 模板.单元事件, ByVal 内容 As 模板.事件内容)
        Dim oktd As New 委托(AddressOf 接收指令)
        ' Dispatcher.Invoke runs 接收指令 on the panel's UI thread and waits for it, so instructions
        ' raised on other threads reach 返回指令 from the UI thread.
        Me.Dispatcher.Invoke(oktd, 事件, 内容)
    End Sub
    Private Sub obj_ReAction(a As String, s As String)
        RaiseEvent ReAction(a, s)
    End Sub
    Private Sub Obj_ReEve(ByVal s As Boolean)
        RaiseEvent ReEve(s)
    End Sub
    Private Sub Doevent()
        Dim de As New DoEvents
        ' Results from the DoEvents helper surface as this panel's ReEve event.
        AddHandler de.ReEv, AddressOf Obj_ReEve
        de.DoEvents(True)
    End Sub
    Private Sub Obj_RePnum(ByVal i As Integer)
        RaiseEvent RePnum(i)
    End Sub
    ''' <summary>
    ''' The resolution handed to every render in the export methods below.
    ''' </summary>
    Public Property Pdpi As Integer
#Region "带版权水印的图像文件 无带背景页码标题-PDF"
    Public Function SavePDF() As iTextSharp.text.Image
        ' Renders NewRennovex at Pdpi into an image for a PDF page.
        SavePDF = New GridToBmp().RenderVisaulToImg(NewRennovex, Pdpi)
    End Function
    Public Function SavePDF(ByVal p As Integer) As iTextSharp.text.Image
        ' Produces the same image as the parameterless overload; p is not read.
        SavePDF = New GridToBmp().RenderVisaulToImg(NewRennovex, Pdpi)
    End Function
#End Region
#Region "输出图片"
    Public Sub SaveImg(ByVal id As Integer)
        Dim na1 As String
        ' The file name is a year-to-second timestamp, so two saves in the same second write the
        ' same name.
        na1 = Format(Now, "yyyyMMddHHmmss")
        Dim G2 As New GridToBmp
        If id <= 0 Then
            Dim fname As String = AppDomain.CurrentDomain.BaseDirectory & "我的字帖\" & na1
            ' Both branches write a PNG named by the timestamp under the application folder's 我的字帖
            ' subfolder.
            G2.RenderVisaulToBitmap(fname & ".png", NewRennovex, Pdpi)
        Else
            G2.RenderVisaulToBitmap(AppDomain.CurrentDomain.BaseDirectory & "我的字帖\" & na1 & ".png ", NewRennovex, Pdpi)
        End If
    End Sub
#Region "带版权水印的图片文件-电子版-广告板"
    Public Function SaveMem() As System.Drawing.Bitmap
        Dim G3 As New GridToBmp
        ' Returns the rendered view at Pdpi as a System.Drawing bitmap; SaveMade builds on this.
        SaveMem = G3.BitmapImage2Bitmap(NewRennovex, Pdpi)
    End Function
#End Region
#Region "带版权水印的图片文件-TIF-印刷用图-无版头"
    Public Function SaveTIFF() As System.Drawing.Bitmap
        Dim G3 As New GridToBmp
        ' Returns the rendered view at Pdpi as a bitmap prepared by GridToBmp for TIFF output.
        SaveTIFF = G3.BitmapImage2TIFF(NewRennovex, Pdpi)

    End Function
#End Region
    ''' <summary>
    ''' Saves the rendered view with a corner mark to path p. 模板 chooses the xinjiaobiao resource
    ''' when True and EZT when False.
    ''' </summary>
    Public Sub SaveMade(ByVal p As String, Optional ByVal typ As CyvoTo.文件.后缀类型 = CyvoTo.文件.后缀类型.JPG, Optional ByVal 模板 As Boolean = True)
        Dim b2 As System.Drawing.Bitmap = Me.SaveMem
        Dim b3 As System.Drawing.Bitmap = IIf(模板, My.Resources.xinjiaobiao, My.Resources.EZT)
        Dim graph1 As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(b2)
        ' The mark is drawn at half its size, flush with the top-right corner. For example, a
        ' 1000-wide page and a 200-wide mark put the mark at x = 900, 100 wide.
        graph1.DrawImage(b3, CInt(b2.Width - b3.Width / 2), 0, CInt(b3.Width / 2), CInt(b3.Height / 2))
        graph1.Dispose()

        ' Only JPG gives a JPEG file; every other 后缀类型 is saved as PNG.
        Select Case typ
            Case CyvoTo.文件.后缀类型.JPG
                b2.Save(p, System.Drawing.Imaging.ImageFormat.Jpeg)
            Case Else
                b2.Save(p, System.Drawing.Imaging.ImageFormat.Png)
        End Select


    End Sub
    Public Sub SaveBtm(ByVal p As String, ByVal path As String)
        Dim ff As New CyvoTo.Ford
        ' The target folder is created through BulidMoreFord before rendering into it as
        ' path\p.png.
        ff.BulidMoreFord(path)
        Dim G2 As New GridToBmp
        AddHandler G2.Re, AddressOf GtoB_Re
        G2.RenderVisaulToBitmap(path & "\" & p & ".png", NewRennovex, Pdpi)

    End Sub

    Private Sub GtoB_Re(ByVal s As String)
        ' Each progress report from GridToBmp is passed on as RePr("Next"); the message text
        ' itself is not used.
        RaiseEvent RePr("Next")

    End Sub
#End Region
    Public Sub AddDrag(li As CyvoTo.CardLI)
        ' The loop casts every child to DragBox, so it expects MainBox to hold only the box placed
        ' by AddObj("Drag").
        For Each acc As DragBox In Me.MainBox.Children
            acc.CLI = li
            ' The new list is stored first and SetCli then applies it to the box.
            acc.SetCli()

        Next
    End Sub
End Class
