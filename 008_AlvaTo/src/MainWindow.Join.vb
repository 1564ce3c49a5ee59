Imports CyvoTo
Imports RalnoLio.模板
Imports Newtonsoft.Json

''' <summary>
''' The rest of the main window's commands: the picture list the picture setter asks for when it
''' closes, the picture a new list entry brings, the stroke and radical entry and the grid designer
''' the pickers ask for, the upgrade question the pickers ask where the edition lacks a feature, and
''' the cell pickers' replies, which go back to the page's card of the cell.
''' </summary>
Partial Public Class MainWindow

    Private WithEvents 图像列表 As New 图像列表器
    ''' <summary>The page's card whose cell asked the handwriting picker.</summary>
    Private 手写卡 As New Card

    Private Sub 执行更多(指令 As 单元事件, 内容 As 事件内容)
        Select Case 指令
            Case 单元事件.图片在右
                图像列表.BgList = Box.页参.Pic
                图像列表.总页 = Box.Pnum
                图像列表.版本 = Box.版本
                图像列表.Show()
            Case 单元事件.添加图片
                ' A background-window picture's row opens the background window, so the picture never becomes a setter picture.
                Dim 图 = JsonConvert.DeserializeObject(Of 图片)(内容.信息)
                If 背景窗图(图.编号) Then ReSelect("弹出背景编辑窗口") : Exit Select
                Dim T As New 图片设置器 With {.版本 = Box.版本, .页码 = 当前, .图 = 图, .背透 = If(页面板()?.背景透明, 50), .页面 = 页尺寸()}
                AddHandler T.返回指令, AddressOf 执行指令
                T.加载()
                T.ShowDialog()
            Case 单元事件.添加笔, 单元事件.添加部首
                ' The entry stores strokes under Fonts\笔画区 and radicals under Fonts\部首区.
                Dim L As New 笔画录入器 With {.关闭 = True, .标记号 = 内容.编号, .信息 = 内容.信息,
                    .事件 = If(指令 = 单元事件.添加笔, 单元事件.笔画录入, 单元事件.部首录入)}
                AddHandler L.返回指令, AddressOf 执行指令
                L.ShowDialog()
            Case 单元事件.编辑单字
                ' The grid picker's add tile asks for a new grid, which the grid designer makes.
                执行指令(单元事件.自制底格, 内容)
            Case 单元事件.选择笔画
                ' A stroke cell of its own content (独立内容) takes the picked stroke into its special
                ' cell, not into the page's card.
                Dim U = 单元于(内容)
                Dim S As New 部首选择器 With {.关闭 = True, .版本 = Box.版本, .编号 = 内容.编号, .标记号 = 内容.编号, .信息 = 内容.信息, .卡片 = U.卡片}
                AddHandler S.返回指令, Sub(z, c)
                                          If z <> 单元事件.字根选择 Then 执行指令(z, c) : Return
                                          特格于(U.编号, U.状态).文字 = JsonConvert.DeserializeObject(Of Card)(c.信息).汉字
                                          页面板()?.ModiEli("选择笔画")
                                      End Sub
                S.SetBi()
                S.ShowDialog()
            Case 单元事件.显示二值化图片, 单元事件.再次提示, 单元事件.非机构版
                ' The pickers send the upgrade question itself; the feature stays closed either way.
                If FenmetraControls.Msg.询问(内容.信息) Then 执行指令(单元事件.升级闲置版, 内容)
            Case 单元事件.字根选择
                ' 部首选择器 replies with the card it was given, its 部首 picked.
                回卡(JsonConvert.DeserializeObject(Of Card)(内容.信息))
            Case 单元事件.拼音, 单元事件.图片内容, 单元事件.清理控笔, 单元事件.单元输入
                ' 拼音组合器 (reading), 控笔选择器 (character), 区块设置器 (block saved) and a cell edited in
                ' place (单元输入) reply with the cell.
                回卡(单元卡(内容))
            Case 单元事件.手写字体
                手写卡.手写 = JsonConvert.DeserializeObject(Of Card)(内容.信息).手写
                回卡(手写卡)
            Case 单元事件.文素转换
                页面板()?.新解析(单元于(内容).卡片)
            Case 单元事件.笔势的选用
                页面板()?.新笔势(单元于(内容).卡片)
            Case 单元事件.内容更新选中单元
                ' DigeSel's grid goes to the special cell of the cell it was opened for.
                特格于(内容.编号).格子 = JsonConvert.DeserializeObject(Of 行)(内容.信息).底格.Name
                页面板()?.ModiEli("内容更新选中单元")
            Case 单元事件.一览全部
                ' bushou's radicals and their characters fill the page's drag boxes.
                页面板()?.AddDrag(JsonConvert.DeserializeObject(Of CardLI)(内容.信息))
            Case 单元事件.流文格式
                ' A flow text takes its spacing from the special cell of its 编号 (FixBox.特殊格设置).
                特格于(内容.编号).字距 = JsonConvert.DeserializeObject(Of FenmetraControls.流文本.流文)(内容.信息).字距
                页面板()?.ModiEli("流文格式")
            Case 单元事件.删除图片
                ' The picture list sends what is left of the page's pictures and, in 编号, the one it took off.
                背景_ReBG(JsonConvert.DeserializeObject(Of List(Of RalnoLio.Bgpic))(内容.信息))
                页面板()?.删除控件(内容.编号, 控件类型.图片)
            Case 单元事件.背布透明
                页面板()?.ModiBGOP(内容.编号)
            Case 单元事件.添加文字
                ' 控笔选择器's add tile: a new pen-control picture is made under Fonts\控笔区.
                Call New QuaraLor.图形采集器().ShowDialog()
            Case 单元事件.笔画录入, 单元事件.部首录入
                ' The entry, once closed, goes back to the picker of the cell it was opened for.
                执行指令(If(指令 = 单元事件.笔画录入, 单元事件.笔画选择, 单元事件.部首选择), 内容)
            Case 单元事件.绑定图形
                ' A grid made in the grid designer becomes the page's grid.
                Box.页参.Dige = 内容.信息
                Box.Dige = 内容.信息
                Box.ModiDige(True)
                ' As the grid strip (ReSelect): the grid changes how many characters an Auto page holds.
                If Box.Ptyp = "Auto" Then 重计页数()
            Case 单元事件.更改字帖
                Box.Content = 内容.信息
                Box.SetCon()
        End Select
    End Sub

    ''' <summary>The page's special cell of 编号; a new one goes first, so it wins over one it overlaps, with its
    ''' 规则 (read for every cell by 模板.特殊) and the cell's 状态 where one is given (a stroke cell stays one).
    ''' A new one changes only what the pick sets: its text colour and background are 可调笔刷, which 模板.特殊
    ''' reads as the row's, and its 叠加 is that of a cell with no special cell.</summary>
    Private Function 特格于(编号 As Long, Optional 状态 As 内容类型 = 内容类型.未知) As 特格
        Dim 面板 = 页面板()
        If 面板 Is Nothing Then Return New 特格
        If 面板.特殊格 Is Nothing Then 面板.特殊格 = New List(Of 特格)
        Dim T = 面板.特殊格.Find(Function(x) x.编号 = 编号)
        If T Is Nothing Then
            T = New 特格 With {.编号 = 编号, .规则 = New RalnoLio.同步规则, .状态 = 状态,
                .字色 = 颜色.可调笔刷, .背色 = 颜色.可调笔刷, .叠加 = 叠加形态.叠加}
            面板.特殊格.Insert(0, T)
        End If
        Return T
    End Function

    ''' <summary>The cell a cell command carries in 信息 (a blank one where it carries none).</summary>
    Private Function 单元于(内容 As 事件内容) As 单元
        Return If(JsonConvert.DeserializeObject(Of 单元)(内容.信息), New 单元)
    End Function

    ''' <summary>The card of the cell a command carries, numbered as the page's card it shows (文号).</summary>
    Private Function 单元卡(内容 As 事件内容) As Card
        Dim U = 单元于(内容)
        If U.卡片.编号 < 0 Then U.卡片.编号 = U.文号
        Return U.卡片
    End Function

    ''' <summary>The page's card a cell command is about: that of the cell it carries, else card 编号.</summary>
    Private Function 页卡(内容 As 事件内容) As Card
        Dim I As Long = If(内容.信息 = "", 内容.编号, 单元卡(内容).编号)
        Return If(页面板()?.CardLi.LI.Find(Function(x) x.编号 = I), New Card)
    End Function

    ''' <summary>A picker's card goes back to the page's card of its 编号, and its cells are drawn again.</summary>
    Private Sub 回卡(C As Card)
        页面板()?.更新卡片(C.编号, C)
    End Sub

    ''' <summary>A picture of the background window: in the page's picture list (Name is its 编号) with no element
    ''' in the page's layers (控件库), so ModiBg draws it, as the setter's pictures are not.</summary>
    Private Function 背景窗图(编号 As Long) As Boolean
        Dim 面板 = 页面板()
        Return 面板 IsNot Nothing AndAlso Box.页参.Pic.Exists(Function(x) x.Name = 编号.ToString) AndAlso
            Not 面板.模组.控件库.Exists(Function(x) x.编号 = 编号)
    End Function

    Private Sub 图像列表_返回指令(指令 As 单元事件, 内容 As 事件内容) Handles 图像列表.返回指令
        执行指令(指令, 内容)
    End Sub

    ''' <summary>The page's element list (操作技巧) in the layer panel, kept to the page panel's 模组.</summary>
    Private WithEvents 图层 As New 操作技巧

    Private Sub Box_返回操作(指令 As 操作类型, 控件 As 控件) Handles Box.返回操作
        ' A picture deleted from its frame leaves the page's picture list too (编号 is its Name), so ModiBg does not draw it again.
        If 指令 = 操作类型.删除 Then Box.页参.Pic.RemoveAll(Function(x) x.Name = 控件.编号.ToString)
        Dim 面板 = 页面板()
        If 面板 Is Nothing Then Return
        If 图层.Parent Is Nothing Then Layers.Children.Add(图层)
        图层.刷新列表(面板.模组, 控件.编号)
    End Sub

    ''' <summary>A row's command acts on the page's element of the row's 编号, as the module designer's list does on its page.</summary>
    Private Sub 图层_返回指令(指令 As 单元事件, 内容 As 事件内容) Handles 图层.返回指令
        Dim 面板 = 页面板()
        If 面板 Is Nothing Then Return
        Dim A = JsonConvert.DeserializeObject(Of 控件行.单行)(内容.信息)
        Select Case 指令
            ' As a delete in the element's frame: a picture leaves the page's picture list too, and the row its list.
            Case 单元事件.删除控件 : 面板.删除控件(A.编号, A.类型) : Box_返回操作(操作类型.删除, New 控件 With {.编号 = A.编号, .类型 = A.类型})
            Case 单元事件.控件锁定状态变化 : 面板.控件锁定(A.编号, A.锁定)
            Case 单元事件.控件状态变化 : 面板.控件隐藏(A.编号, A.隐藏)
            Case 单元事件.控件改名 : 面板.改名(A.编号, A.自定义)
            Case 单元事件.控件置顶 : 面板.置顶(A.编号)
            Case 单元事件.控件置底 : 面板.置底(A.编号)
            Case 单元事件.控件上移 : 面板.上移(A.编号)
            Case 单元事件.控件下移 : 面板.下移(A.编号)
        End Select
    End Sub
End Class
