' Sets up fixed presets on the shared newp settings object: each click handler assigns a chosen
' group of its properties and then raises ReAction with that same object, so listeners get the
' finished preset. Handlers assign only some properties, so any property a handler leaves out
' keeps whatever value newp already held, often from the previous click. On load the control fills
' the 自制 and 通用 StackPanels with one DIbutton per image file found under the application base
' directory and subscribes to GSty.ReSty. Buttons in 自制 can be deleted; deleting removes the file
' and rebuilds only that panel.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports CyvoTo
Imports FenmetraControls
Imports RalnoLio
Imports RalnoLio.模板

Partial Public Class InPage
    Inherits UserControl

    ''' <summary>
    ''' Hollow-character (空心字) BhDuo preset whose 补位 and 长度 are both 22, with Zuju 5 and WaiKuang 3.
    ''' </summary>
    Private Sub BhDuoKongBai_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "BhDuo"
        newp.Paper = "A4"
        ' The two 22s in this Ftyp code match 补位 and 长度 below; the other BhDuo handlers keep the
        ' same pairing (33 with 33, plain M10 with 0), so change them together.
        newp.Ftyp = "M10L22B22"
        newp.Bihua = 0
        ' In the BhDuo presets XYN is 720×960 and Snum is 5, so XYN is not a cell count here the
        ' way it is in the grid presets further down.
        newp.XYN = New Size(720, 960)
        newp.Csize = New Size(60, 60)
        newp.Snum = 5
        newp.外行 = 5
        newp.外列 = 1
        newp.内列 = 11
        newp.内行 = 3
        newp.补位 = 22
        newp.长度 = 22
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Ziyang = "空心字"
        newp.Zuju = 5
        newp.WaiKuang = 3
        newp.LTG = New Size(36, 81)
        newp.Content = "京口瓜洲一水间钟山只隔数重山春风又绿江南岸明月何时照我还宋代王安石泊船瓜洲"
        newp.Fsize = 42
        newp.Wop = 50
        newp.Dop = 40
        newp.Gop = 80
        ' Listeners receive the same newp instance that was just changed, not a separate copy made
        ' here.
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Solid-character (实心字) BhDuo preset. It does not assign Bihua, Zuju or WaiKuang, so after
    ''' BhDuoKongBai it still carries Zuju 5 and WaiKuang 3.
    ''' </summary>
    Private Sub BhDuoShiBai_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "BhDuo"
        newp.Paper = "A4"
        newp.Ftyp = "M10"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.XYN = New Size(720, 960)
        newp.Csize = New Size(60, 60)
        newp.Snum = 5
        newp.外行 = 5
        newp.外列 = 1
        newp.内列 = 11
        newp.内行 = 3
        ' Zero 补位 and 长度 go with the bare "M10" Ftyp.
        newp.补位 = 0
        newp.长度 = 0
        newp.Ziyang = "实心字"
        newp.LTG = New Size(36, 81)
        newp.Content = "京口瓜洲一水间钟山只隔数重山春风又绿江南岸明月何时照我还宋代王安石泊船瓜洲"
        newp.Fsize = 42
        newp.Wop = 100
        newp.Dop = 40
        newp.Gop = 80
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Hollow BhDuo preset with 补位 and 长度 of 33. Ziyang is assigned last, just before the event is
    ''' raised.
    ''' </summary>
    Private Sub BhDuoKong_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "BhDuo"
        newp.Paper = "A4"
        newp.Ftyp = "M10L33B33"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Bihua = 0
        newp.XYN = New Size(720, 960)
        newp.Csize = New Size(60, 60)
        newp.Snum = 5
        newp.外行 = 5
        newp.外列 = 1
        newp.内列 = 11
        newp.内行 = 3
        newp.补位 = 33
        newp.长度 = 33
        ' Zuju is 0 here, against 5 in BhDuoKongBai, so the two hollow presets differ in more than
        ' the 22/33 codes.
        newp.Zuju = 0
        newp.WaiKuang = 3
        newp.LTG = New Size(36, 81)
        newp.Content = "京口瓜洲一水间钟山只隔数重山春风又绿江南岸明月何时照我还宋代王安石泊船瓜洲"
        newp.Fsize = 42
        newp.Wop = 50
        newp.Dop = 40
        newp.Gop = 80
        newp.Ziyang = "空心字"
        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Both panels are rebuilt each time Loaded fires; 通用 gets buttons without the delete option.
    ''' </summary>
    Private Sub InPage_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        获取本地("", 自制)
        获取本地("", 通用, False)
        ' From here on, every ReSty event raised by GSty calls post_ReGet.
        AddHandler GSty.ReSty, AddressOf post_ReGet
    End Sub
    ''' <summary>
    ''' Clears 容器 and adds one DIbutton per image file in the base directory plus 文件夹; 可删 goes to
    ''' each button's Dbtn, and its default of True makes buttons deletable.
    ''' </summary>
    Private Sub 获取本地(文件夹 As String, 容器 As StackPanel, Optional 可删 As Boolean = True)
        容器.Children.Clear()
        Dim filelist As New List(Of FileInfo)
        ' The file list comes from 文件.获取所有文件 filtered to the 图片 suffix type, so only image files
        ' become buttons.
        filelist = 文件.获取所有文件(AppDomain.CurrentDomain.BaseDirectory & 文件夹, 文件.后缀类型.图片)
        For Each file In filelist
            ' Each file has its own Try, so a file that fails to load as an image is skipped and
            ' the rest of the list still gets buttons.
            Try
                Dim id As New DIbutton
                ' Opening a button goes to 自制模板点击事件 and deleting goes to IB_删除, in both panels.
                AddHandler id.打开, AddressOf 自制模板点击事件
                AddHandler id.删除, AddressOf IB_删除
                ' System.Drawing.Image.FromFile keeps the file open until the image is disposed,
                ' so the Dispose below must run before the file can be deleted through IB_删除.
                Dim img As System.Drawing.Image = System.Drawing.Image.FromFile(file.FullName)
                id.MIcon = 替换.图标("F044").图标
                id.Height = 200
                ' Height is fixed at 200 and width keeps the image's aspect ratio: a 400×300 image
                ' gives 400×200/300 ≈ 266.7.
                id.Width = (img.Width * 200) / img.Height
                img.Dispose()
                id.img = file.FullName
                id.ImageBg = 替换.绝对路径(file.FullName)
                ' The caption is the file name with its extension text removed.
                id.Text = file.Name.Replace(file.Extension, "")
                id.Margin = New Thickness(12)
                id.Dbtn = 可删
                容器.Children.Add(id)
            Catch ex As Exception

            End Try

        Next
    End Sub
    ''' <summary>
    ''' Deletes the file at p and then rebuilds the 自制 panel. If Delete throws, the exception is
    ''' swallowed and the rebuild is skipped, so the panel keeps its current buttons.
    ''' </summary>
    Private Sub IB_删除(p As String)
        Try
            IO.File.Delete(p)
            获取本地("", 自制)
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Drag-type Bushou preset with automatic paging and empty content.
    ''' </summary>
    Private Sub Bihuadanlian_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 1
        ' A new 标注 is created on each click in every preset, so marks from an earlier preset are
        ' not carried over.
        newp.Sign = New 标注
        newp.Type = "Drag"
        newp.Fenye = 分页类型.Auto
        newp.Ftyp = "Bushou"
        newp.KuangJu = New Thickness(5)
        newp.WaiKuang = 2
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        ' No other handler assigns Cli.加载, so it stays False after this button has been clicked.
        newp.Cli.加载 = False
        newp.Style = "Bushou"
        newp.Ziyang = "实心字"
        newp.Content = ""
        newp.Wop = 20
        newp.Dop = 80
        RaiseEvent ReAction(newp)
    End Sub
    Private Sub Bihuahanzi_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 1
        ' XYN is the A4 portrait size minus 120 in width and 180 in height.
        newp.XYN = New Size(打印纸.A4().纵向.Width - 120, 打印纸.A4().纵向.Height - 180)
        newp.Sign = New 标注
        newp.Type = "Drag"
        newp.Fenye = 分页类型.Auto
        newp.Ftyp = "Bihua"
        newp.KuangJu = New Thickness(5)
        newp.WaiKuang = 2
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "Bihua"
        newp.Ziyang = "实心字"
        newp.Content = "白日依山尽黄河入海流"
        newp.Wop = 20
        newp.Dop = 80
        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Alphabet grid preset: Snum 252 equals the 18 × 14 cells in XYN.
    ''' </summary>
    Private Sub PinYinTian_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 252
        newp.XYN = New Size(18, 14)
        newp.Font = 字库.拼音
        newp.元素 = 内容类型.拼音和数字字母
        ' Letters, digits and symbols all go through 字库.拼音, with 元素 set to 拼音和数字字母.
        newp.Content = "A O E I U V B P M F D T N L G K H J Q X Z C S R ZH CH SH  a o e i u v b p m f d t n l g k h j q x z c s r zh ch sh  1234567890-=!@#$%^&*()_+"
        newp.Sign = New 标注
        newp.Csize = New Size(38, 60)
        newp.Type = "Auto"
        newp.内行 = 14
        newp.行距 = 10
        newp.Zuju = 0
        newp.重复 = 重复类型.无重复
        newp.KuangJu = New Thickness(10)
        newp.JianJu = 0
        newp.Ftyp = "All"
        ' Sli is empty here, where the stroke presets use "0".
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "ZiMu"
        newp.Dige = "DL_拼音中心_Ge"
        newp.Wop = 60
        newp.Dop = 50
        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Rows-type preset. XYN is 18×1 but Snum stays 252, the same as 18 × 内行 14. No Style is
    ''' assigned, so the previous preset's Style is kept.
    ''' </summary>
    Private Sub PinYinDanYue_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 252
        newp.XYN = New Size(18, 1)
        newp.Font = 字库.拼音
        newp.元素 = 内容类型.拼音和数字字母
        newp.Content = "A O E I U V B P M F D T N L G K H J Q X Z C S R ZH CH SH  a o e i u v b p m f d t n l g k h j q x z c s r zh ch sh  1234567890-=!@#$%^&*()_+"
        newp.Sign = New 标注
        newp.Csize = New Size(38, 60)
        newp.Type = "Rows"
        newp.内行 = 14
        newp.行距 = 10
        newp.Zuju = 0
        newp.重复 = 重复类型.无重复
        newp.KuangJu = New Thickness(10)
        newp.JianJu = 0
        newp.Ftyp = "All"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Dige = "DL_字母约束_Ge"
        newp.Wop = 20
        newp.Dop = 80
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Same grid as PinYinTian, except Zuju 5, a top and bottom 内框, a different Dige and Wop/Dop of
    ''' 20/80.
    ''' </summary>
    Private Sub PinYin43_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 252
        newp.XYN = New Size(18, 14)
        newp.Font = 字库.拼音
        newp.元素 = 内容类型.拼音和数字字母
        newp.Content = "A O E I U V B P M F D T N L G K H J Q X Z C S R ZH CH SH  a o e i u v b p m f d t n l g k h j q x z c s r zh ch sh  1234567890-=!@#$%^&*()_+"
        newp.Sign = New 标注
        newp.Csize = New Size(38, 60)
        newp.Type = "Auto"
        newp.内行 = 14
        newp.行距 = 10
        newp.Zuju = 5
        newp.重复 = 重复类型.无重复
        newp.KuangJu = New Thickness(10)
        newp.JianJu = 0
        newp.Ftyp = "All"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "ZiMu"
        ' This is the only assignment of 内框, so every later preset keeps this top and bottom
        ' border of 1 unless something else changes it.
        newp.内框 = New Thickness(0, 1, 0, 1)
        newp.Dige = "DL_两线三格_Ge"
        newp.Wop = 20
        newp.Dop = 80
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Word preset with wider 110-unit cells: Snum 84 equals the 6 × 14 cells in XYN. 单格重复 is used
    ''' instead of 无重复.
    ''' </summary>
    Private Sub PinYinCi_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 84
        newp.XYN = New Size(6, 14)
        newp.Font = 字库.拼音
        newp.元素 = 内容类型.拼音和数字字母
        ' Fenye is assigned only by the two stroke presets (Auto) and by PinYinCi and PinYinCiKong
        ' (无规则); the other presets inherit whichever value came last.
        newp.Fenye = 分页类型.无规则
        newp.Content = "A O E I U V B P M F D T N L G K H J Q X Z C S R ZH CH SH a o e i u v b p m f d t n l g k h j q x z c s r zh ch sh  1 2 3 4 5 6 7 8 9 0 - = ! @ # $ % ^ & * ( ) _ +"
        newp.Sign = New 标注
        newp.Csize = New Size(110, 60)
        newp.Type = "Auto"
        newp.内行 = 14
        newp.行距 = 10
        newp.Zuju = 5
        newp.重复 = 重复类型.单格重复
        newp.KuangJu = New Thickness(10)
        newp.JianJu = 0
        newp.Ftyp = "All"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "ZiMu"
        newp.Dige = "DL_拼音界限_Ge"
        newp.Wop = 20
        newp.Dop = 80
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Annotation-content preset (旁注内容) with a Chinese poem. No Style is assigned, so the previous
    ''' one is kept.
    ''' </summary>
    Private Sub PinYinLeft_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 15
        newp.XYN = New Size(6, 15)
        newp.元素 = 内容类型.旁注内容
        newp.Font = 字库.拼音
        newp.Sign = New 标注
        newp.KuangJu = New Thickness(10)
        newp.Zuju = 5
        newp.Content = "白日依山尽黄河入海流欲穷千里目更上一层楼"
        newp.Csize = New Size(110, 60)
        newp.Type = "Auto"
        newp.Ftyp = "Left"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Dige = "DL_两线三_Ge"
        newp.重复 = 重复类型.拼音间隔
        newp.Wop = 20
        newp.Dop = 80
        RaiseEvent ReAction(newp)
    End Sub

    Private Sub PinYinTian_Click_1(sender As Object, e As RoutedEventArgs)
    End Sub

    ''' <summary>
    ''' Left-type column preset with CiZu style. Its content is a single unbroken string, unlike the
    ''' space-separated letter lists of the grid presets.
    ''' </summary>
    Private Sub PinYinLieZhong_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 15
        newp.XYN = New Size(15, 15)
        newp.Font = 字库.拼音
        newp.元素 = 内容类型.拼音和数字字母
        newp.Content = "AOEIUVBPMFDTNLGKHJQXZCSRaoeiuvbpmfdtnlgkhjqxzcsr1234567890-=!@#$%^&*()_+"
        newp.Sign = New 标注
        newp.Csize = New Size(45, 60)
        newp.Zuju = 5
        newp.KuangJu = New Thickness(8)
        newp.Type = "Auto"
        newp.Ftyp = "Left"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "CiZu"
        newp.Dige = "DL_拼音中心_Ge"
        newp.重复 = 重复类型.拼音间隔
        newp.Wop = 50
        newp.Dop = 50
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Digits and symbols only, with 外框 3 and 行距 5 in the DuTiZi style.
    ''' </summary>
    Private Sub PinYinDanYueLie_Click(sender As Object, e As RoutedEventArgs)

        newp.Snum = 15
        newp.XYN = New Size(16, 15)
        newp.KuangJu = New Thickness(5)
        newp.外框 = New Thickness(3)
        newp.元素 = 内容类型.拼音和数字字母
        newp.Font = 字库.拼音
        newp.Content = "1234567890-=!@#$%^&*()_+"
        newp.Sign = New 标注
        newp.Csize = New Size(40, 60)
        newp.行距 = 5
        newp.Type = "Auto"
        newp.Ftyp = "Left"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "DuTiZi"
        newp.Dige = "DL_字母约束_Ge"
        newp.重复 = 重复类型.拼音间隔
        newp.Wop = 20
        newp.Dop = 80
        newp.Eli = "-1"
        newp.Sli = ""
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' HanYin preset in 楷体: Snum 56 equals 8 × 7. It matches HanziPinyin except for Ftyp "Han"
    ''' versus "Yin" and 外框, which it leaves unassigned.
    ''' </summary>
    Private Sub PinYinHanzi_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 56
        newp.XYN = New Size(8, 7)
        newp.Font = 字体库.楷体
        newp.Content = "离离原上草一岁一枯荣野火烧不尽春风吹又生"
        newp.Sign = New 标注
        newp.Csize = New Size(80, 120)
        newp.Type = "HanYin"
        newp.Ftyp = "Han"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "Zi"
        newp.Wop = 20
        newp.Dop = 100
        newp.Dige = "米字格"
        newp.Ziyang = "实心字"
        newp.JianJu = 5
        newp.行距 = 5
        newp.KuangJu = New Thickness(10)
        newp.重复 = 重复类型.单格重复
        newp.Fsize = 60
        newp.ChuanTou = True
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Same as PinYinHanzi but with Ftyp "Yin" and 外框 2. Because PinYinHanzi does not assign 外框,
    ''' clicking it after this one keeps the 2.
    ''' </summary>
    Private Sub HanziPinyin_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 56
        newp.XYN = New Size(8, 7)
        newp.Font = 字体库.楷体
        newp.Content = "离离原上草一岁一枯荣野火烧不尽春风吹又生"
        newp.Sign = New 标注
        newp.Csize = New Size(80, 120)
        newp.Type = "HanYin"
        newp.Ftyp = "Yin"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "Zi"
        newp.Dige = "米字格"
        newp.Wop = 20
        newp.Dop = 100
        newp.JianJu = 5
        newp.Fsize = 60
        newp.ChuanTou = True
        newp.行距 = 5
        newp.KuangJu = New Thickness(10)
        newp.重复 = 重复类型.单格重复
        newp.外框 = New Thickness(2)
        newp.Ziyang = "实心字"
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Rows-type column preset: Snum 16 with XYN 15×16, drawn in the 丹 color.
    ''' </summary>
    Private Sub PinYinLie_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 16
        newp.XYN = New Size(15, 16)
        newp.元素 = 内容类型.拼音和数字字母
        newp.Font = 字库.拼音
        newp.Content = "AOEIUVBPMFDTNLGKHJQXZCSRaoeiuvbpmfdtnlgkhjqxzcsr1234567890-=!@#$%^&*()_+"
        newp.Sign = New 标注
        newp.Csize = New Size(45, 60)
        newp.Zuju = 5
        newp.KuangJu = New Thickness(8)
        newp.Type = "Rows"
        newp.Ftyp = "Left"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "CiZu"
        newp.Dige = "DL_两线三_Ge"
        newp.Wop = 20
        newp.Dop = 80
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Hollow-character HanYin preset with a different character list, Wop 100, 拼音间隔 repetition and
    ''' tighter KuangJu 5.
    ''' </summary>
    Private Sub PinYinKongzi_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 56
        newp.XYN = New Size(8, 7)
        newp.Font = 字体库.楷体
        newp.Content = "几当南得绿着和头从给没校为看边丽更服大作打厂要正"
        newp.Sign = New 标注
        newp.Csize = New Size(80, 120)
        newp.Type = "HanYin"
        newp.Ftyp = "Han"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "Zi"
        newp.Wop = 100
        newp.Dop = 100
        newp.Dige = "米字格"
        newp.Ziyang = "空心字"
        newp.JianJu = 5
        newp.Fsize = 60
        newp.重复 = 重复类型.拼音间隔
        newp.KuangJu = New Thickness(5)
        newp.外框 = New Thickness(2)
        newp.ChuanTou = True
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Hollow counterpart of PinYinKongzi that uses Ftyp "Yin" and yet another character list.
    ''' </summary>
    Private Sub HanziKongzi_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 56
        newp.XYN = New Size(8, 7)
        newp.Font = 字体库.楷体
        newp.Content = "还六风石广会雨发侯的吗台地好少过尾里个只可片觉了"
        newp.Sign = New 标注
        newp.Csize = New Size(80, 120)
        newp.Type = "HanYin"
        newp.Ftyp = "Yin"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "Zi"
        newp.Wop = 100
        newp.Dop = 100
        newp.Dige = "米字格"
        newp.Ziyang = "空心字"
        newp.JianJu = 5
        newp.Fsize = 60
        newp.重复 = 重复类型.拼音间隔
        newp.KuangJu = New Thickness(5)
        newp.外框 = New Thickness(2)
        newp.ChuanTou = True
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        RaiseEvent ReAction(newp)
    End Sub


    ''' <summary>
    ''' Hollow annotation preset: Snum 84 with XYN 6×1 and 重复 set to 拼音中心.
    ''' </summary>
    Private Sub PinYinCiKong_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 84
        newp.XYN = New Size(6, 1)
        newp.Font = 字库.拼音
        newp.元素 = 内容类型.旁注内容
        newp.Fenye = 分页类型.无规则
        newp.Content = "A O E I U V B P M F D T N L G K H J Q X Z C S R ZH CH SH a o e i u v b p m f d t n l g k h j q x z c s r zh ch sh  1 2 3 4 5 6 7 8 9 0 - = ! @ # $ % ^ & * ( ) _ +"
        newp.Sign = New 标注
        newp.Csize = New Size(110, 60)
        newp.Type = "Rows"
        newp.内行 = 14
        newp.行距 = 10
        newp.Zuju = 5
        newp.重复 = 重复类型.拼音中心
        newp.KuangJu = New Thickness(10)
        newp.JianJu = 0
        newp.Ftyp = "All"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "ZiMu"
        newp.Dige = "DL_拼音界限_Ge"
        newp.Wop = 100
        newp.Dop = 100
        newp.Ziyang = "空心字"
        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Single-column HanYin preset ("1H"): Snum 132 equals 12 × 11, with 60×90 cells and font size
    ''' 40.
    ''' </summary>
    Private Sub DanLieHong_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 132
        newp.XYN = New Size(12, 11)
        newp.Font = 字体库.楷体
        newp.Content = "离离原上草一岁一枯荣野火烧不尽春风吹又生"
        newp.Sign = New 标注
        newp.Csize = New Size(60, 90)
        newp.Fsize = 40
        newp.Type = "HanYin"
        newp.Ftyp = "1H"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "1H"
        newp.Wop = 50
        newp.Dop = 100
        newp.Dige = "米字格"
        newp.Ziyang = "实心字"
        newp.JianJu = 0
        newp.重复 = 重复类型.拼音间隔
        newp.KuangJu = New Thickness(5)
        newp.外框 = New Thickness(2)
        newp.ChuanTou = True
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Same as DanLieHong except Wop 100 instead of 50 and hollow rather than solid characters.
    ''' </summary>
    Private Sub DanLieKong_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 132
        newp.XYN = New Size(12, 11)
        newp.Font = 字体库.楷体
        newp.Content = "离离原上草一岁一枯荣野火烧不尽春风吹又生"
        newp.Sign = New 标注
        newp.Csize = New Size(60, 90)
        newp.Fsize = 40
        newp.Type = "HanYin"
        newp.Ftyp = "1H"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "1H"
        newp.Wop = 100
        newp.Dop = 100
        newp.Dige = "米字格"
        newp.Ziyang = "空心字"
        newp.JianJu = 0
        newp.ChuanTou = True
        newp.重复 = 重复类型.拼音间隔
        newp.KuangJu = New Thickness(5)
        newp.外框 = New Thickness(2)
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Two-column HanYin preset ("2H") with Sli "0,1", font size 45, hollow characters and Wop 100.
    ''' </summary>
    Private Sub ErLieHong_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 132
        newp.XYN = New Size(12, 11)
        newp.Font = 字体库.楷体
        newp.Content = "早晨穿戴鲜艳服装打扮校园敬爱国旗敬礼铜钟教室"
        newp.Sign = New 标注
        newp.Csize = New Size(60, 90)
        newp.Fsize = 45
        newp.Type = "HanYin"
        newp.Ftyp = "2H"
        newp.Sli = "0,1"
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "2H"
        newp.Wop = 100
        newp.Dop = 100
        newp.Dige = "米字格"
        newp.Ziyang = "空心字"
        newp.JianJu = 0
        newp.ChuanTou = True
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.重复 = 重复类型.拼音间隔
        newp.KuangJu = New Thickness(5)
        newp.外框 = New Thickness(2)
        newp.Tcolor = New SolidColorBrush(Color.FromRgb(0, 0, 0))
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Solid counterpart of ErLieHong with Wop 30; its last color assignment is pure red,
    ''' FromRgb(255, 0, 0).
    ''' </summary>
    Private Sub ErLieKong_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 132
        newp.XYN = New Size(12, 11)
        newp.Font = 字体库.楷体
        newp.Content = "早晨穿戴鲜艳服装打扮校园敬爱国旗敬礼铜钟教室"
        newp.Sign = New 标注
        newp.Csize = New Size(60, 90)
        newp.Fsize = 45
        newp.Type = "HanYin"
        newp.Ftyp = "2H"
        newp.Sli = "0,1"
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "2H"
        newp.Wop = 30
        newp.Dop = 100
        newp.Dige = "米字格"
        newp.Ziyang = "实心字"
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.重复 = 重复类型.拼音间隔
        newp.KuangJu = New Thickness(5)
        newp.外框 = New Thickness(2)
        newp.JianJu = 0
        newp.ChuanTou = True
        newp.Tcolor = New SolidColorBrush(Color.FromRgb(255, 0, 0))
        RaiseEvent ReAction(newp)
    End Sub

End Class
