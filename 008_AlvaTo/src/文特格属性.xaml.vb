' Turns the edits made in a cell-property panel into changes on one shared 特格 object, 特殊格, and
' passes them to listeners through the 返回指令 event. Each handler takes an index, command string,
' color, number or thickness from a child control and writes the matching field of 特殊格. It then
' raises 返回指令 with a unit-event code. Most handlers put all of 特殊格, serialized as JSON, into the
' event content; the text-style and content-type handlers send empty content, and a few handlers
' raise nothing, so their changes travel only with the next serialized event. 特格属性显示 starts a
' separate path: it sends a request through RalnoLio.全局.请求 and, if approved, pushes the full state
' as 重载板面 on the UI thread.
Imports System.Windows
Imports System.Windows.Media
Imports Newtonsoft.Json
Imports System.Diagnostics
Imports QuaraLor
Public Class 文特格属性
    Public Property 已加载 As Boolean = False
    ''' <summary>
    ''' Handed to the DigeSel dialog opened from 当前底格_返回指令.
    ''' </summary>
    Public Property 版本 As CyvoTo.软件版本 = CyvoTo.软件版本.标准版
    ''' <summary>
    ''' Divisor for the two offset handlers, which store offsets as fractions of the cell size. With
    ''' the default 50×50, a horizontal value of 10 becomes 0.2. A zero width or height gives an
    ''' infinite or NaN offset.
    ''' </summary>
    Public Property 单元尺寸 As New Size(50, 50)
    ''' <summary>
    ''' 单元附加属性内容
    ''' </summary>
    Private 特殊格 As New RalnoLio.模板.特格
    ''' <summary>
    ''' 返回指令
    ''' </summary>
    Public Event 返回指令(ByVal 指令 As RalnoLio.模板.单元事件, ByVal 内容 As RalnoLio.模板.事件内容)
    ''' <summary>
    ''' Maps a style command to a 字样 value and a unit event. The event carries an empty 事件内容(0), not
    ''' the serialized 特殊格, so listeners get only the event code. An unrecognised command changes
    ''' nothing and raises nothing.
    ''' </summary>
    Private Sub 文字样式_返回指令(指令 As String)
        Dim CC As New RalnoLio.模板.事件内容(0)

        Select Case 指令
            Case "默认"
                特殊格.字样 = RalnoLio.模板.实心字样.空心
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载默认, CC)
            Case "例字"
                特殊格.字样 = RalnoLio.模板.实心字样.描红
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载例字, CC)
            Case "描红"
                特殊格.字样 = RalnoLio.模板.实心字样.图片
                特殊格.字色 = 文字颜色.选色
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载描红, CC)
            ' The "空白" command raises 首行缩进, not a load event of its own.
            Case "空白"
                特殊格.字样 = RalnoLio.模板.实心字样.笔画
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.首行缩进, CC)
            Case "散点"
                特殊格.叠加 = RalnoLio.模板.叠加形态.临摹
                特殊格.字样 = RalnoLio.模板.实心字样.散点
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载散点, CC)
            Case "解析"
                特殊格.叠加 = RalnoLio.模板.叠加形态.临摹
                特殊格.字样 = RalnoLio.模板.实心字样.解析
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载解析, CC)
            Case "笔势"
                特殊格.叠加 = RalnoLio.模板.叠加形态.临摹
                特殊格.字样 = RalnoLio.模板.实心字样.颜色笔画
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载笔势, CC)
            ' "空心" clears 字样 to 无 and raises 缩小图片.
            Case "空心"
                特殊格.字样 = RalnoLio.模板.实心字样.无

                RaiseEvent 返回指令(RalnoLio.模板.单元事件.缩小图片, CC)
        End Select

    End Sub
    ''' <summary>
    ''' Index-based version of the style choice. It changes 特殊格 only and raises no event, so
    ''' listeners see the new 字样 only when a later event serializes 特殊格. Indices outside 0–5 leave
    ''' 字样 as it was.
    ''' </summary>
    Private Sub 文字样式_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Dim N = 数据.单选
        Select Case N
            Case 0
                特殊格.字样 = RalnoLio.模板.实心字样.空心
            Case 1
                特殊格.字样 = RalnoLio.模板.实心字样.描红
            Case 2
                特殊格.字样 = RalnoLio.模板.实心字样.图片
                特殊格.字色 = 文字颜色.选色
            Case 3
                特殊格.字样 = RalnoLio.模板.实心字样.无
            Case 4
                特殊格.字样 = RalnoLio.模板.实心字样.解析
            Case 5
                特殊格.字样 = RalnoLio.模板.实心字样.笔画
        End Select
    End Sub
    ''' <summary>
    ''' Only return type 0 is handled. The JSON is deserialized into 字库 purely as a check and the
    ''' result is discarded. If the text does not parse, the exception is traced and no event is
    ''' raised. Valid text is forwarded unchanged in CC.信息.
    ''' </summary>
    Private Sub 文字字体_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)

        Dim CC As New RalnoLio.模板.事件内容(0)
        Try
            Select Case 类型
                Case 0
                    JsonConvert.DeserializeObject(Of QuaraLor.系统字体.字库)(数据)
                    CC.信息 = 数据

                    RaiseEvent 返回指令(RalnoLio.模板.单元事件.更新属性, CC)
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Index 0 raises 显示全部 and leaves 状态 unchanged. Indices 1–8 set 状态 and raise the matching load
    ''' event. Every event here carries empty content. Other indices do nothing.
    ''' </summary>
    Private Sub 文字类型_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Dim CC As New RalnoLio.模板.事件内容(0)

        Select Case 数据.单选
            Case 0
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.显示全部, CC)
            Case 1
                特殊格.状态 = RalnoLio.模板.内容类型.汉字
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载汉字, CC)
            Case 2
                特殊格.状态 = RalnoLio.模板.内容类型.部首
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载部首, CC)
            Case 3
                特殊格.状态 = RalnoLio.模板.内容类型.拼音
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载拼音, CC)
            Case 4
                特殊格.状态 = RalnoLio.模板.内容类型.字母
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载字母, CC)
            Case 5
                特殊格.状态 = RalnoLio.模板.内容类型.笔画
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载笔画, CC)
            Case 6
                特殊格.状态 = RalnoLio.模板.内容类型.控笔
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载控笔, CC)
            Case 7
                特殊格.状态 = RalnoLio.模板.内容类型.图片
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载图片, CC)
            Case 8
                特殊格.状态 = RalnoLio.模板.内容类型.笔顺
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载笔顺, CC)
        End Select
    End Sub
    ''' <summary>
    ''' Acts only on return type 3. "默认值" sets the fixed size 49.99. Any other text goes through
    ''' 转数字. Both branches then send the serialized state as 字符字号.
    ''' </summary>
    Private Sub 文字字号_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)
        Select Case 类型
            Case 3
                Select Case 数据
                    Case ("默认值")
                        特殊格.字号 = 49.99
                        Dim CC As New RalnoLio.模板.事件内容(0)
                        CC.信息 = JsonConvert.SerializeObject(特殊格)
                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.字符字号, CC)
                    Case Else
                        特殊格.字号 = CyvoTo.替换.转数字(数据)
                        Dim CC As New RalnoLio.模板.事件内容(0)
                        CC.信息 = JsonConvert.SerializeObject(特殊格)
                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.字符字号, CC)
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Each color handler wraps the chosen color in a new SolidColorBrush, stores it in its own
    ''' field of 特殊格, and sends the whole object so the receiver gets every other setting too.
    ''' </summary>
    Private Sub 文字颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        特殊格.字色 = New SolidColorBrush(色.色彩)
        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)

        RaiseEvent 返回指令(RalnoLio.模板.单元事件.文字颜色, CC)
    End Sub
    Private Sub 底格颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        特殊格.格色 = New SolidColorBrush(色.色彩)
        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)

        RaiseEvent 返回指令(RalnoLio.模板.单元事件.底格颜色, CC)
    End Sub
    Private Sub 背景颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        特殊格.背色 = New SolidColorBrush(色.色彩)
        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)

        RaiseEvent 返回指令(RalnoLio.模板.单元事件.背景颜色, CC)
    End Sub

    ''' <summary>
    ''' When M is True, IIf stores 101, the same value the 默认值 branches below store. Otherwise the
    ''' slider value V is stored as given.
    ''' </summary>
    Private Sub 文字透明_返回单值(M As Boolean, V As Single)
        特殊格.字透 = IIf(M, 101, V)
        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)

        RaiseEvent 返回指令(RalnoLio.模板.单元事件.文字透明, CC)
    End Sub
    Private Sub 底格透明_返回单值(M As Boolean, V As Single)
        特殊格.格透 = IIf(M, 101, V)
        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)

        RaiseEvent 返回指令(RalnoLio.模板.单元事件.底格透明, CC)
    End Sub
    ''' <summary>
    ''' Stores 背透, then raises the 背景颜色 event, as 背景颜色_返回数据 does.
    ''' </summary>
    Private Sub 背景透明_返回单值(M As Boolean, V As Single)
        特殊格.背透 = IIf(M, 101, V)
        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)

        RaiseEvent 返回指令(RalnoLio.模板.单元事件.背景颜色, CC)
    End Sub

    ''' <summary>
    ''' M is ignored. V is divided by the cell width so the offset scales with the cell; the
    ''' existing Y is carried over because Point is rebuilt whole.
    ''' </summary>
    Private Sub 横向校正_返回单值(M As Boolean, V As Single)
        特殊格.位移 = New Point(V / 单元尺寸.Width, 特殊格.位移.Y)

        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.特格位移, CC)
    End Sub
    ''' <summary>
    ''' Mirror of the horizontal handler: V is divided by 单元尺寸.Height and X is kept.
    ''' </summary>
    Private Sub 纵向矫正_返回单值(M As Boolean, V As Single)
        特殊格.位移 = New Point(特殊格.位移.X, V / 单元尺寸.Height)


        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.特格位移, CC)
    End Sub
    ''' <summary>
    ''' Maps indices 0–10 to grid names. An index outside that range keeps the previous name but
    ''' still raises 底格样式 with the current state.
    ''' </summary>
    Private Sub 当前底格_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Select Case 数据.单选
            Case 0
                特殊格.格子 = "默认格"
            Case 1
                特殊格.格子 = "米字格"
            Case 2
                特殊格.格子 = "田字格"
            Case 3
                特殊格.格子 = "井字格"
            Case 4
                特殊格.格子 = "回字格"
            Case 5
                特殊格.格子 = "拼音格"
            Case 6
                特殊格.格子 = "两线三格"
            Case 7
                特殊格.格子 = "方格"
            Case 8
                特殊格.格子 = "方圆格"
            Case 9
                特殊格.格子 = "线格"
            Case 10
                特殊格.格子 = "线条"
        End Select

        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.底格样式, CC)
    End Sub
    ''' <summary>
    ''' Maps toolbar command names to stored grid names. Two of them differ: "四线三格" is stored as
    ''' "两线三格" and "圆格" as "方圆格". An unknown command still raises 底格样式 with the unchanged state.
    ''' </summary>
    Private Sub 当前底格_返回指令(指令 As String)
        Dim CC As New RalnoLio.模板.事件内容(0)

        Select Case 指令
            Case "默认格"
                特殊格.格子 = "默认格"
            Case "米字格"
                特殊格.格子 = "米字格"
            Case "田字格"
                特殊格.格子 = "田字格"
            Case "井字格"
                特殊格.格子 = "井字格"
            Case "回字格"
                特殊格.格子 = "回字格"
            Case "拼音格"
                特殊格.格子 = "拼音格"
            Case "四线三格"
                特殊格.格子 = "两线三格"
            Case "方格"
                特殊格.格子 = "方格"
            Case "圆格"
                特殊格.格子 = "方圆格"
            Case "线格"
                特殊格.格子 = "线格"
            Case "线条"
                特殊格.格子 = "线条"
            ' "更多" opens DigeSel modally, passing the current 版本. It routes that dialog's events
            ' into 接收指令 and returns, so no 底格样式 event is raised from here.
            Case "更多"
                指令 = "更多底格"
                Dim DD As New DigeSel With {.版本 = 版本}
                AddHandler DD.返回指令, AddressOf 接收指令
                DD.ShowDialog()
                Exit Sub
        End Select

        CC.信息 = JsonConvert.SerializeObject(特殊格)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.底格样式, CC)

    End Sub
    ''' <summary>
    ''' Receives events from the grid dialogs, including the designer it opens itself, because that
    ''' designer is also wired back to this method. Nothing here catches exceptions, so a 信息 that is
    ''' not valid 行 JSON makes the deserialization throw to the raiser.
    ''' </summary>
    Private Sub 接收指令(指令 As RalnoLio.模板.单元事件, 内容 As RalnoLio.模板.事件内容)
        Select Case 指令
            Case RalnoLio.模板.单元事件.底格设计器
                Dim DD As New 底格设计器
                AddHandler DD.返回指令, AddressOf 接收指令

                ' The designer is set to hide rather than close; ShowDialog blocks until it does.
                DD.关闭 = RalnoLio.模板.窗口关闭.隐藏
                DD.ShowDialog()
            ' This sets the grid name and sends the serialized state as 底格样式.
            Case RalnoLio.模板.单元事件.自定底格
                特殊格.格子 = 内容.信息
                Dim CC As New RalnoLio.模板.事件内容(0)
                CC.信息 = JsonConvert.SerializeObject(特殊格)
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.底格样式, CC)

            ' Both events carry a serialized row; only the name of its grid is copied into 特殊格.
            Case RalnoLio.模板.单元事件.自定义底格设计, RalnoLio.模板.单元事件.内容更新选中单元
                Dim BB = JsonConvert.DeserializeObject(Of RalnoLio.模板.行)(内容.信息)
                特殊格.格子 = BB.底格.Name
                Dim CC As New RalnoLio.模板.事件内容(0)
                CC.信息 = JsonConvert.SerializeObject(特殊格)
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.底格样式, CC)
        End Select
    End Sub
    ''' <summary>
    ''' Index 0 gives 叠加, index 1 gives 虚空, and any other index, including negatives, gives 临摹. The
    ''' result is sent as 机构对齐.
    ''' </summary>
    Private Sub 叠加样式_返回选择(数据 As QuaraLor.项目选择.返回数据)
        Select Case 数据.单选
            Case 0
                特殊格.叠加 = RalnoLio.模板.叠加形态.叠加
            Case 1
                特殊格.叠加 = RalnoLio.模板.叠加形态.虚空
            Case Else
                特殊格.叠加 = RalnoLio.模板.叠加形态.临摹
        End Select

        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.机构对齐, CC)
    End Sub
    ''' <summary>
    ''' Like the other color handlers, but the base-character color is reported as 机构对齐.
    ''' </summary>
    Private Sub 底字颜色_返回颜色(色 As CyvoTo.颜色.色彩)
        特殊格.底色 = New SolidColorBrush(色.色彩)
        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.机构对齐, CC)
    End Sub
    Private Sub 底字透明_返回单值(M As Boolean, V As Single)
        特殊格.底透 = IIf(M, 101, V)

        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.机构对齐, CC)
    End Sub
    ''' <summary>
    ''' Only X and Y of the three-component value are used, as the first and last stroke. Z is
    ''' ignored.
    ''' </summary>
    Private Sub 笔顺区间_返回默认(默认 As Boolean, 值 As CyvoTo.维度.三维)
        特殊格.笔划.默认 = 默认
        特殊格.笔划.起笔 = 值.X
        特殊格.笔划.落笔 = 值.Y

        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.笔顺区间, CC)
    End Sub
    Private Sub 边框粗细_返回边框(四 As Thickness)
        Trace.WriteLine("边框粗细_返回边框:" & 四.ToString)
        特殊格.边框 = 四
        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.边框粗细, CC)
    End Sub
    ''' <summary>
    ''' True replaces the thickness with RalnoLio.模板.默认边框 and ignores 值. False stores 值 as given.
    ''' </summary>
    Private Sub 边框粗细_返回默认(值 As Thickness, 默认 As Boolean)
        Select Case 默认
            Case True
                特殊格.边框 = RalnoLio.模板.默认边框
            Case False
                特殊格.边框 = 值
        End Select
        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.边框粗细, CC)
    End Sub
    ''' <summary>
    ''' 类型 is ignored; only the command text matters. "删除设定" acts at once. The two wider clears
    ''' first ask for confirmation through a 14-point dialog and go ahead only when the answer is
    ''' True.
    ''' </summary>
    Private Sub 删除设定_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)

        Select Case 数据
            Case ("删除设定")
                Dim CC As New RalnoLio.模板.事件内容(0)
                CC.信息 = JsonConvert.SerializeObject(特殊格)
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.删除选择的所有设定, CC)
            Case ("清理该组")
                If FenmetraControls.Msg.询问("该操作将把该控件的所有单元设定全部恢复到初始设置,请谨慎操作", 200, Nothing, 14) = False Then Exit Sub
                Dim CC As New RalnoLio.模板.事件内容(0)
                CC.信息 = JsonConvert.SerializeObject(特殊格)
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.删除全部单元设定, CC)

            Case ("清理全部")
                If FenmetraControls.Msg.询问("该操作将把该字帖的所有单元设定全部删除恢复到最原始的初始设置,请谨慎操作", 200, Nothing, 14) = True Then

                    Dim CC As New RalnoLio.模板.事件内容(0)
                    CC.信息 = JsonConvert.SerializeObject(特殊格)
                    RaiseEvent 返回指令(RalnoLio.模板.单元事件.删除页面所有单元设定, CC)
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Unlike its siblings, 类型 arrives as a String here, so the Case 3 test depends on VB's
    ''' implicit conversion between the string and the number. "默认值" stores 101, the same value the
    ''' slider's default flag stores.
    ''' </summary>
    Private Sub 底字透明_返回数据(类型 As String, 数据 As String)

        Select Case 类型
            Case 3
                Select Case 数据
                    Case ("默认值")
                        特殊格.底透 = 101
                        Dim CC As New RalnoLio.模板.事件内容(0)
                        CC.信息 = JsonConvert.SerializeObject(特殊格)
                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.机构对齐, CC)
                    Case Else
                        特殊格.底透 = CyvoTo.替换.转数字(数据)
                        Dim CC As New RalnoLio.模板.事件内容(0)
                        CC.信息 = JsonConvert.SerializeObject(特殊格)
                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.机构对齐, CC)
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Text-box form of the grid transparency. 默认值 stores 101, and any other text goes through 转数字.
    ''' </summary>
    Private Sub 底格透明_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)
        Select Case 类型
            Case 3
                Select Case 数据
                    Case ("默认值")
                        特殊格.格透 = 101
                        Dim CC As New RalnoLio.模板.事件内容(0)
                        CC.信息 = JsonConvert.SerializeObject(特殊格)
                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.底格透明, CC)
                    Case Else
                        特殊格.格透 = CyvoTo.替换.转数字(数据)
                        Dim CC As New RalnoLio.模板.事件内容(0)
                        CC.信息 = JsonConvert.SerializeObject(特殊格)
                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.底格透明, CC)
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Text-box form of the background transparency. It raises 背景颜色, as the slider version does.
    ''' </summary>
    Private Sub 背景透明_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)
        Select Case 类型
            Case 3
                Select Case 数据
                    Case ("默认值")
                        特殊格.背透 = 101
                        Dim CC As New RalnoLio.模板.事件内容(0)
                        CC.信息 = JsonConvert.SerializeObject(特殊格)
                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.背景颜色, CC)
                    Case Else
                        特殊格.背透 = CyvoTo.替换.转数字(数据)
                        Dim CC As New RalnoLio.模板.事件内容(0)
                        CC.信息 = JsonConvert.SerializeObject(特殊格)
                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.背景颜色, CC)
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Both branches run the same conversion, so "默认值" is also passed through 转数字 before being
    ''' divided by the cell width.
    ''' </summary>
    Private Sub 横向校正_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)
        Select Case 类型
            Case 3
                Select Case 数据
                    Case ("默认值")
                        特殊格.位移 = New Point(CyvoTo.替换.转数字(数据) / 单元尺寸.Width, 特殊格.位移.Y)
                        Dim CC As New RalnoLio.模板.事件内容(0)
                        CC.信息 = JsonConvert.SerializeObject(特殊格)
                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.特格位移, CC)
                    Case Else
                        特殊格.位移 = New Point(CyvoTo.替换.转数字(数据) / 单元尺寸.Width, 特殊格.位移.Y)
                        Dim CC As New RalnoLio.模板.事件内容(0)
                        CC.信息 = JsonConvert.SerializeObject(特殊格)
                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.特格位移, CC)
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Same pattern as 横向校正_返回数据, dividing by the cell height and keeping X.
    ''' </summary>
    Private Sub 纵向矫正_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)
        Select Case 类型
            Case 3
                Select Case 数据
                    Case ("默认值")
                        特殊格.位移 = New Point(特殊格.位移.X, CyvoTo.替换.转数字(数据) / 单元尺寸.Height)
                        Dim CC As New RalnoLio.模板.事件内容(0)
                        CC.信息 = JsonConvert.SerializeObject(特殊格)
                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.特格位移, CC)
                    Case Else
                        特殊格.位移 = New Point(特殊格.位移.X, CyvoTo.替换.转数字(数据) / 单元尺寸.Height)
                        Dim CC As New RalnoLio.模板.事件内容(0)
                        CC.信息 = JsonConvert.SerializeObject(特殊格)
                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.特格位移, CC)
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Text-command twin of 文字类型_返回选择, keyed by content-type names instead of indices. Events carry
    ''' empty content.
    ''' </summary>
    Private Sub 文字类型_返回指令(指令 As String)
        Dim CC As New RalnoLio.模板.事件内容(0)
        Select Case 指令
            Case "默认"
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.显示全部, CC)
            Case "汉字"
                特殊格.状态 = RalnoLio.模板.内容类型.汉字
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载汉字, CC)
            Case "部首"
                特殊格.状态 = RalnoLio.模板.内容类型.部首
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载部首, CC)
            Case "拼音"
                特殊格.状态 = RalnoLio.模板.内容类型.拼音
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载拼音, CC)
            Case "字母"
                特殊格.状态 = RalnoLio.模板.内容类型.字母
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载字母, CC)
            Case "笔画"
                特殊格.状态 = RalnoLio.模板.内容类型.笔画
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载笔画, CC)
            Case "控笔"
                特殊格.状态 = RalnoLio.模板.内容类型.控笔
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载控笔, CC)
            Case "图片"
                特殊格.状态 = RalnoLio.模板.内容类型.图片
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载图片, CC)
            Case "笔顺"
                特殊格.状态 = RalnoLio.模板.内容类型.笔顺
                RaiseEvent 返回指令(RalnoLio.模板.单元事件.加载笔顺, CC)
        End Select

    End Sub
    Public Property 为模 As Boolean = False
    ''' <summary>
    ''' Each recognised command flips one sync flag, so sending it twice restores the flag. Rows,
    ''' columns, cross-row and cross-page accept a long and a short name. 整格 and 整组 accept only the
    ''' short form. The rules are always copied back to the 复制规则 control, even for an unknown
    ''' command, so it reflects the current flags.
    ''' </summary>
    Private Sub 复制规则_返回指令(指令 As String)

        Dim CC As New RalnoLio.模板.事件内容(0)
        Select Case 指令
            Case ("整行同步"), ("整行")
                特殊格.规则.整行同步 = Not 特殊格.规则.整行同步
            Case ("整列同步"), ("整列")
                特殊格.规则.整列同步 = Not 特殊格.规则.整列同步
            Case ("整格")
                特殊格.规则.整格同步 = Not 特殊格.规则.整格同步
            Case ("整组")
                特殊格.规则.整组同步 = Not 特殊格.规则.整组同步
            Case ("跨行同步"), ("跨行")
                特殊格.规则.跨行同步 = Not 特殊格.规则.跨行同步
            Case ("跨页同步"), ("跨页")
                特殊格.规则.跨页同步 = Not 特殊格.规则.跨页同步
        End Select
        复制规则.规则 = 特殊格.规则
        CC.信息 = JsonConvert.SerializeObject(特殊格)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.复制规则, CC)

    End Sub
    Private Sub 清除设置_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)

    End Sub
    ''' <summary>
    ''' "原始内容" sets 原始 and "独立内容" sets 调用. Any other command leaves 属性 unchanged but still sends
    ''' 内容属性.
    ''' </summary>
    Private Sub 文字属性_返回指令(指令 As String)
        Dim CC As New RalnoLio.模板.事件内容(0)
        Select Case 指令
            Case "原始内容"
                特殊格.属性 = RalnoLio.模板.内容属性.原始
            Case "独立内容"
                特殊格.属性 = RalnoLio.模板.内容属性.调用
        End Select
        CC.信息 = JsonConvert.SerializeObject(特殊格)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.内容属性, CC)
    End Sub
    ''' <summary>
    ''' Command-string version of 叠加样式_返回选择. Only "默认" and "空白" are named; every other string falls
    ''' to 临摹.
    ''' </summary>
    Private Sub 叠加样式_返回指令(指令 As String)

        Select Case 指令
            Case "默认"
                特殊格.叠加 = RalnoLio.模板.叠加形态.叠加
            Case "空白"
                特殊格.叠加 = RalnoLio.模板.叠加形态.虚空
            Case Else
                特殊格.叠加 = RalnoLio.模板.叠加形态.临摹
        End Select
        Dim CC As New RalnoLio.模板.事件内容(0)
        CC.信息 = JsonConvert.SerializeObject(特殊格)
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.机构对齐, CC)
    End Sub

    ''' <summary>
    ''' Runs on both show and hide. It resets the style picker and, when the color control has its
    ''' default flag set, restores the adjustable brush. No event is raised, so listeners learn of
    ''' the brush only through a later serialized event.
    ''' </summary>
    Private Sub 文特格属性_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        文字样式.默认 = 0
        If 文字颜色.有默认 = True Then
            特殊格.字色 = CyvoTo.颜色.可调笔刷
        End If

    End Sub
    ''' <summary>
    ''' Text-box form of the text transparency. "默认值" stores 101, and other text goes through 转数字.
    ''' </summary>
    Private Sub 文字透明_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)
        Select Case 类型
            Case 3
                Select Case 数据
                    Case ("默认值")
                        特殊格.字透 = 101
                        Dim CC As New RalnoLio.模板.事件内容(0)
                        CC.信息 = JsonConvert.SerializeObject(特殊格)
                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.文字透明, CC)
                    Case Else
                        特殊格.字透 = CyvoTo.替换.转数字(数据)
                        Dim CC As New RalnoLio.模板.事件内容(0)
                        CC.信息 = JsonConvert.SerializeObject(特殊格)
                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.文字透明, CC)
                End Select
        End Select
    End Sub

    Private Sub 复制规则_返回选择(数据 As QuaraLor.项目选择.返回数据)

    End Sub
    ''' <summary>
    ''' Public entry point that asks for the whole panel state to be pushed to listeners. The
    ''' request goes through 返回, and the state arrives only if the request is approved.
    ''' </summary>
    Public Sub 特格属性显示()
        返回("特格属性显示", RalnoLio.模板.操作对象.对象单元)
    End Sub
    Public Event 返回数据(T As RalnoLio.模板.特格, 对 As RalnoLio.模板.操作对象, 提示 As String)
    ''' <summary>
    ''' Builds an operation record tagged "特殊格属性返回" with number 666 and the given data and target.
    ''' It wraps the record in a new 请求, subscribes QQ_数据执行 to that request and runs it. Each call
    ''' creates and subscribes a fresh request.
    ''' </summary>
    Private Sub 返回(ByVal 数据 As String, Optional 目标 As RalnoLio.模板.操作对象 = RalnoLio.模板.操作对象.对象单元)
        Dim QQ As New RalnoLio.全局.操作记录
        QQ.操作 = "特殊格属性返回"
        QQ.编号 = 666
        QQ.数据 = 数据
        QQ.目标 = 目标
        Dim CM As New RalnoLio.全局.请求 With {.CZ = QQ}

        AddHandler CM.数据执行, AddressOf QQ_数据执行
        CM.执行(QQ)
    End Sub
    ''' <summary>
    ''' A refused request (可以 False) ends here silently. Dispatcher.Invoke runs 延迟执行 synchronously
    ''' on the thread that owns this control, whichever thread raised 数据执行. The object array
    ''' supplies RunHandler's two arguments in order.
    ''' </summary>
    Private Sub QQ_数据执行(可以 As Boolean, 数据 As String, 目标 As RalnoLio.模板.操作对象)
        If 可以 = True Then
            Me.Dispatcher.Invoke(New RunHandler(AddressOf 延迟执行), {数据, 目标})
        End If
    End Sub
    Delegate Sub RunHandler(数据 As String, 目标 As RalnoLio.模板.操作对象)
    Private Sub 延迟执行(数据 As String, 目标 As RalnoLio.模板.操作对象)
        Try
            Dim cc As New RalnoLio.模板.事件内容(0)
            ' Holding Left Alt or either Shift key when the callback arrives suppresses the reload
            ' entirely.
            If System.Windows.Input.Keyboard.IsKeyDown(Input.Key.LeftAlt) = True Then Exit Sub
            If System.Windows.Input.Keyboard.IsKeyDown(Input.Key.LeftShift) = True Then Exit Sub
            If System.Windows.Input.Keyboard.IsKeyDown(Input.Key.RightShift) = True Then Exit Sub

            Trace.WriteLine("特殊格边框===============" & 特殊格.边框.ToString)
            ' If the transparency control is at its default, 字透 is forced to 101 before sending,
            ' so the reload carries the default value whatever a slider stored earlier.
            If 文字透明.有默认 = True Then
                特殊格.字透 = 101
            End If
            cc.信息 = JsonConvert.SerializeObject(特殊格)
            RaiseEvent 返回指令(RalnoLio.模板.单元事件.重载板面, cc)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
End Class
