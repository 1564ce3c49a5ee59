Imports RalnoLio.模板
Imports Newtonsoft.Json

''' <summary>
''' The rest of the main window's commands: the picture list the picture setter asks for when it
''' closes, the picture a new list entry brings, the stroke and radical entry and the grid designer
''' the pickers ask for, and the upgrade question the pickers ask where the edition lacks a feature.
''' </summary>
Partial Public Class MainWindow

    Private WithEvents 图像列表 As New 图像列表器

    Private Sub 执行更多(指令 As 单元事件, 内容 As 事件内容)
        Select Case 指令
            Case 单元事件.图片在右
                图像列表.BgList = Box.页参.Pic
                图像列表.总页 = Box.Pnum
                图像列表.版本 = Box.版本
                图像列表.Show()
            Case 单元事件.添加图片
                Dim T As New 图片设置器 With {.版本 = Box.版本, .页码 = 当前, .图 = JsonConvert.DeserializeObject(Of 图片)(内容.信息)}
                AddHandler T.返回指令, AddressOf 执行指令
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
                ' A stroke cell of its own content picks its stroke like any other stroke cell.
                执行指令(单元事件.笔画选择, 内容)
            Case 单元事件.显示二值化图片, 单元事件.再次提示, 单元事件.非机构版
                ' The pickers send the upgrade question itself; the feature stays closed either way.
                If FenmetraControls.Msg.询问(内容.信息) Then 执行指令(单元事件.升级闲置版, 内容)
        End Select
    End Sub

    Private Sub 图像列表_返回指令(指令 As 单元事件, 内容 As 事件内容) Handles 图像列表.返回指令
        执行指令(指令, 内容)
    End Sub
End Class
