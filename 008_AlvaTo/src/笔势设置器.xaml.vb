' Draws stroke marks (笔势) over a character preview, styles them, saves the result as PNG files
' that carry the cell's JSON, and sends a chosen saved result back to the cell that asked for it.
' Each mark is kept twice: as a 笔势 control in 笔势组 and 笔势区, and as its data BS in 数据.卡片.笔势.笔势库. 编号
' names the selected mark, and every style handler edits only the mark whose BS.编号 equals it, then
' calls 调整 to redraw it. 载入 rebuilds the controls and the SignLi rows from the library, 设置文本
' pushes 数据 into the preview 主, and GetZi lists the PNGs saved for the current character as tiles.
' Tile commands reach PD_指令, which deletes a file, reloads a whole cell from one, or copies its
' marks into 数据 and raises 返回指令 before hiding; closing only hides, so the window and its state are
' reused.
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports CyvoTo
Imports RalnoLio
Imports RalnoLio.模板
Imports QuaraLor

Class 笔势设置器
    Public Property 来源编号 As Long = 0 '请求该笔势的源            单元
    Public Property 软件版本 As 软件版本

    ''' <summary>
    ''' The cell being edited starts as a 512 by 512 square grid with font size 900; 设置文本 hands this
    ''' same object to the preview 主, and a 辞典 load in PD_指令 replaces it wholesale.
    ''' </summary>
    Public Property 数据 As New 模板.单元 With {.底格 = New DLineS With {.Name = "方格"}, .尺寸 = New Size(512, 512), .字号 = 900}
    ''' <summary>
    ''' Id of the selected mark. Every style handler compares BS.编号 against it, so any change here
    ''' redirects later edits to another mark.
    ''' </summary>
    Public Property 编号 As Long = 0
    Dim 手选 As New 手写字选择器
    Private Sub Mbor_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        ' Keeps the preview box Mbox centred in Mbor, both on resize and after 预览缩放 changes its
        ' size.
        Canvas.SetTop(Mbox, (Mbor.ActualHeight - Mbox.Height) / 2)
        Canvas.SetLeft(Mbox, (Mbor.ActualWidth - Mbox.Width) / 2)
    End Sub

    Private Sub 主_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)


    End Sub

    Private Sub 主区域_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)

    End Sub

    Private Sub 主区域_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)

    End Sub

    Private Sub RectBox_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)

    End Sub

    Private Sub RectBox_DragDelta(sender As Object, e As Primitives.DragDeltaEventArgs)

    End Sub

    ''' <summary>
    ''' Seeds the window with one empty mark so there is always a target for the first click, then
    ''' lists it and shows the saved tiles for the current character.
    ''' </summary>
    Private Sub 笔势设置器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        当前文字.默认 = 数据.卡片.汉字
        AddHandler 手选.返回指令, AddressOf 手选_返回指令
        Dim B1 As New 笔势
        编号 = B1.BS.编号
        AddHandler B1.返回新建, AddressOf B1_返回新建
        笔势组.Add(B1)
        数据.卡片.笔势.笔势库.Add(B1.BS)
        笔势区.Children.Add(B1)
        刷新列表()
        GetZi()
    End Sub

    ''' <summary>
    ''' Stays on top only while visible, so a hidden instance does not cover other windows.
    ''' </summary>
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles MyClass.IsVisibleChanged
        If Visibility = Visibility.Visible Then
            Topmost = True
        Else
            Topmost = False
        End If
    End Sub
    ''' <summary>
    ''' The reply is a serialized Card; only its 手写 is kept, and the state switches to 手写 before the
    ''' preview is refreshed. A malformed reply is only traced, leaving the card unchanged.
    ''' </summary>
    Private Sub 手选_返回指令(指令 As 单元事件, 内容 As 事件内容)
        Dim json As String = 内容.信息
        Try
            ' 手写字选择器 replies with a card holding the picked 手写字; the cell draws it from its 图像 (DWB.获取手写字).
            Dim W As 手写字 = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Card)(json).手写
            数据.卡片.手写 = W
            数据.状态 = 内容类型.手写
            设置文本()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    Public Property 笔势组 As New List(Of 笔势)

    ''' <summary>
    ''' Starts a new mark at Pt and selects it. Each new mark gets the same handler, so a finished
    ''' mark can start the next one in turn; the control, the library entry and the list row are
    ''' added together so all three stay in step.
    ''' </summary>
    Private Sub B1_返回新建(Pt As Point)
        Dim B1 As New 笔势
        编号 = B1.BS.编号
        B1.添加起点(Pt)
        AddHandler B1.返回新建, AddressOf B1_返回新建
        笔势组.Add(B1)
        数据.卡片.笔势.笔势库.Add(B1.BS)
        笔势区.Children.Add(B1)
        刷新列表()
        当前(编号)
    End Sub
    ''' <summary>
    ''' One SignLi row per mark, in the same order as 笔势组; 当前 matches rows to marks by 编号.
    ''' </summary>
    Private 列表 As New List(Of SignLi)
    ''' <summary>
    ''' Rebuilds every row from 笔势组 rather than patching, so callers just call it after any add or
    ''' remove.
    ''' </summary>
    Private Sub 刷新列表()
        列表.Clear()
        列表组.Children.Clear()
        For i As Integer = 0 To 笔势组.Count - 1
            Dim Li As New SignLi With {.类型 = SignLi.类别.笔势, .当前 = True, .编号 = 笔势组(i).BS.编号, .Height = 39, .解析 = True}
            AddHandler Li.返回指令, AddressOf LI_返回指令
            列表.Add(Li)
            列表组.Children.Add(Li)
        Next
    End Sub
    ''' <summary>
    ''' The row's 编号 becomes the selection first, so both the delete and the scroll case act on the
    ''' row that sent the command.
    ''' </summary>
    Private Sub LI_返回指令(指令 As 单元事件, 内容 As 事件内容)
        编号 = 内容.编号
        Select Case 指令
            Case 单元事件.切换控件显隐
                ' A row's delete (SignLi) removes the mark from all three collections, keeping the
                ' saved library equal to what is drawn, and the list is rebuilt without its row.
                Dim zi = 笔势组.Find(Function(x) x.BS.编号 = 编号)
                If zi IsNot Nothing Then
                    数据.卡片.笔势.笔势库.Remove(zi.BS)
                    笔势区.Children.Remove(zi)
                    笔势组.Remove(zi)
                    刷新列表()
                End If
            Case 单元事件.滚动到指定控件
                当前(编号)
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Shows the anchors of the matching mark only and loads its settings into the controls,
    ''' scaling fractions back to percent (透明 0.4 shows as 40). Rows use 当前 inverted: False marks
    ''' the selected row. Passing an id no mark has, as 确认 does with -1, hides every anchor.
    ''' </summary>
    Private Sub 当前(编号 As Long)
        笔势组.ForEach(Sub(x)
                           If x.BS.编号 = 编号 Then
                               x.隐藏锚点(False)
                               笔势颜色.选色 = x.BS.颜色
                               颜色透明.选值 = x.BS.透明 * 100
                               重心位置.选值 = x.BS.重心 * 100
                               虚线密度.选值 = x.BS.密度
                               端点尺寸.选值 = x.BS.端点
                               重心尺寸.选值 = x.BS.重点
                               箭头比例.选值 = CInt(x.BS.缩放 * 100)

                               等距形式.默认 = IIf(x.BS.圆心等距, 0, 1)
                           Else
                               x.隐藏锚点(True)
                           End If

                       End Sub)
        列表.ForEach(Sub(x)
                         If x.编号 = 编号 Then
                             x.当前 = False
                         Else
                             x.当前 = True
                         End If
                     End Sub)
    End Sub
    ''' <summary>
    ''' Applies the slider value to the selected mark and redraws it; errors are swallowed, so a
    ''' failed redraw leaves the value set but nothing reported.
    ''' </summary>
    Private Sub 虚线密度_返回单值(默认 As Boolean, V As Single)
        Try
            笔势组.ForEach(Sub(x)
                               If x.BS.编号 = 编号 Then
                                   x.BS.密度 = V
                                   x.调整()
                               End If

                           End Sub)
        Catch ex As Exception


        End Try


    End Sub

    Private Sub 重心位置_返回单值(默认 As Boolean, V As Single)
        Try
            笔势组.ForEach(Sub(x)
                               If x.BS.编号 = 编号 Then
                                   ' The slider works in percent and the mark stores a fraction:
                                   ' 50 becomes 0.5, which 当前 shows again as 50.
                                   x.BS.重心 = V / 100
                                   x.调整()
                               End If

                           End Sub)
        Catch ex As Exception


        End Try

    End Sub

    Private Sub 端点尺寸_返回单值(默认 As Boolean, V As Single)
        Try
            笔势组.ForEach(Sub(x)
                               If x.BS.编号 = 编号 Then
                                   x.BS.端点 = V
                                   x.调整()
                               End If

                           End Sub)
        Catch ex As Exception


        End Try
    End Sub

    Private Sub 重心尺寸_返回单值(默认 As Boolean, V As Single)
        Try
            笔势组.ForEach(Sub(x)
                               If x.BS.编号 = 编号 Then
                                   x.BS.重点 = V
                                   x.调整()
                               End If

                           End Sub)
        Catch ex As Exception


        End Try
    End Sub

    Private Sub 笔势颜色_返回颜色(色 As 颜色.色彩)
        Try
            笔势组.ForEach(Sub(x)
                               If x.BS.编号 = 编号 Then
                                   ' Wraps the picked colour in a new brush, so marks never share
                                   ' a brush object with the picker.
                                   x.BS.颜色 = New SolidColorBrush(色.色彩)
                                   x.调整()
                               End If

                           End Sub)
        Catch ex As Exception


        End Try


    End Sub

    Private Sub 排列形式_返回选择(数据 As 项目选择.返回数据)
    End Sub

    Private Sub 排列形式_返回指令(指令 As String)

    End Sub



    Private Sub 端点透明_返回单值(默认 As Boolean, V As Single)
        Return

    End Sub

    Private Sub 重心透明_返回单值(默认 As Boolean, V As Single)
        Return
    End Sub

    ''' <summary>
    ''' Sets opacity as a fraction (75 becomes 0.75) and records the slider's default flag in 锁定.
    ''' </summary>
    Private Sub 颜色透明_返回单值(默认 As Boolean, V As Single)
        Try

            笔势组.ForEach(Sub(x)
                               If x.BS.编号 = 编号 Then
                                   x.BS.透明 = V / 100
                                   x.BS.锁定 = 默认
                                   x.调整()
                               End If

                           End Sub)
        Catch ex As Exception


        End Try

    End Sub

    Private Sub 等距形式_返回选择(数据 As 项目选择.返回数据)

    End Sub

    Private Sub 等距形式_返回指令(指令 As String)
        Select Case 指令
            ' Both the long and the short command name are accepted; 圆心等距 True is the first choice
            ' that 当前 shows.
            Case "圆心等距", "圆心"
                Try
                    笔势组.ForEach(Sub(x)
                                       If x.BS.编号 = 编号 Then
                                           x.BS.圆心等距 = True
                                           x.调整()
                                       End If
                                   End Sub)
                Catch ex As Exception

                End Try
            Case "空白等距", "空白"
                Try
                    笔势组.ForEach(Sub(x)
                                       If x.BS.编号 = 编号 Then
                                           x.BS.圆心等距 = False
                                           x.调整()
                                       End If
                                   End Sub)
                Catch ex As Exception

                End Try
        End Select
    End Sub

    ''' <summary>
    ''' A mark with fewer than 4 points counts as unfinished. If one exists the click selects the
    ''' last such mark instead of starting another; only when all marks have 4 or more points does
    ''' the click start a new mark at the cursor.
    ''' </summary>
    Private Sub 主_MouseDown(sender As Object, e As MouseButtonEventArgs)
        Dim Zhi = 笔势组.FindLastIndex(Function(x) (x.BS.Points.Count < 4))

        If Zhi = -1 Then
            B1_返回新建(e.GetPosition(主))
        Else
            编号 = 笔势组(Zhi).BS.编号
            当前(编号)


        End If

    End Sub

    ''' <summary>
    ''' 新建 already redraws through 载入; the extra 设置文本 refreshes the text settings again.
    ''' </summary>
    Private Sub 主字_TextChanged(sender As Object, e As TextChangedEventArgs)
        新建()
        设置文本()


    End Sub

    Private Sub 主透明_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))

    End Sub

    Private Sub 主字号_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))

    End Sub

    Private Sub 主线号_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

    End Sub

    Private Sub 加载_Click(sender As Object, e As RoutedEventArgs)
    End Sub

    Private Sub 图片_Click(sender As Object, e As RoutedEventArgs)


    End Sub

    Private Sub 手写_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' Saves the current drawing as a new tile. Anchors are hidden with 当前(-1) and the preview
    ''' border collapsed first, so neither appears in the rendered image.
    ''' </summary>
    Private Sub 确认_Click(sender As Object, e As RoutedEventArgs)

        当前(-1)
        ' Files are grouped in one folder per character; in 笔画 state the folder is named by the
        ' character's stroke form from 替换.汉字转笔画.
        Dim Path As String = AppDomain.CurrentDomain.BaseDirectory & "Fonts\笔势区\" & IIf(数据.状态 = 内容类型.笔画, 替换.汉字转笔画(数据.卡片.汉字), 数据.卡片.汉字) & "\"
        Dim F As New Ford
        F.BulidMoreFord(Path)

        ' With a stamp T from Unix.Unix(0), the name is "9T.png" for 部首, "-T.png" for 笔画 (T
        ' negated) and "T.png" otherwise; GetZi sorts tiles by these first characters.
        Dim FF As String = IIf(数据.状态 = 内容类型.部首, "9" & CStr(Unix.Unix(0)), IIf(数据.状态 = 内容类型.笔画, -1, 1) * Unix.Unix(0)) & ".png" '笔顺图形成


        主.无边 = Visibility.Collapsed
        ' Renders the drawing area to the file, then GetZi lists it as a new tile.
        Call New GridToBmp().RenderVisaulToBitmap(Path & FF, 主区域, 300)
        GetZi()

        Try
            ' A serialize and deserialize round trip gives an independent copy, so dropping the
            ' unfinished last mark (fewer than 4 points) from R leaves the marks on screen
            ' untouched. An empty library makes Last throw, and the PNG is then saved without
            ' JSON.
            Dim R As 单元 = Newtonsoft.Json.JsonConvert.DeserializeObject(Of 单元)(Newtonsoft.Json.JsonConvert.SerializeObject(数据))
            If R.卡片.笔势.笔势库.Last.Points.Count < 4 Then R.卡片.笔势.笔势库.RemoveAt(R.卡片.笔势.笔势库.Count - 1)

            Trace.WriteLine(Newtonsoft.Json.JsonConvert.SerializeObject(数据))
            ' The copy is stored inside the PNG, where PD_指令 reads it back with EXIF.Img.读PNG.
            EXIF.Img.写PNG(Path & FF, CyvoTo.数据.Json.编码(R))


        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try


    End Sub

    Private Sub 主颜色_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

    End Sub

    ''' <summary>
    ''' Lists the saved PNGs for the current character as tiles in Wbox, then appends a + tile. Any
    ''' exception stops the listing silently, which also skips the + tile.
    ''' </summary>
    Private Sub GetZi()
        Try
            Dim Fw As New Ford
            Wbox.Children.Clear()
            Dim 路径 As String
            Dim AllF As List(Of IO.FileInfo)


            ' With no character, no folder is read, but the + tile is still added.
            If 数据.卡片.汉字 <> "" Then
                路径 = AppDomain.CurrentDomain.BaseDirectory & "Fonts\笔势区\" & IIf(数据.状态 = 内容类型.笔画, 替换.汉字转笔画(数据.卡片.汉字), 数据.卡片.汉字)
                Fw.BulidMoreFord(路径)
                AllF = Fw.GetAllFF(路径, True) '获取路径下所有的FF文件，顺序排列

                ' Default state shows only files whose names start with neither "-" nor "9"; 部首
                ' and 笔画 replace the filter with their own prefix.
                Dim MF = AllF.FindAll(Function(x) Mid(x.Name, 1, 1) <> "-" And Mid(x.Name, 1, 1) <> "9") '独立汉字

                Select Case 数据.状态
                    Case 内容类型.部首
                        MF = AllF.FindAll(Function(x) Mid(x.Name, 1, 1) = "9")
                    Case 内容类型.笔画
                        MF = AllF.FindAll(Function(x) Mid(x.Name, 1, 1) = "-")
                End Select


                '加载笔势序列
                Dim V As Integer = 0
                For Each F As IO.FileInfo In MF
                    If F.Extension.ToLower = ".png" Then
                        ' The name without extension must be numeric: "-T" gives a negative
                        ' number, "9T" a positive one; a non-numeric name throws and ends the
                        ' listing.
                        Dim 序号 As Long = F.Name.Replace(F.Extension, "")

                        Dim D As New ED_DWB With {.提示 = "", .指令串 = "使用该笔势"}
                        AddHandler D.PreviewMouseLeftButtonUp, AddressOf DWB_PreviewMouseLeftButtonUp
                        AddHandler D.MouseLeave, AddressOf EDDWB_MouseLeave

                        AddHandler D.指令, AddressOf PD_指令
                        D.操作 = DragZoom.移动
                        ' 编号 is the tile's position, while M.编号 holds the file number taken from
                        ' the name.
                        D.编号 = V
                        D.M.编号 = 序号
                        D.M.尺寸 = New Size(100, 100)
                        D.Margin = New Thickness(5)
                        D.Background = New SolidColorBrush(Windows.Media.Color.FromRgb(&HFF, &HFF, &HFF))

                        D.M.底格 = New DLineS With {.Name = "方格"}
                        D.M.边框 = New Thickness(1)
                        D.M.状态 = 内容类型.图片
                        D.M.卡片.图片 = F.FullName
                        D.M.卡片.解析.图像 = F.FullName
                        D.M.卡片.解析.数据 = ""

                        D.SetCon()
                        D.SetSize()
                        D.SetBD()
                        D.Width = 100
                        D.Height = 100

                        Wbox.Children.Add(D)
                        V += 1
                    End If
                Next

            End If

            ' The + tile is wired to PreviewMouseUp, so any button starts a fresh card, while
            ' saved tiles react only to the left button.
            Dim ADD筆順 As New DWB With {.提示 = "单击可新建笔势"}
            AddHandler ADD筆順.MouseEnter, AddressOf DWB_MouseEnter
            AddHandler ADD筆順.MouseLeave, AddressOf DWB_MouseLeave
            AddHandler ADD筆順.PreviewMouseUp, AddressOf DWB_PreviewMouseLeftButtonUp
            With ADD筆順.M
                .Id = 10000
                .尺寸 = New Size(100, 100)
                .底格 = New DLineS With {.Name = "方格"}
                .字号 = 45
                .字体 = 模板.字体库.M图标
                .卡片.汉字 = 替换.图标输入("F055")
                .边框 = New Thickness(1)
            End With


            ADD筆順.Margin = New Thickness(5)
            ADD筆順.SetCon()
            ADD筆順.SetSize()
            ADD筆順.SetBD()
            Wbox.Children.Add(ADD筆順)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clicking any tile replaces the card with a new one and drops all marks. 新建 then copies the
    ''' character back from 当前文字; the card keeps its 编号, the page's card a pick goes back to.
    ''' </summary>
    Private Sub DWB_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        数据.卡片 = New Card() With {.编号 = 数据.卡片.编号}

        笔势组.Clear()
        笔势区.Children.Clear()
        新建()


    End Sub

    Private Sub DWB_MouseEnter(sender As Object, e As MouseEventArgs)
        DirectCast(sender, DWB).Background = 颜色.淡红笔刷

    End Sub

    Private Sub DWB_MouseLeave(sender As Object, e As MouseEventArgs)
        DirectCast(sender, DWB).Background = 颜色.白色笔刷

    End Sub

    ''' <summary>
    ''' Hides a saved tile's drag handle once the pointer leaves it.
    ''' </summary>
    Private Sub EDDWB_MouseLeave(sender As Object, e As MouseEventArgs)
        DirectCast(sender, ED_DWB).隐藏拖动()

    End Sub

    ''' <summary>
    ''' Raised with 单元事件.笔势的选用 when a saved result is chosen, and passed through for 显示二值化图片 from
    ''' the picker.
    ''' </summary>
    Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)

    Private Sub PD_指令(C As 操作类型, I As Long)
        Select Case C
            Case 操作类型.删除
                Dim N As New 寻址.笔势 With {.字序 = I, .汉字 = IIf(数据.状态 = 内容类型.笔画, 替换.汉字转笔画(数据.卡片.汉字), 数据.卡片.汉字)}
                ' Nothing is removed unless the user confirms the question.
                If FenmetraControls.Msg.询问("是否要删除该笔势数据?", 200, Nothing, 14) Then
                    Try

                        Dim 路径 As String = N.图像
                        System.IO.File.Delete(路径)
                        Dim A As New 手写字选择器.文操 With {.文件 = 路径}
                        AddHandler A.返回, AddressOf 操_返回
                        ' Queues the existence check to run at idle priority on the UI thread;
                        ' 操_返回 relists the tiles when the check returns False.
                        ThreadPool.QueueUserWorkItem(Sub() Application.Current.Dispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.SystemIdle, New Action(Sub() A.存在())))
                    Catch ex As Exception
                        Trace.WriteLine(ex.ToString)
                    End Try
                    新建()
                End If

            Case 操作类型.辞典
                Dim 图片名 As String = I & ".Png"
                Dim 图片信息 As String = CyvoTo.替换.UT转汉字(CyvoTo.EXIF.Img.读PNG(AppDomain.CurrentDomain.BaseDirectory & "Fonts\笔势区\" & IIf(数据.状态 = 内容类型.笔画, 替换.汉字转笔画(数据.卡片.汉字), 数据.卡片.汉字) & "\" & 图片名))

                ' A PNG without embedded JSON skips the reload, so the current 数据 stays and is
                ' only reloaded.
                If 图片信息.Trim <> "" Then '是楷书笔顺图片，要调用该笔顺图片中的JSON,
                    Dim N As New 单元
                    数据 = Newtonsoft.Json.JsonConvert.DeserializeObject(Of 单元)(图片信息)
                End If

                ' 描红 is stored as M描红 after a dictionary load.
                If 数据.字样 = 实心字样.描红 Then 数据.字样 = 实心字样.M描红

                载入()
            Case 操作类型.单元JSON, 操作类型.图片信息, 操作类型.有底字 '载入用户所选的笔势数据
                ' 有底字 is what a tile's 使用该笔势 button (ED_Drag.左按钮) sends.

                Dim 图片名 As String = I & ".Png"
                Dim 图片路径 As String = AppDomain.CurrentDomain.BaseDirectory & "Fonts\笔势区\" & IIf(数据.状态 = 内容类型.笔画, 替换.汉字转笔画(数据.卡片.汉字), 数据.卡片.汉字) & "\" & 图片名
                Dim 图片信息 As String = CyvoTo.替换.UT转汉字(CyvoTo.EXIF.Img.读PNG(图片路径))
                Dim N As New 单元
                ' When the PNG has no JSON, N stays a new empty 单元, so its empty marks overwrite
                ' the card's.
                If 图片信息.Trim <> "" Then N = Newtonsoft.Json.JsonConvert.DeserializeObject(Of 单元)(图片信息)
                数据.卡片.笔势 = N.卡片.笔势
                数据.卡片.笔势.字号 = N.字号
                数据.卡片.笔势.图像 = CyvoTo.寻址.相对地址(图片路径)
                数据.卡片.笔势.汉字 = N.卡片.汉字

                数据.卡片.笔势.笔划 = IIf(数据.状态 = 内容类型.笔画, True, False)

                ' The whole cell travels back as JSON, tagged with 来源编号 so the requester can tell
                ' which cell asked.
                Dim Ev As New 事件内容() With {.编号 = 来源编号, .信息 = Newtonsoft.Json.JsonConvert.SerializeObject(数据)}
                RaiseEvent 返回指令(单元事件.笔势的选用, Ev)
                MyBase.Hide()

        End Select
    End Sub

    ''' <summary>
    ''' A False from the existence check means the file is gone, and the tile list is rebuilt.
    ''' </summary>
    Private Sub 操_返回(s As Boolean)
        If s = False Then
            GetZi()

        End If
    End Sub

    ''' <summary>
    ''' Pushes 数据 into the text controls and the preview; it sets a transparent background and 落笔
    ''' 100 on 数据 itself, and changes 主.M.线框 to 10, which is the same object as 数据.
    ''' </summary>
    Private Sub 设置文本()

        ' M透明描红 is shown and stored as M描红.
        If 数据.字样 = 实心字样.M透明描红 Then 数据.字样 = 实心字样.M描红


        文字字体.默认 = CyvoTo.mFont.Name(数据.字体)

        文字颜色.选色 = 数据.文字颜色
        ' The row offers 描红 and 空心 only: any other style shows as 描红 (as 枚举.文字样式 keys it), so it is not reported back as 空心.
        文字样式.默认 = If(数据.字样 = 实心字样.空心, 实心字样.空心, 实心字样.描红)
        文字字号.默认 = 数据.字号
        文字透明.选值 = 数据.文字透明
        数据.背景颜色 = 颜色.透明笔刷


        数据.卡片.笔顺.落笔 = 100
        主.M = 数据
        主.M.线框 = 10
        主.SetT()
        主.SetCon()

        主.SetDi()

        主.SetBD()
        主.SetWY()

    End Sub

    ''' <summary>
    ''' Takes the character from 当前文字, clears any offset from a Shift drag, and rebuilds everything
    ''' from the card's current mark library through 载入.
    ''' </summary>
    Public Sub 新建()
        With 数据
            .卡片.汉字 = 当前文字.默认
            .位移 = New Thickness(0)
        End With
        载入()
    End Sub


    ''' <summary>
    ''' Empties the mark library before reloading, so marks drawn for the old character are not
    ''' carried over. A blank input becomes " " and is then trimmed.
    ''' </summary>
    Public Sub 新字(字 As String)
        数据.卡片.笔势.笔势库.Clear()
        If 字 = "" Then 字 = " "
        当前文字.默认 = 字.Trim
        GetZi()
        新建()
    End Sub

    ''' <summary>
    ''' Rebuilds the marks from 数据.卡片.笔势.笔势库 after 清理 empties the screen; each control gets the
    ''' library entry as its BS, and the last mark becomes the selection.
    ''' </summary>
    Private Sub 载入()
        清理()
        设置文本()
        Try


            For i As Integer = 0 To 数据.卡片.笔势.笔势库.Count - 1
                Dim N As New 笔势() With {.BS = 数据.卡片.笔势.笔势库(i)}
                笔势组.Add(N)
                笔势区.Children.Add(N)
                刷新列表()
                N.绘制()
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

        If 数据.卡片.笔势.笔势库.Count > 0 Then
            编号 = 数据.卡片.笔势.笔势库.Last.编号

            当前(编号)
        End If
    End Sub

    ''' <summary>
    ''' Empties the controls and the rows but not the library, which 载入 reads next.
    ''' </summary>
    Private Sub 清理()
        笔势组.Clear()
        Try
            笔势区.Children.Clear()
        Catch ex As Exception

        End Try
        刷新列表()
    End Sub

    ''' <summary>
    ''' Type 0 is a font pick: it switches the cell to font state, and picking the font named 手写字
    ''' opens the handwriting picker, whose reply arrives at 手选_返回指令.
    ''' </summary>
    Private Sub 文字字体_返回数据(类型 As 加载文件.返回类型, 内容 As String)

        Select Case 类型
            Case 0
                Dim Z As QuaraLor.系统字体.字库 = Newtonsoft.Json.JsonConvert.DeserializeObject(Of QuaraLor.系统字体.字库)(内容)
                数据.字体 = Z.字体
                数据.状态 = 内容类型.字体

                设置文本()
                If CyvoTo.mFont.Name(Z.字体) = "手写字" Then


                    Dim XH As Long = CyvoTo.替换.手写入址(0, 主.M.卡片.汉字, 0)

                    手选.大编号 = XH

                    手选.事件 = 手写字选择器.版本.新版210522
                    手选.ShowDialog()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' In 笔顺 and 笔画 states the first notification after each activation is only counted in Runi,
    ''' and later ones open the stroke picker. Otherwise a new non-empty character different from
    ''' the card's reloads the card and the tiles.
    ''' </summary>
    Private Sub 当前文字_返回数据(类型 As 加载文件.返回类型, 内容 As String)
        Try


            Select Case 数据.状态
                Case 内容类型.笔顺, 内容类型.笔画
                    If Runi > 0 Then
                        笔画选择()

                    Else

                        Runi += 1
                    End If
                Case Else
                    If 数据.卡片.汉字 <> 内容 AndAlso 内容 <> "" Then
                        Trace.WriteLine("内容==========" & 内容)
                        新建()

                        GetZi()
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UL_返回指令(指令 As 单元事件, 内容 As 事件内容)
        Select Case 指令
            Case 单元事件.属性控制, 单元事件.笔画录入
                ' 笔画录入器, once closed, goes back to the picker, as in the main window.
                笔画选择()
            Case 单元事件.显示二值化图片
                ' Below 专业版 the picker's + sends the upgrade question, which the main window asks.
                RaiseEvent 返回指令(指令, 内容)
            Case 单元事件.笔画信息, 单元事件.添加笔

                Try
                    Dim A As New 笔画录入器
                    AddHandler A.返回指令, AddressOf UL_返回指令
                    ' Closed for good, as the main window's entry is, so a hidden one can't reply again.
                    A.关闭 = True
                    A.标记号 = 内容.编号
                    A.信息 = ""
                    A.ShowDialog()
                Catch ex As Exception

                End Try
            Case Else

                ' A pick (信息传递) carries the picker's card, the stroke as its 汉字, which 新建 gives 数据's card as
                ' a typed text would; 仅赋值 keeps 当前文字_返回数据 from reopening the picker.
                当前文字.仅赋值 = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Card)(内容.信息).汉字
                新建()
                GetZi()

        End Select
    End Sub

    ''' <summary>
    ''' Opens the stroke picker modally with the whole cell as JSON; all its replies go to UL_返回指令.
    ''' </summary>
    Private Sub 笔画选择()
        Dim S As New 部首选择器
        AddHandler S.返回指令, AddressOf UL_返回指令
        S.关闭 = True
        S.版本 = 软件版本
        S.标记号 = 数据.编号
        S.事件 = 单元事件.信息传递
        S.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(数据)
        S.SetBi()
        S.ShowDialog()
    End Sub

    Private Sub 文字颜色_返回颜色(色 As 颜色.色彩)
        Try
            数据.文字颜色 = 颜色.笔刷(色.色彩)
            设置文本()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only positive sizes are applied; zero, negative or unparsed input leaves the size unchanged.
    ''' </summary>
    Private Sub 文字字号_返回数据(类型 As 加载文件.返回类型, 内容 As String)

        Try
            Dim Zi As Integer = 替换.转数字(内容)
            If Zi > 0 Then
                数据.字号 = Zi
                设置文本()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub 文字样式_返回选择(数据 As QuaraLor.项目选择.返回数据)
    End Sub

    Private Sub 文字样式_返回指令(指令 As String)
        Trace.WriteLine("文字样式_返回指令::::::" & 指令.ToString)
    End Sub

    Private Sub 文字透明_返回数据(类型 As String, 内容 As String)
        Try
            数据.文字透明 = 替换.转数字(内容)
            设置文本()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shift plus left drag moves the character: each 128 pixels of travel shift the offset by 1
    ''' from its value at mouse down, so 256 pixels to the right adds 2 to Left and takes 2 from
    ''' Right.
    ''' </summary>
    Private Sub 主区域_MouseMove(sender As Object, e As MouseEventArgs)

        If e.LeftButton = MouseButtonState.Pressed And Keyboard.IsKeyDown(Key.LeftShift) Then
            Dim XY As Windows.Point


            XY = e.GetPosition(主区域)
            数据.位移 = New Thickness((XY.X - OldXY.X) / 128 + OldWY.Left, (XY.Y - OldXY.Y) / 128 + OldWY.Top, -((XY.X - OldXY.X) / 128) + OldWY.Right, -((XY.Y - OldXY.Y) / 128) + OldWY.Bottom)
            设置文本()
        End If
    End Sub
    Dim OldWY As New Thickness(0, 0, 0, 0)
    Dim OldXY As New Point(0, 0)
    ''' <summary>
    ''' Stores the start point and offset that 主区域_MouseMove measures from.
    ''' </summary>
    Private Sub 主区域_MouseDown(sender As Object, e As MouseButtonEventArgs)
        OldXY = e.GetPosition(主区域)
        OldWY = 数据.位移
    End Sub

    ''' <summary>
    ''' Closing is cancelled and the window only hidden, so the same instance, with its marks and
    ''' tiles, is shown again later.
    ''' </summary>
    Private Sub Me_Closing(sender As Object, e As CancelEventArgs) Handles MyClass.Closing
        MyBase.Hide()
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' The slider is a percent of the 512 base: 50 gives a 256 by 256 preview.
    ''' </summary>
    Private Sub 预览缩放_返回单值(默认 As Boolean, V As Single)
        Mbox.Width = 512 * V / 100
        Mbox.Height = 512 * V / 100
    End Sub
    Private Sub 有无箭头_返回选择(数据 As 项目选择.返回数据)


    End Sub

    Private Sub 有无箭头_返回指令(指令 As String)
        Select Case 指令
            Case "有箭头"

                Try
                    笔势组.ForEach(Sub(x)
                                       If x.BS.编号 = 编号 Then
                                           x.BS.箭头 = True
                                           x.调整()
                                       End If

                                   End Sub)
                Catch ex As Exception


                End Try
            Case "无箭头"
                Try
                    笔势组.ForEach(Sub(x)
                                       If x.BS.编号 = 编号 Then
                                           x.BS.箭头 = False
                                           x.调整()
                                       End If

                                   End Sub)
                Catch ex As Exception

                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Zero only turns the arrow on and keeps the earlier scale; any other value sets the scale as
    ''' a fraction, 150 giving 1.5, which 当前 shows again as 150.
    ''' </summary>
    Private Sub 箭头比例_返回单值(默认 As Boolean, V As Single)
        If V = 0 Then
            Try
                笔势组.ForEach(Sub(x)
                                   If x.BS.编号 = 编号 Then
                                       x.BS.箭头 = True
                                       x.调整()
                                   End If

                               End Sub)
            Catch ex As Exception


            End Try
        Else
            Try
                笔势组.ForEach(Sub(x)
                                   If x.BS.编号 = 编号 Then
                                       x.BS.缩放 = V / 100
                                       x.调整()
                                   End If

                               End Sub)

            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub 笔势形式_返回选择(数据 As QuaraLor.项目选择.返回数据)

    End Sub

    ''' <summary>
    ''' 虚线 selects a dashed mark; either 圆形 or 圆点 selects solid.
    ''' </summary>
    Private Sub 笔势形式_返回指令(指令 As String)
        Select Case 指令
            Case "虚线"

                Try
                    笔势组.ForEach(Sub(x)
                                       If x.BS.编号 = 编号 Then
                                           x.BS.点样 = 笔势字.点类型.虚线

                                           x.调整()
                                       End If

                                   End Sub)
                Catch ex As Exception


                End Try
            Case "圆形", "圆点"
                Try
                    笔势组.ForEach(Sub(x)
                                       If x.BS.编号 = 编号 Then
                                           x.BS.点样 = 笔势字.点类型.实线

                                           x.调整()
                                       End If

                                   End Sub)
                Catch ex As Exception

                End Try
        End Select
    End Sub
    ''' <summary>
    ''' Counts notifications in 笔顺 and 笔画 states since the last activation; 当前文字_返回数据 opens the
    ''' picker only once it is above 0.
    ''' </summary>
    Dim Runi As Integer = 0
    ''' <summary>
    ''' Escape starts a new empty mark once the last one has at least 2 points; with no marks, Last
    ''' throws and the key is ignored.
    ''' </summary>
    Private Sub 笔势_PreviewKeyUp(sender As Object, e As KeyEventArgs) Handles MyClass.PreviewKeyUp
        Try


            If e.Key = Key.Escape And 笔势组.Last.BS.Points.Count > 1 Then
                Dim B1 As New 笔势
                编号 = B1.BS.编号
                AddHandler B1.返回新建, AddressOf B1_返回新建
                笔势组.Add(B1)
                数据.卡片.笔势.笔势库.Add(B1.BS)
                笔势区.Children.Add(B1)
                刷新列表()
                当前(编号)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Resets the counter so the first notification after each activation again does not open the
    ''' picker.
    ''' </summary>
    Private Sub 笔势设置器_Activated(sender As Object, e As EventArgs) Handles MyClass.Activated
        Runi = 0
    End Sub

    Private Sub 关键位置_返回选择(数据 As QuaraLor.项目选择.返回数据)

    End Sub

    ''' <summary>
    ''' Stores the command text as the selected mark's 关键 and redraws it.
    ''' </summary>
    Private Sub 关键位置_返回指令(指令 As String)
        Trace.WriteLine("关键位置_返回指令::::" & 指令.ToString)
        Try
            笔势组.ForEach(Sub(x)
                               If x.BS.编号 = 编号 Then
                                   x.BS.关键 = 指令
                                   x.调整()
                               End If

                           End Sub)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub 文字透明_返回单值(默认 As Boolean, V As Single)
        Try
            数据.文字透明 = 替换.转数字(V)
            设置文本()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only 描红 and 空心 are handled; both update the field 字样 and the cell before redrawing, and any
    ''' other type only redraws.
    ''' </summary>
    Private Sub 文字样式_返回数据(类型 As String, 内容 As String)
        Select Case 类型
            Case "描红"
                字样 = 实心字样.描红
                数据.字样 = 实心字样.描红
            Case "空心"
                字样 = 实心字样.空心
                数据.字样 = 实心字样.空心
        End Select

        设置文本()
    End Sub
    Dim 字样 As 实心字样 = 实心字样.描红
End Class
