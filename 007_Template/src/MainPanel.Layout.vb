' Pushes the panel's current layout and style settings into the boxes hosted in MainBox, choosing
' the box type and the set of properties from the Ptype string. ModiMain is the full refresh: it
' wraps a 全局属性修改 record in a 请求, and when that request reports 可以 through its 数据执行 event, 延迟执行
' runs on the UI dispatcher. There it copies every setting into each box's row model before
' calling that box's own redraw method. ModiLTG only moves boxes to the grid offset, ModiBox only
' updates fonts and grid style for a few box types, and ModiAll rebuilds the page and boxes
' through ModiPage and AddObj. Each loop casts every child to the box type of the current Ptype,
' so MainBox must hold only that type or the loop throws InvalidCastException.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Newtonsoft
Imports Newtonsoft.Json

Imports Microsoft.VisualBasic.CompilerServices
Imports FenmetraControls
Imports CyvoTo.辅助
Imports CyvoTo.造字符
Imports CyvoTo.碑帖处理

Imports CyvoTo.基本
Imports RalnoLio
Imports RalnoLio.模板
Imports FenmetraCard
Imports FenmetraCard.属性
Imports RalnoLio.全局
Imports System.Windows.Markup
Partial Public Class MainPanel
    Inherits UserControl
    Implements System.Windows.Markup.IComponentConnector

    ''' <summary>
    ''' Repositions boxes after the grid offset changes. Auto takes the full ModiMain path instead,
    ''' Ptype values not listed do nothing, and any error only goes to the trace output.
    ''' </summary>
    Public Sub ModiLTG()
        Try

            Select Case Ptype
                Case "Auto"
                    ModiMain()
                Case "Baxing"
                    For Each i As FixBox In MainBox.Children
                        ' Each box is pinned to 表格偏移 through the Canvas Left/Top attached
                        ' properties; with an offset of (20, 30) every box gets Left 20 and Top
                        ' 30, so all boxes share one origin.
                        Canvas.SetLeft(i, 表格偏移.X)
                        Canvas.SetTop(i, 表格偏移.Y)
                    Next
                Case "Rows"
                    For Each i As RowsBox In MainBox.Children
                    Next
                Case "Wrap"
                    For Each i As WrapBox In MainBox.Children
                        Canvas.SetLeft(i, 表格偏移.X)
                        Canvas.SetTop(i, 表格偏移.Y)
                    Next
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' ModiPage runs before AddObj so the boxes are recreated for the page as it now stands; if
    ''' ModiPage throws, AddObj is skipped and only a trace line is written.
    ''' </summary>
    Public Sub ModiAll()

        Try
            ModiPage()
            AddObj(Ptype)
        Catch ex As Exception

            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Full refresh entry point. It sends an empty data string with the given target, the main
    ''' object by default, and swallows any exception, so a failed request leaves the boxes
    ''' unchanged without notice.
    ''' </summary>
    Public Sub ModiMain(Optional 目标 As 操作对象 = 操作对象.主要对象)

        Try
            执行("", 目标)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds the 操作记录 for a global property change and hands it to a new 请求. The handler is
    ''' attached before qq.执行 so the 数据执行 result reaches QQ_数据执行; every call makes a new request and
    ''' a new subscription.
    ''' </summary>
    Private Sub 执行(数据 As String, Optional 目标 As 操作对象 = 操作对象.主要对象)
        Dim cz As New 操作记录
        cz.操作 = "全局属性修改"
        cz.编号 = 9999999999
        cz.数据 = 数据
        cz.目标 = 目标
        Dim qq As New 请求 With {.CZ = cz}
        AddHandler qq.数据执行, AddressOf QQ_数据执行
        qq.执行(cz)
    End Sub
    Private Sub QQ_数据执行(可以 As Boolean, 数据 As String, 目标 As 操作对象)
        ' Only a positive answer triggers work; when 可以 is False nothing is updated.
        ' Dispatcher.Invoke runs 延迟执行 synchronously on the thread that owns this control, so box
        ' properties are set on the UI thread whichever thread raised the event.
        If 可以 Then
            Dim run As New RunHandler(AddressOf 延迟执行)
            Dispatcher.Invoke(run, 数据, 目标)
        End If
    End Sub
    ''' <summary>
    ''' Copies the panel's settings onto every box of the current Ptype, then asks each box to
    ''' rebuild. In each case the redraw call (SetLi and SetEli, 设置全部, SetAll or SetCon) comes after
    ''' all assignments so it sees the complete set; Rows and HanYin end with plain assignments.
    ''' Exceptions are rethrown to the caller.
    ''' </summary>
    Private Sub 延迟执行(数据 As String, 目标 As 操作对象)

        Try

            Select Case Ptype
                Case "Auto"
                    For Each Obj As AutoBox In MainBox.Children
                        Obj.行.行数 = XYnum.Height
                        Obj.行.列数 = XYnum.Width
                        ' Grid name mapping: 线格 becomes 横向线格 for 横向书写 and 纵向线格 for any other
                        ' writing direction; any other 底格 name is kept as it is.
                        Obj.行.底格 = New DLineS With {.Name = IIf(底格 = "线格", IIf(书写 = "横向书写", "横向线格", "纵向线格"), 底格)}
                        Obj.父尺寸 = Psize
                        Obj.行.坐标 = 表格偏移
                        Obj.行.元素 = 元素

                        ' Content is converted to 音画 only when it differs from what the row
                        ' already holds, so repeated refreshes with the same text skip the
                        ' conversion and keep the row's current 音画.
                        If Obj.行.内容 <> 内容 Then
                            Obj.行.内容 = 内容
                            Obj.行.内容转音画("", 0, 2)

                        End If
                        Obj.行.重复 = 重复

                        Obj.行.页码 = 当前页
                        Obj.版本 = 版本
                        ' 排列 comes from 变换.书写替换 applied to the writing direction, not from the raw
                        ' 书写 string.
                        Obj.行.排列 = 变换.书写替换(书写)
                        Obj.行.字样 = 字样
                        Obj.行.字体 = 字体
                        Obj.行.可调 = 可调
                        Obj.行.文字透明度 = 文字透明
                        Obj.行.尺寸 = 单元尺寸
                        Obj.行.字号 = 字号
                        Obj.行.框距 = 框距
                        Obj.行.边框 = 外框
                        Obj.行.内框 = 内框
                        Obj.行.外框颜色 = Bcolor
                        Obj.行.线框颜色 = Gcolor
                        Obj.行.底格颜色 = DgColor
                        Obj.行.整体背色 = 整体背景
                        Obj.行.背景颜色 = 背景色
                        ' Its cells keep AddObj's 使用背景 (全否, no fill), so a picture under the grid shows.
                        Obj.行.外框透明度 = 框透
                        Obj.行.底格透明度 = 底格透明
                        Obj.行.线框透明度 = 边框透明
                        Obj.行.默认字色 = Lcolor
                        Obj.行.文字颜色 = TColor
                        Obj.行.间距 = 间距
                        Obj.行.行距 = 行距
                        Obj.行.跨行 = 跨行
                        Obj.行.位移 = Weiyi
                        ' SetLi and then SetEli run only after every row property above has been
                        ' set.
                        Obj.SetLi()

                        Obj.SetEli()

                    Next
                Case "Rows"
                    For Each Obj As RowsBox In MainBox.Children

                        ' Each refresh returns the Rows box to its first page before the new
                        ' layout is applied.
                        Obj.分页.当前 = 1
                        Obj.基组 = 基组
                        Obj.版本 = 版本
                        Obj.父尺寸 = Psize
                        Obj.L.行距 = 行距
                        Obj.L.组距 = 组距
                        Obj.L.首行 = True
                        Obj.L.形态 = 笔划
                        Obj.L.叠加 = 叠加
                        Obj.特殊 = TeShuGe
                        Obj.L.特殊格 = 特殊格
                        Obj.字条 = 字条
                        Obj.行列 = 行列
                        Obj.组合 = 组合
                        Obj.L.内行 = 内行
                        Obj.L.内列 = 内列
                        Obj.L.列数 = XYnum.Width
                        Obj.L.行数 = XYnum.Height
                        Obj.L.间距 = 间距

                        Obj.L.可调 = 可调
                        Obj.L.锁定 = 锁定
                        Obj.L.尺寸 = 单元尺寸
                        Obj.L.坐标 = 表格偏移
                        Obj.L.字样 = 字样
                        Obj.L.字号 = 字号
                        Obj.L.重复 = 重复
                        Obj.L.字体 = 字体
                        Obj.L.文字透明度 = 文字透明
                        Obj.L.默认字色 = Lcolor
                        Obj.L.文字颜色 = TColor
                        Obj.L.跨行 = 跨行
                        Obj.L.框距 = 框距
                        Obj.L.边框 = 外框
                        Obj.L.内框 = 内框
                        Obj.L.外框颜色 = Bcolor
                        Obj.L.线框颜色 = Gcolor
                        Obj.L.底格颜色 = DgColor
                        Obj.L.整体背色 = 整体背景
                        Obj.L.背景颜色 = 背景色
                        Obj.L.使用背景 = 背色形式
                        Obj.L.外框透明度 = 框透
                        Obj.L.底格透明度 = 底格透明
                        Obj.L.线框透明度 = 边框透明
                        If Obj.L.内容 <> 内容 Then
                            Obj.L.内容 = 内容
                            Obj.L.内容转音画("", 0, 2)
                        End If
                        ' Writes the row's 音画 as JSON to the trace output on every refresh,
                        ' whether or not the content changed.
                        Trace.WriteLine("Obj.L.内容::::" + Newtonsoft.Json.JsonConvert.SerializeObject(Obj.L.音画))
                        Obj.部首 = 部首
                        Obj.L.底格 = New DLineS With {.Name = IIf(底格 = "线格", IIf(书写 = "横向书写", "横向线格", "纵向线格"), 底格)}

                        ' The cell event is derived from 元素 through 内容类型转单元事件 and is set just
                        ' before 元素 itself.
                        Obj.L.事件 = 内容类型转单元事件(元素)
                        Obj.L.元素 = 元素
                        ' XYN receives the backing field _XYnum, while 列数 and 行数 above read the
                        ' XYnum property.
                        Obj.XYN = _XYnum
                        ' The per-page count sNum and the paging type 分页 are set last.
                        Obj.分页.单页 = sNum
                        Obj.分页.类型 = 分页
                    Next

                Case "Baxing"
                    For Each Obj As FixBox In MainBox.Children
                        Obj.行.特殊格 = 特殊格
                        ' The FixBox control's own Width and Height take the column and row counts
                        ' from _XYnum.
                        Obj.Width = _XYnum.Width
                        Obj.Height = _XYnum.Height

                        Obj.菜单 = 菜单
                        Obj.字条 = 字条
                        Obj.行.底格 = New DLineS With {.Name = IIf(底格 = "线格", IIf(书写 = "横向书写", "横向线格", "纵向线格"), 底格)}
                        Obj.父尺寸 = Psize
                        Obj.行.坐标 = 表格偏移
                        Obj.行.元素 = 元素
                        ' Baxing does not convert 内容 itself; it takes the shared CardLi.LI, which
                        ' the Wrap path fills after its own conversion.
                        Obj.行.音画 = CardLi.LI
                        Obj.行.重复 = 重复

                        ' The page number is fixed at 1 here, while Auto uses 当前页.
                        Obj.行.页码 = 1
                        Obj.版本 = 版本
                        Obj.行.特殊格 = 特殊格

                        Obj.行.字样 = 字样
                        Obj.行.字体 = 字体
                        Obj.行.字号 = 字号
                        Obj.行.可调 = 可调
                        Obj.行.文字透明度 = 文字透明
                        Obj.行.尺寸 = 单元尺寸
                        Obj.行.框距 = 框距
                        Obj.行.边框 = 外框
                        Obj.行.内框 = 内框
                        Obj.行.整体背色 = 整体背景
                        Obj.行.外框颜色 = Bcolor
                        Obj.行.线框颜色 = Gcolor
                        Obj.行.底格颜色 = DgColor
                        Obj.行.背景颜色 = 背景色
                        Obj.行.使用背景 = 背色形式
                        Obj.行.外框透明度 = 框透
                        Obj.行.底格透明度 = 底格透明
                        Obj.行.线框透明度 = 边框透明
                        Obj.行.默认字色 = Lcolor
                        Obj.行.文字颜色 = TColor
                        Obj.行.间距 = 间距
                        Obj.行.行距 = 行距
                        Obj.行.跨行 = 跨行
                        ' This second assignment replaces the mapped grid set above with the 底格
                        ' name as it is, so with 线格 the row ends up holding 线格 rather than a
                        ' direction-specific name.
                        Obj.行.底格 = New DLineS With {.Name = 底格}
                        Obj.行.位移 = Weiyi
                        Obj.行.行数 = 外行
                        Obj.行.列数 = 外列
                        Obj.行.内行 = 内行
                        Obj.行.内列 = 内列
                        Obj.行.形态 = 笔划
                        Obj.行.叠加 = 叠加
                        Obj.行.组距 = 组距
                        Obj.行.可调 = 可调
                        Obj.行.锁定 = 锁定
                        Obj.行.尺寸 = 单元尺寸
                        Obj.笔.长度 = 长度
                        Obj.笔.补位 = 补位
                        ' Bai is True only for 横向书写; every other direction gives False.
                        Obj.Bai = IIf(书写 = "横向书写", True, False)
                        Obj.字数每页 = sNum
                        Obj.行.字体 = 字体
                        ' 设置全部 runs once per box after all 行 and 笔 settings are in place.
                        Obj.设置全部()
                    Next

                Case "HanYin"
                    For Each Obj As HYBox In MainBox.Children
                        Obj.父尺寸 = Psize

                        Obj.Sty = Sty
                        Obj.版本 = 版本
                        ' Ftyp takes the backing field _Otype.
                        Obj.Ftyp = _Otype
                        Obj.L.间距 = 间距
                        Obj.L.可调 = 可调
                        Obj.L.锁定 = 锁定
                        Obj.L.尺寸 = 单元尺寸
                        Obj.L.坐标 = 表格偏移
                        Obj.L.字样 = 字样
                        Obj.L.字号 = 字号
                        Obj.L.重复 = 重复
                        Obj.L.默认字色 = Lcolor
                        Obj.L.文字颜色 = TColor
                        Obj.L.字体 = 字体
                        Obj.L.文字透明度 = 文字透明
                        Obj.L.框距 = 框距
                        Obj.L.边框 = 外框
                        Obj.L.内框 = 内框
                        Obj.L.外框颜色 = Bcolor
                        Obj.L.外框透明度 = 框透
                        Obj.L.线框颜色 = Gcolor
                        Obj.L.线框透明度 = 边框透明
                        Obj.L.底格颜色 = DgColor
                        Obj.L.底格透明度 = 底格透明
                        Obj.L.背景颜色 = 背景色
                        Obj.L.使用背景 = 背色形式

                        Obj.L.间距 = 间距
                        Obj.L.行距 = 行距
                        Obj.L.跨行 = 跨行
                        Obj.L.底格 = New DLineS With {.Name = 底格}
                        Obj.XYN = _XYnum
                        ' The card list and the content are handed over last, after the row
                        ' settings, with CLI before Con.
                        Obj.CLI = CardLi
                        Obj.Con = 内容
                    Next

                Case "Wrap"
                    For Each Obj As WrapBox In MainBox.Children
                        ' Same grid mapping as the Auto case: 线格 turns into 横向线格 or 纵向线格 by
                        ' writing direction.
                        Obj.L.底格 = New DLineS With {.Name = IIf(底格 = "线格", IIf(书写 = "横向书写", "横向线格", "纵向线格"), 底格)}
                        Obj.L.间距 = 间距
                        Obj.标题 = 标题

                        Obj.L.组距 = 组距
                        Obj.字条 = 字条

                        ' The page extension shows the current page in 折叠页码 mode.
                        Obj.L.扩展.总页.当前 = 当前页
                        Obj.L.扩展.模式 = 模板.页码扩展.内容模式.折叠页码
                        Obj.L.特殊格 = 特殊格
                        Obj.L.行数 = XYnum.Height
                        Obj.L.列数 = XYnum.Width
                        Obj.L.尺寸 = 单元尺寸
                        Obj.L.坐标 = 表格偏移
                        Obj.Snum = sNum

                        Obj.L.字号 = 字号
                        Obj.L.字样 = 字样
                        Obj.L.默认字色 = Lcolor
                        Obj.L.文字颜色 = TColor
                        Obj.L.字体 = 字体
                        Obj.L.文字透明度 = 文字透明
                        Obj.L.跨行 = 跨行
                        Obj.L.行距 = 行距
                        Obj.L.内行 = 内行
                        Obj.L.框距 = 框距
                        Obj.L.边框 = 外框
                        Obj.L.内框 = 内框

                        Obj.L.外框颜色 = Bcolor
                        Obj.L.线框颜色 = Gcolor
                        Obj.L.底格颜色 = DgColor
                        Obj.L.背景颜色 = 背景色
                        Obj.L.使用背景 = 背色形式
                        Obj.L.外框透明度 = 框透
                        Obj.L.底格透明度 = 底格透明
                        Obj.L.线框透明度 = 边框透明
                        Obj.L.锁定 = 锁定
                        Obj.L.可调 = 可调
                        If Obj.L.内容 <> 内容 Then
                            Obj.L.内容 = 内容
                            Obj.L.内容转音画("", 0, 2)
                            ' The new 音画 is also stored in the shared CardLi.LI, keeping it in
                            ' step with the Wrap box's content.
                            CardLi.LI = Obj.L.音画
                        End If
                        Obj.L.文字颜色 = TColor
                        Trace.WriteLine(" Obj.L.文字颜色====" + Obj.L.文字颜色.ToString)
                        ' SetAll redraws the box once all L settings are in place.
                        Obj.SetAll()
                    Next
                Case "SW"
                    For Each Obj As SWBox In MainBox.Children
                        分页 = 模板.分页类型.三横
                        Obj.Ftyp = Otype
                        Obj.L.间距 = 间距
                        Obj.L.组距 = 组距

                        Obj.L.扩展.总页.当前 = 当前页
                        Obj.L.扩展.模式 = 模板.页码扩展.内容模式.折叠页码
                        Obj.L.特殊格 = 特殊格

                        Obj.L.行数 = XYnum.Height
                        Obj.L.列数 = XYnum.Width
                        Obj.L.尺寸 = 单元尺寸
                        Obj.L.坐标 = 表格偏移

                        Obj.L.字号 = 字号
                        Obj.L.字样 = 字样
                        Obj.L.默认字色 = Lcolor
                        Obj.L.文字颜色 = TColor
                        Obj.L.字体 = 字体
                        Obj.L.文字透明度 = 文字透明
                        Obj.L.跨行 = 跨行
                        Obj.L.行距 = 行距
                        Obj.L.内行 = 内行
                        Obj.L.框距 = 框距
                        Obj.L.边框 = 外框
                        Obj.L.内框 = 内框
                        Obj.L.外框颜色 = Bcolor
                        Obj.L.线框颜色 = Gcolor
                        Obj.L.底格 = New DLineS With {.Name = 底格}
                        Obj.L.底格颜色 = DgColor
                        Obj.L.底格透明度 = 底格透明
                        Obj.L.背景颜色 = 背景色
                        Obj.L.使用背景 = 背色形式
                        Obj.L.外框透明度 = 框透
                        Obj.L.线框透明度 = 边框透明
                        Obj.L.锁定 = 锁定
                        Obj.L.可调 = 可调
                        ' SetCon runs after the row settings so the content is laid out with them.
                        Obj.SetCon()

                    Next
            End Select


        Catch ex As Exception

            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Starts a drag by storing the press point, relative to the sender element, in 起点 and setting
    ''' the 拖动 flag; an exception only writes a trace line.
    ''' </summary>
    Private Sub Obj_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        Try
            起点 = e.GetPosition(sender)
            拖动 = True
        Catch ex As Exception

            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Applies font and grid-style changes without a full rebuild. Only Drag and PinYin change
    ''' anything; the other listed types just iterate, and any cast failure or other error is
    ''' swallowed silently.
    ''' </summary>
    Public Sub ModiBox()

        Try

            Select Case Ptype
                Case "Auto"
                    For Each Obj As AutoBox In MainBox.Children

                    Next
                Case "Baxing"
                    For Each Obj As FixBox In MainBox.Children

                    Next
                Case "Drag"
                    For Each Obj As DragBox In MainBox.Children
                        Obj.Shiti = 字样
                        Obj.FontFamily = 字体
                        ' Drag boxes use shorter names: 线格 becomes 横线 for 横向书写 and 纵线 otherwise;
                        ' other names pass through.
                        Obj.Dige = IIf(底格 = "线格", IIf(书写 = "横向书写", "横线", "纵线"), 底格)

                    Next
                Case "PinYin"
                    For Each Obj As PYBox In MainBox.Children
                        Obj.FontSize = 字号
                        Obj.FontFamily = 字体
                        ' SetFont follows the FontSize and FontFamily assignments so it applies
                        ' both.
                        Obj.SetFont()

                    Next
                Case "Rows"
                    For Each Obj As RowsBox In MainBox.Children

                    Next
                Case "HanYin"
                Case "Wrap"
                    For Each Obj As WrapBox In MainBox.Children

                    Next
                Case "SW"
                    For Each Obj As SWBox In MainBox.Children

                    Next
            End Select
        Catch ex As Exception

        End Try
    End Sub
End Class
