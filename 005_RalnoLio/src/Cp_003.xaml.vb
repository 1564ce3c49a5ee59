' Lays out one character card as several linked views (MB, BS and the lists L1 to L4), each
' configured from the shared 卡 card and 行 row settings. Load runs on the Loaded event, configures
' the views in a fixed order, and raises 返回指令 progress prompts between stages. SetCon, SetC and
' SetBD later copy changed character, text and frame values from 卡 into the same views and ask
' each one to redraw. Selection calls are forwarded to all four lists.
Imports CyvoTo
Imports System.Windows.Controls
Imports System.Windows

Partial Public Class Cp_003
    ''' <summary>
    ''' 列数 is the column count for L1 and L2, scales the cells of L3 and L4, and sets the control
    ''' width.
    ''' </summary>
    Public Property 行 As New 模板.行 With {.列数 = 10, .行数 = 1}
    Public Property 卡 As New 模板.字卡
    ''' <summary>
    ''' Column count for L3 and L4. Their cell width is 卡 width × 列数 / W, so with 间距 0 the row stays
    ''' 卡 width × 列数 wide whatever W is.
    ''' </summary>
    Public Property W As Integer = 12
    ''' <summary>
    ''' Load raises this with 编号 Nothing to show a progress message before each stage.
    ''' </summary>
    Public Event 返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
    Public Event ReHP(h As Card)

    Private Sub Cp_003_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Load()
    End Sub
    Public Sub Load()
        RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容 With {.编号 = Nothing, .信息 = "正在加载例字……"})
        With Me.MB.M
            .边框 = New Thickness(1, 1, 1, 1)
            .底格 = New DLineS With {.Name = "DL_MISHIHHUIXU_GE"}
            .尺寸 = Me.卡.尺寸
            .字号 = Me.卡.字号
            .字样 = 模板.实心字样.示例字
            .卡片.汉字 = Me.卡.卡片.汉字
        End With
        ' Called after the With block so these calls see the new settings: content first, then
        ' size, then border.
        Me.MB.SetCon("")
        Me.MB.SetSize(False)
        Me.MB.SetBD()

        RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容 With {.编号 = Nothing, .信息 = "加载笔画部分……"})

        With Me.BS.B
            .Id = Me.卡.编号
            .单字 = Me.卡.卡片.汉字
            .形态 = Me.卡.形态
            .例字 = False
            ' Half size plus 2. For example, 字号 40 gives 22, and a 100×100 card gives 52×52.
            .字号 = Me.卡.字号 / 2 + 2
            .尺寸 = New Size(Me.卡.尺寸.Width / 2 + 2, Me.卡.尺寸.Height / 2 + 2)
            .底格 = New DLineS With {.Name = "空白格"}
        End With
        Me.BS.SetCon()
        Me.BS.SetBD()

        RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容 With {.编号 = Nothing, .信息 = "正在加载回米格列表部分……"})
        With Me.L1.L
            .内容 = Me.卡.卡片.汉字
            .字号 = Me.卡.字号
            .锁定 = ""
            .可调 = "1,2,3,4"
            .重复 = 模板.重复类型.顺序
            .列数 = Me.行.列数
            .尺寸 = Me.卡.尺寸
            .底格 = New DLineS With {.Name = "DL_MISHIHHUIXU_GE"}
        End With
        ' Each list follows the same sequence after its settings are assigned: 内容转音画, AddLen,
        ' SetDige, then SetBD.
        Me.L1.L.内容转音画("Cp_003:::::::::Load", 0, 2)
        Me.L1.AddLen(False, "")
        Me.L1.SetDige()
        Me.L1.SetBD("")

        RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容 With {.编号 = Nothing, .信息 = "正在加载作文格列表部分……"})
        With Me.L2.L
            .内容 = Me.卡.卡片.汉字
            .字号 = Me.卡.字号
            .锁定 = "-1"
            .可调 = "0"
            .重复 = 模板.重复类型.顺序
            .列数 = Me.行.列数
            .尺寸 = Me.卡.尺寸
            .底格 = New DLineS With {.Name = "田字格"}
        End With
        Me.L2.L.内容转音画("Cp_003:::::::::Load", 0, 2)
        Me.L2.AddLen(False, "")
        Me.L2.SetDige()
        Me.L2.SetBD("")

        '横格
        Dim 横格 As DLineS = New DLineS With {.Name = "横格"}
        ' Cells are square, with both sides taken from the card width. With width 60, 列数 10 and W
        ' 12, each cell is 50×50 and 字号 is 35×10/12 ≈ 29.17.
        With Me.L3.L
            .内容 = Me.卡.卡片.汉字
            .字号 = 35 * Me.行.列数 / W
            .锁定 = "-1"
            .可调 = "0,2,4,6,8"
            .重复 = 模板.重复类型.顺序
            .间距 = 0
            .列数 = W
            .尺寸 = New Size(Me.卡.尺寸.Width * Me.行.列数 / W, Me.卡.尺寸.Width * Me.行.列数 / W)
            .底格 = 横格
            .使用背景 = 模板.背景样式.全否
            .背景颜色 = 颜色.微透笔刷
        End With
        Me.L3.L.内容转音画("Cp_003:::::::::Load", 0, 2)
        Me.L3.AddLen(False, "")
        Me.L3.SetDige()
        Me.L3.SetBD("")

        RaiseEvent 返回指令(模板.单元事件.显示提示, New 模板.事件内容 With {.编号 = Nothing, .信息 = "正在加载横线格列表部分……"})
        With Me.L4.L
            .内容 = Me.卡.卡片.汉字
            .锁定 = "-1"
            .可调 = "0,2,4,6,8"
            .间距 = 0
            ' Same cell size as L3 but a larger font factor: 45×10/12 = 37.5 with the defaults.
            .字号 = 45 * Me.行.列数 / W
            .重复 = 模板.重复类型.顺序
            .列数 = W
            .尺寸 = New Size(Me.卡.尺寸.Width * Me.行.列数 / W, Me.卡.尺寸.Width * Me.行.列数 / W)
            .底格 = New DLineS With {.Name = "横中"}
        End With
        Me.L4.L.内容转音画("Cp_003:::::::::Load", 0, 2)
        Me.L4.AddLen(False, "")
        Me.L4.SetDige()
        Me.L4.SetBD("")
        Me.L4.SetS(False)
        ' Total width is the column count times the card width, for example 10 × 60 = 600.
        Me.Width = Me.行.列数 * Me.卡.尺寸.Width
    End Sub
    ''' <summary>
    ''' Pushes the current character to every view. It also rebuilds the stroke data of BS from
    ''' 卡.卡片.矢量, which must be split before SetLen runs.
    ''' </summary>
    Public Sub SetCon()
        Me.MB.M.卡片.汉字 = Me.卡.卡片.汉字
        Me.MB.M.文字透明 = Me.卡.文字透明
        Me.MB.SetCon("")

        Me.BS.B.单字 = Me.卡.卡片.汉字
        Me.BS.B.Id = Me.卡.编号
        Me.BS.B.笔划 = New 笔顺库 With {.全笔 = Me.卡.卡片.矢量}
        Me.BS.B.笔划.拆分("SetCon")
        Me.BS.SetLen()

        Me.L1.L.内容 = Me.卡.卡片.汉字
        Me.L1.L.文字透明度 = Me.卡.文字透明
        Me.L1.L.文字颜色 = Me.卡.文字颜色
        Me.L1.SetC("")

        Me.L2.L.内容 = Me.卡.卡片.汉字
        Me.L2.L.文字透明度 = Me.卡.文字透明
        Me.L2.L.文字颜色 = Me.卡.文字颜色
        Me.L2.SetC("")

        Me.L3.L.内容 = Me.卡.卡片.汉字
        Me.L3.L.文字透明度 = Me.卡.文字透明
        Me.L3.L.文字颜色 = Me.卡.文字颜色
        Me.L3.SetC("")

        Me.L4.L.内容 = Me.卡.卡片.汉字
        Me.L4.L.文字透明度 = Me.卡.文字透明
        Me.L4.L.文字颜色 = Me.卡.文字颜色
        Me.L4.SetC("")
    End Sub
    ''' <summary>
    ''' Copies font, size, color and transparency into MB and the lists. BS is not changed here.
    ''' </summary>
    Public Sub SetC()
        Me.MB.M.文字透明 = Me.卡.文字透明
        Me.MB.M.字号 = Me.卡.字号
        Me.MB.M.字体 = Me.卡.字体
        Me.MB.SetCon("")


        Me.L1.L.文字透明度 = Me.卡.文字透明
        Me.L1.L.文字颜色 = Me.卡.文字颜色
        Me.L1.L.字号 = Me.卡.字号
        Me.L1.L.字体 = Me.卡.字体
        Me.L1.SetC("")

        Me.L2.L.文字透明度 = Me.卡.文字透明
        Me.L2.L.文字颜色 = Me.卡.文字颜色
        Me.L2.L.字号 = Me.卡.字号
        Me.L2.L.字体 = Me.卡.字体
        Me.L2.SetC("")

        Me.L3.L.文字透明度 = Me.卡.文字透明
        Me.L3.L.文字颜色 = Me.卡.文字颜色
        ' Int drops the fraction. 字号 48 with W 12 gives 40, and 字号 50 gives 41.
        Me.L3.L.字号 = Int(Me.卡.字号 * 10 / W)
        Me.L3.L.字体 = Me.卡.字体
        Me.L3.SetC("")

        Me.L4.L.文字透明度 = Me.卡.文字透明
        Me.L4.L.文字颜色 = Me.卡.文字颜色
        Me.L4.L.字号 = Int(Me.卡.字号 * 10 / W)
        Me.L4.L.字体 = Me.卡.字体
        Me.L4.SetC("")
    End Sub
    Public Sub SetBD()
        ' 线框透明 is divided by 100 for Opacity, so 75 becomes 0.75. MB and the lists receive the raw
        ' value.
        Me.BD.Opacity = Me.卡.线框透明 / 100
        Me.BD.BorderBrush = Me.卡.线框颜色
        Me.MB.M.底格透明 = Me.卡.底格透明
        Me.MB.M.底格颜色 = Me.卡.底格颜色
        Me.MB.M.线框透明 = Me.卡.线框透明
        Me.MB.M.线框颜色 = Me.卡.线框颜色
        Me.MB.SetBD()

        Me.L1.L.底格透明度 = Me.卡.底格透明
        Me.L1.L.底格颜色 = Me.卡.底格颜色
        Me.L1.L.线框透明度 = Me.卡.线框透明
        Me.L1.L.线框颜色 = Me.卡.线框颜色
        Me.L1.SetBD("")

        Me.L2.L.底格透明度 = Me.卡.底格透明
        Me.L2.L.底格颜色 = Me.卡.底格颜色
        Me.L2.L.线框透明度 = Me.卡.线框透明
        Me.L2.L.线框颜色 = Me.卡.线框颜色
        Me.L2.SetBD("")

        Me.L3.L.底格透明度 = Me.卡.底格透明
        Me.L3.L.底格颜色 = Me.卡.底格颜色
        Me.L3.L.线框透明度 = Me.卡.线框透明
        Me.L3.L.线框颜色 = Me.卡.线框颜色
        Me.L3.SetBD("")

        Me.L4.L.底格透明度 = Me.卡.底格透明
        Me.L4.L.底格颜色 = Me.卡.底格颜色
        Me.L4.L.线框透明度 = Me.卡.线框透明
        Me.L4.L.线框颜色 = Me.卡.线框颜色
        Me.L4.SetBD("")
    End Sub
    Public Sub SetSize()
    End Sub
    ''' <summary>
    ''' Passes the card on unchanged as this control's own ReHP event.
    ''' </summary>
    Private Sub BS_ReHP(h As Card)
        RaiseEvent ReHP(h)
    End Sub

    ''' <summary>
    ''' Forwards to each of the four lists in turn.
    ''' </summary>
    Public Sub 取消多选()
        Me.L1.取消多选()
        Me.L2.取消多选()
        Me.L3.取消多选()
        Me.L4.取消多选()
    End Sub

    ''' <summary>
    ''' Passes the same column index, with False, to L1 through L4.
    ''' </summary>
    Public Sub 选择整列(列 As Integer)
        Me.L1.选择整列(列, False)
        Me.L2.选择整列(列, False)
        Me.L3.选择整列(列, False)
        Me.L4.选择整列(列, False)
    End Sub
End Class
