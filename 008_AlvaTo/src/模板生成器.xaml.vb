' Keeps a list of feature entries, lets the user set each entry's 家庭 and 机构 availability, and
' draws the visible entries as a table that can be combined with a template image. Clicking a row
' in the side list (SignLi) or in the table (表格行) loads that entry into the editing controls. The
' radio buttons and the save button write edits back into 功能.列表, and each of these changes ends
' with 重生成 rebuilding the table from that list. 显示_Click and 生成_Click render Mbox and draw it
' beside the template, either into the preview or to a PNG file. Closing the window raises 返回指令
' with 关闭.
Imports CyvoTo.颜色.中国
Imports CyvoTo.颜色
Imports MoluControls
Imports RalnoLio.用户权限
Imports CyvoTo
Imports RalnoLio
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Windows.Interop
Imports System.Windows.Media.Animation
Imports System.Xml.Serialization
Imports Newtonsoft.Json

Partial Public Class 模板生成器
    Inherits MoluControls.WindowBase
    ''' <summary>
    ''' Holds 列表, the entries that every other method reads and writes. Entries are matched by 名称,
    ''' and FindIndex or Find always takes the first match, so a duplicate name makes later entries
    ''' unreachable.
    ''' </summary>
    Private 功能 As New RalnoLio.样式.开放
    ''' <summary>
    ''' The entry being edited. After a row click it is the list entry itself, not a copy, until
    ''' FBtn_Click detaches it.
    ''' </summary>
    Private 单项 As New RalnoLio.样式.单项
    Event 返回指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)
    ''' <summary>
    ''' Mirrors 功能列表.Children one to one. 刷新列表 clears both and refills them together.
    ''' </summary>
    Private Sli As New List(Of SignLi)
    Private 准备 As New 资源
    Private Sub SignLi_返回指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)
        ' 编号.信息 carries the clicked row's Label as JSON, and its Content is the entry name used
        ' for lookup.
        Dim L = JsonConvert.DeserializeObject(Of RalnoLio.Label)(编号.信息)
        ' The eye on a row reports its new Show state; St_ReLabel applies it and redraws the table.
        If 指令 = 模板.单元事件.实时流值接入 Then
            St_ReLabel("E", L)
            Return
        End If
        ' Same loading logic as L_返回指令. A change to how an entry is shown in the editor must be
        ' made in both places.
        Dim F = 功能.列表.Find(Function(x) x.名称 = L.Content)
        If F IsNot Nothing Then
            单项 = F
            名称.Text = F.名称
            Select Case F.家庭.开放
                Case 样式.权限.可用
                    JT1.IsChecked = True
                Case 样式.权限.禁用
                    JT0.IsChecked = True
                Case 样式.权限.自定
                    JT2.IsChecked = True
            End Select
            Select Case F.机构.开放
                Case 样式.权限.可用
                    JG1.IsChecked = True
                Case 样式.权限.禁用
                    JG0.IsChecked = True
                Case 样式.权限.自定
                    JG2.IsChecked = True
            End Select
            家庭内容.Text = F.家庭.内容
            机构内容.Text = F.机构.内容
        End If
    End Sub
    Private Sub 模板生成器_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        初始列表()
    End Sub

    Private Sub FBtn_Click(sender As Object, e As RoutedEventArgs)
        Dim 特定名称 As String
        If 名称.Text.Trim = "" Then
            MsgBox("请输入或者选择功能模块")
        Else
            特定名称 = 名称.Text
            单项 = JsonConvert.DeserializeObject(Of RalnoLio.样式.单项)(JsonConvert.SerializeObject(单项))
            单项.名称 = 名称.Text
            单项.家庭.内容 = 家庭内容.Text
            单项.机构.内容 = 机构内容.Text
            ' A second copy is stored so the list and 单项 never share an object after saving.
            Dim 单 As RalnoLio.样式.单项 = JsonConvert.DeserializeObject(Of RalnoLio.样式.单项)(JsonConvert.SerializeObject(单项))
            Dim 序号 As Integer = 功能.列表.FindIndex(Function(x) x.名称 = 特定名称)
            ' Only a new name needs the side list rebuilt. Replacing an existing entry keeps its
            ' name, so the SignLi rows stay valid.
            If 序号 < 0 Then
                功能.列表.Add(单)
                刷新列表()
            Else
                功能.列表.Item(序号) = 单
            End If
            重生成()
        End If
    End Sub

    Private Sub RadioButton_MouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        Dim 特定名称 As String
        Dim R As RadioButton = sender
        ' The 机构 settings accept either group name "机构版" or "专业版", matched against the XAML
        ' GroupName.
        Select Case R.GroupName
            Case "家庭版"
                Select Case R.Content
                    Case "支持"
                        单项.家庭.开放 = 样式.权限.可用
                    Case "不支持"
                        单项.家庭.开放 = 样式.权限.禁用
                    Case "输入"
                        单项.家庭.开放 = 样式.权限.自定
                End Select
            Case "机构版", "专业版"
                Select Case R.Content
                    Case "支持"
                        单项.机构.开放 = 样式.权限.可用
                    Case "不支持"
                        单项.机构.开放 = 样式.权限.禁用
                    Case "输入"
                        单项.机构.开放 = 样式.权限.自定
                End Select
        End Select
        特定名称 = 名称.Text
        ' Only the two 开放 values are copied back, and only when the typed name already exists. The
        ' text fields are saved only by FBtn_Click.
        Dim 单 As RalnoLio.样式.单项 = JsonConvert.DeserializeObject(Of RalnoLio.样式.单项)(JsonConvert.SerializeObject(单项))
        Dim 序号 As Integer = 功能.列表.FindIndex(Function(x) x.名称 = 特定名称)
        If 序号 >= 0 Then
            功能.列表.Item(序号).家庭.开放 = 单.家庭.开放
            功能.列表.Item(序号).机构.开放 = 单.机构.开放
        End If
        重生成()
    End Sub

    Private Sub 刷新列表()
        Sli.Clear()
        功能列表.Children.Clear()
        For Each 项 As RalnoLio.样式.单项 In 功能.列表
            ' Each row shows text only, reacts to a single click, and starts with its eye state
            ' taken from the entry's 有效.
            Dim S As New SignLi With {.Height = 40}
            S.T.Content = 项.名称
            S.类型 = SignLi.类别.文本
            S.动作 = 模板.鼠标动作.单击
            S.T.Show = 项.有效
            AddHandler S.返回指令, AddressOf SignLi_返回指令
            S.图标可视 = False
            Sli.Add(S)
            功能列表.Children.Add(S)
        Next
    End Sub
    Private Sub 初始列表()
        ' The names are split on single spaces, and each one becomes a default entry with no
        ' availability set.
        Dim 列表 As List(Of String) = CyvoTo.替换.字符串转列表("支持纸张 笔画笔顺 拼音部首 系统字体 外部字体 字体组合 控笔练习 手写字 行数列数 内行增减 字样 例字格数 描红格数 组合字样 底格种类 底格切换 底格定制 自制底格 底格颜色 底格透明 底格组合 彩色底格 单元格编辑 单元格尺寸 自定义LOGO 字帖插画 矢量边框 背景编辑 标题标注 笔划拆解 生成打印", " ")
        For 序号 As Integer = 0 To 列表.Count - 1
            功能.列表.Add(New 样式.单项 With {.名称 = 列表.Item(序号)})
        Next
        刷新列表()
    End Sub

    Private Sub St_ReLabel(A As String, E As RalnoLio.Label)
        Select Case A
            Case "E"
                ' Any action other than "E" changes nothing, but the table is still rebuilt.
                Dim 序号 As Integer = 功能.列表.FindIndex(Function(x) x.名称 = E.Content)
                If 序号 >= 0 Then
                    功能.列表.Item(序号).有效 = E.Show
                End If
        End Select
        重生成()
    End Sub

    Private Sub 生成_Click(sender As Object, e As RoutedEventArgs)
        读取()
        ' 读取 keeps the previous image when the path box is empty, so this check only stops when no
        ' image has ever loaded.
        If 准备.模板 Is Nothing Then MsgBox("请输入模板图片路径") : Return
        准备.权限 = SaveMem()
        准备.尺寸 = New System.Drawing.Size(准备.模板.Width + 准备.权限.Width + 20, IIf(准备.模板.Height > 准备.权限.Height + 90, 准备.模板.Height, 准备.权限.Height + 90) + 20)
        Dim A As New Bitmap(准备.尺寸.Width, 准备.尺寸.Height)
        Dim G As Graphics = Graphics.FromImage(A)

        G.Clear(Drawing.Color.White)
        ' The template sits at (10,10) with a 3‑pixel frame. The resource image goes at x =
        ' template width + 40, and the table at y = 100, right of the template. That 100 offset is
        ' why the table height gets 90 plus the 20 margin.
        G.DrawImage(准备.模板, New Drawing.PointF(10, 10))
        Using 笔 As New Pen(Drawing.Color.Black, 3)
            G.DrawRectangle(笔, New Drawing.Rectangle(10, 10, 准备.模板.Width, 准备.模板.Height))
        End Using
        G.DrawImage(My.Resources.dralatro, New Drawing.PointF(准备.模板.Width + 40, 10))
        G.DrawImage(准备.权限, New Drawing.PointF(准备.模板.Width + 20, 100))
        G.Dispose()
        ' The output path is fixed, so each run overwrites the previous file.
        A.Save(AppDomain.CurrentDomain.BaseDirectory & "我的字帖\测试.png ")
        A.Dispose()
    End Sub

    ''' <summary>
    ''' Carries state between 读取, SaveMem and the compositing handlers. 信息 stores the text read from
    ''' the PNG but is not used in this class.
    ''' </summary>
    Public Class 资源
        Public Property 模板 As Drawing.Image
        Public Property 权限 As Bitmap
        Public Property 尺寸 As Drawing.Size
        Public Property 信息 As String = ""
    End Class
    Public Sub 读取()
        ' With an empty path, 模板 keeps the previously loaded image. On first use it is Nothing,
        ' and the callers stop with a message.
        Dim 文件 As String = LoadPic.Text.Trim
        If 文件 <> "" Then
            Dim Des = CyvoTo.EXIF.Img.读PNG(文件)
            准备.信息 = Des
            ' The new image is loaded before the old one is disposed. If FromFile throws, 模板 still
            ' holds a usable image. Disposing the old one also releases the file that
            ' Image.FromFile keeps open.
            Dim 旧 As Drawing.Image = 准备.模板
            准备.模板 = System.Drawing.Image.FromFile(文件)
            If 旧 IsNot Nothing Then 旧.Dispose()
        End If
    End Sub
    Public Function SaveMem() As Bitmap
        Dim Xltobmp As New RalnoLio.GridToBmp
        ' Renders the Mbox element to a GDI+ Bitmap, passing 300 to GridToBmp.
        Return Xltobmp.BitmapImage2Bitmap(Mbox, 300)
    End Function

    Public Sub SaveImg(id As Integer)
        Dim xls As String = Format(Now, "yyyyMMddHHmmss")
        Dim xltobmp As New RalnoLio.GridToBmp
        Dim fs As String
        If id <= 0 Then
            fs = AppDomain.CurrentDomain.BaseDirectory & "我的字帖\" & xls
        Else
            ' The file name comes from the current time to the second, so two saves within one
            ' second write the same file.
            xltobmp.RenderVisaulToBitmap(AppDomain.CurrentDomain.BaseDirectory & "我的字帖\" & xls & ".png ", Mbox, 300)
        End If
    End Sub
    Private Sub 重生成()
        ' Rebuilds the whole table on every call. The header widths 100 + 150 + 150 match the 400
        ' row width.
        LiBox.Children.Clear()
        Dim 编号 As Integer = 0
        Dim L1 As New 表格行 With {.Width = 400, .首行 = True, .高度 = 32}
        L1.背景 = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.靛青)
        L1.线色 = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.靛蓝)
        Dim T1 As New 表格行.单元 With {.内容 = "开放功能列表", .宽度 = 100, .字色 = CyvoTo.颜色.白色笔刷}
        L1.内容.Add(T1)
        Dim T3 As New 表格行.单元 With {.内容 = "家庭版VIP", .宽度 = 150, .粗体 = FontWeights.Bold, .字色 = CyvoTo.颜色.白色笔刷}
        L1.内容.Add(T3)
        Dim T4 As New 表格行.单元 With {.内容 = "机构版VIP", .宽度 = 150, .粗体 = FontWeights.Bold, .字色 = CyvoTo.颜色.白色笔刷}
        L1.内容.Add(T4)
        L1.重载()
        LiBox.Children.Add(L1)
        For Each 单 In 功能.列表
            If 单.有效 Then
                编号 += 1
                Dim L As New 表格行
                AddHandler L.返回指令, AddressOf L_返回指令
                L.背景 = IIf(编号 Mod 2 = 0, CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.雪白), CyvoTo.颜色.微透笔刷)
                L.线色 = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.苍色)
                Dim T As New 表格行.单元
                T.内容 = 单.名称
                T.宽度 = 100
                L.内容.Add(T)
                Dim T2 As New 表格行.单元
                ' 可用 shows icon code F058 in green, 禁用 shows F057 in 丹, and 自定 shows the entry's
                ' 内容 text in black. The same rule repeats for T5 with 机构.
                T2.内容 = IIf(单.家庭.开放 = 样式.权限.可用, "F058", IIf(单.家庭.开放 = 样式.权限.禁用, "F057", 单.家庭.内容))
                T2.类型 = IIf(单.家庭.开放 = 样式.权限.可用, 表格行.类型.图标, IIf(单.家庭.开放 = 样式.权限.禁用, 表格行.类型.图标, 表格行.类型.文本))
                T2.字色 = IIf(单.家庭.开放 = 样式.权限.可用, CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.嫩绿), IIf(单.家庭.开放 = 样式.权限.禁用, CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.丹), CyvoTo.颜色.黑色笔刷))
                T2.宽度 = 150
                L.内容.Add(T2)
                Dim T5 As New 表格行.单元
                T5.内容 = IIf(单.机构.开放 = 样式.权限.可用, "F058", IIf(单.机构.开放 = 样式.权限.禁用, "F057", 单.机构.内容))
                T5.类型 = IIf(单.机构.开放 = 样式.权限.可用, 表格行.类型.图标, IIf(单.机构.开放 = 样式.权限.禁用, 表格行.类型.图标, 表格行.类型.文本))
                T5.字色 = IIf(单.机构.开放 = 样式.权限.可用, CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.嫩绿), IIf(单.机构.开放 = 样式.权限.禁用, CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.丹), CyvoTo.颜色.黑色笔刷))
                T5.宽度 = 150
                L.Width = 400
                L.内容.Add(T5)
                L.重载()
                LiBox.Children.Add(L)
            End If
        Next
        LiBox.Margin = New Thickness(10)
    End Sub
    Private Sub L_返回指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)
        Select Case 指令
            Case 模板.单元事件.单击
                ' Table cells report the entry name directly in 编号.信息, not as Label JSON as the
                ' side list does.
                Dim F = 功能.列表.Find(Function(x) x.名称 = 编号.信息)
                If F IsNot Nothing Then
                    单项 = F
                    名称.Text = F.名称
                    Select Case F.家庭.开放
                        Case 样式.权限.可用
                            JT1.IsChecked = True
                        Case 样式.权限.禁用
                            JT0.IsChecked = True
                        Case 样式.权限.自定
                            JT2.IsChecked = True
                    End Select
                    Select Case F.机构.开放
                        Case 样式.权限.可用
                            JG1.IsChecked = True
                        Case 样式.权限.禁用
                            JG0.IsChecked = True
                        Case 样式.权限.自定
                            JG2.IsChecked = True
                    End Select
                    家庭内容.Text = F.家庭.内容
                    机构内容.Text = F.机构.内容
                End If
        End Select
    End Sub

    Private Sub 模板生成器_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Tells the owner the window has closed. The empty 事件内容 carries no data.
        RaiseEvent 返回指令(模板.单元事件.关闭, New 模板.事件内容)
    End Sub

    Private Sub 预览_Click(sender As Object, e As RoutedEventArgs)
        预览.Visibility = Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Builds the same layout as 生成_Click but shows it in the preview instead of saving. Any change
    ''' to the layout must be made in both handlers.
    ''' </summary>
    Private Sub 显示_Click(sender As Object, e As RoutedEventArgs)
        读取()
        If 准备.模板 Is Nothing Then MsgBox("请输入模板图片路径") : Return
        准备.权限 = SaveMem()
        准备.尺寸 = New System.Drawing.Size(准备.模板.Width + 准备.权限.Width + 20, IIf(准备.模板.Height > 准备.权限.Height + 90, 准备.模板.Height, 准备.权限.Height + 90) + 20)
        Dim A As New Bitmap(准备.尺寸.Width, 准备.尺寸.Height)
        Dim G As Graphics = Graphics.FromImage(A)
        G.Clear(Drawing.Color.White)
        G.DrawImage(准备.模板, New Drawing.PointF(10, 10))
        G.DrawRectangle(New Pen(Drawing.Color.Black, 3), New Drawing.Rectangle(10, 10, 准备.模板.Width, 准备.模板.Height))
        G.DrawImage(My.Resources.dralatro, New Drawing.PointF(准备.模板.Width + 40, 10))
        G.DrawImage(准备.权限, New Drawing.PointF(准备.模板.Width + 20, 100))
        G.Dispose()
        预览.Source = BitMapUtilities.ToImageSource(A)
        预览.Visibility = Visibility.Visible
    End Sub
End Class
