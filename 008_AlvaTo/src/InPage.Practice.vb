' Builds practice-sheet presets for the InPage control. Each handler or muban routine writes a
' fixed set of layout, font, grid and content values into the shared newp object and then raises
' ReAction with it, leaving the drawing to whatever subscribes. Nothing here replaces or resets
' newp, so any property a routine leaves unset keeps the value from the previous preset, and the
' same button can yield different sheets depending on what ran before. Every assignment comes
' before the RaiseEvent, because the subscriber receives the object in whatever state it is in at
' that moment. Mouse-wheel input is scaled down and forwarded through ReDelta, and one button
' hands off to 加载模板 instead of filling newp.
Imports System.Windows
Imports System.Windows.Media
Imports CyvoTo
Imports CyvoTo.替换
Imports RalnoLio
Imports RalnoLio.模板

Partial Public Class InPage
    Inherits System.Windows.Controls.UserControl

#Region "新版入口-暂定"

    ''' <summary>
    ''' Fills newp for a one-column sheet. Snum 132 equals 12 × 11, the product of the two XYN
    ''' values, and the content has 11 characters, matching XYN's second value. It differs from
    ''' DanLieBai only in these settings: Ftyp and Style "1HK" instead of "1K", Sli "0" instead of
    ''' an empty string, and Ziyang 实心字 instead of 空白区.
    ''' </summary>
    Private Sub DanLieHongKong_Click(sender As Object, e As RoutedEventArgs)

        newp.Snum = 132
        newp.XYN = New Size(12, 11)
        newp.Font = 字体库.楷体
        newp.Content = "一二三四五六七八九十百"
        newp.Sign = New 标注
        newp.Csize = New Size(60, 90)
        newp.Fsize = 40
        newp.Type = "HanYin"
        newp.Ftyp = "1HK"
        newp.Eli = ""
        newp.Sli = "0"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "1HK"
        newp.Wop = 30
        newp.Dop = 100
        newp.Dige = "米字格"
        newp.Ziyang = "实心字"
        ' Tcolor is assigned again further down, and that later SolidColorBrush replaces this one,
        ' so the brush raised with newp is pure red RGB(255,0,0), not the 丹 brush.
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.JianJu = 0
        newp.重复 = 重复类型.行
        newp.KuangJu = New Thickness(5)
        newp.外框 = New Thickness(2)
        newp.ChuanTou = True
        newp.Tcolor = New SolidColorBrush(Color.FromRgb(255, 0, 0))
        RaiseEvent ReAction(newp)

    End Sub
    ''' <summary>
    ''' Uses the same grid, size and content as DanLieHongKong, with Ziyang 空白区. Tcolor again ends
    ''' as the RGB(255,0,0) brush, because of the second assignment.
    ''' </summary>
    Private Sub DanLieBai_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 132
        newp.XYN = New Size(12, 11)
        newp.Font = 字体库.楷体
        newp.Content = "一二三四五六七八九十百"
        newp.Sign = New 标注
        newp.Csize = New Size(60, 90)
        newp.Fsize = 40
        newp.Type = "HanYin"
        newp.Ftyp = "1K"
        newp.Sli = ""
        newp.Eli = ""
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "1K"
        newp.Wop = 30
        newp.Dop = 100
        newp.Dige = "米字格"
        newp.Ziyang = "空白区"
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.JianJu = 0
        newp.重复 = 重复类型.行
        newp.KuangJu = New Thickness(5)
        newp.外框 = New Thickness(2)
        newp.ChuanTou = True
        newp.Tcolor = New SolidColorBrush(Color.FromRgb(255, 0, 0))
        RaiseEvent ReAction(newp)

    End Sub
    Private Sub ErLieBai_Click(sender As Object, e As RoutedEventArgs)
        ' 2K fills two cells of each of the 11 rows (HYBox.SetCon), so a page holds 22 characters and
        ' the page count (重计页数) reaches page 2 of a longer text.
        newp.Snum = 22
        newp.XYN = New Size(12, 11)
        newp.Font = 字体库.楷体
        ' The content has exactly 22 characters, the same number as Snum.
        newp.Content = "早晨穿戴鲜艳服装打扮校园敬爱国旗敬礼铜钟教室"
        newp.Sign = New 标注
        newp.Csize = New Size(60, 90)
        newp.Fsize = 40
        newp.Type = "HanYin"
        newp.Ftyp = "2K"
        newp.Sli = "1,2"
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "2K"
        newp.Wop = 30
        newp.Dop = 100
        newp.Dige = "米字格"
        newp.Ziyang = "实心字"
        ' As in the single-column handlers, this 丹 brush is replaced by the red brush assigned
        ' below.
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.JianJu = 0
        newp.重复 = 重复类型.行
        newp.KuangJu = New Thickness(5)
        newp.外框 = New Thickness(2)
        newp.ChuanTou = True
        newp.Tcolor = New SolidColorBrush(Color.FromRgb(255, 0, 0))
        RaiseEvent ReAction(newp)
    End Sub

    Private Sub TextBlock_MouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs)

    End Sub
    ''' <summary>
    ''' Passes the wheel movement on through ReDelta at a quarter of its size, so a standard notch
    ''' of 120 becomes 30 and −120 becomes −30. CInt rounds halves to even, so a delta of 2 gives
    ''' 0.5 and is sent as 0.
    ''' </summary>
    Private Sub Scrolls_PreviewMouseWheel(sender As Object, e As Input.MouseWheelEventArgs)
        RaiseEvent ReDelta(CInt(e.Delta / 4))
    End Sub
#End Region
#Region "新版模板"

    ''' <summary>
    ''' Unlike the other buttons, this one writes nothing into newp and passes the literal name 模板
    ''' to 加载模板.
    ''' </summary>
    Private Sub IBtn_Click(sender As Object, e As RoutedEventArgs)
        加载模板("模板")
    End Sub
    ''' <summary>
    ''' Number and symbol practice. It sets no Fsize, Tcolor, Ziyang, ChaiBi or 元素, so those keep
    ''' whatever an earlier preset left in newp.
    ''' </summary>
    Private Sub ShuZiLianxi_Click(sender As Object, e As RoutedEventArgs)

        newp.Snum = 16
        newp.XYN = New Size(16, 16)
        newp.Font = 字库.单笔
        newp.Content = "1234567890!@#$%^&*()"
        newp.Sign = New 标注
        newp.Csize = New Size(40, 60)
        newp.Type = "Auto"
        newp.Ftyp = "Left"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "DuTiZi"
        newp.Dige = "DL_字母约束_Ge"
        newp.重复 = 重复类型.行
        newp.KuangJu = New Thickness(10)
        newp.WaiKuang = 2
        newp.Wop = 10
        newp.Dop = 80
        newp.Sli = ""
        newp.Eli = "-1"

        RaiseEvent ReAction(newp)

    End Sub
    ''' <summary>
    ''' Sets 元素 to 内容类型.控件. The DanLie and ErLie handlers never assign 元素, so after this button they
    ''' raise newp with 元素 still 控件. XYN is set last here, as 11 × 16. The content is 46 letters:
    ''' the full lowercase alphabet followed by uppercase A–T.
    ''' </summary>
    Private Sub BihuaLianxi_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 16
        newp.Font = 字库.单笔
        newp.元素 = 内容类型.控件
        newp.Content = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRST"
        newp.Sign = New 标注
        newp.Csize = New Size(60, 60)
        newp.Fsize = 40
        newp.Type = "Auto"
        newp.Ftyp = "Left"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "bihua"
        newp.Dige = "米字格"
        newp.重复 = 重复类型.行
        newp.Wop = 50
        newp.Dop = 80
        newp.Sli = ""
        newp.Eli = "-1"
        newp.ChaiBi = True
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.WaiKuang = 0
        newp.KuangJu = New Thickness(3)
        newp.XYN = New Size(11, 16)
        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Radical practice with 元素 set to 文本. The ChrW values are joined into the content string as
    ''' single characters between the literal radicals.
    ''' </summary>
    Private Sub BushouLianxi_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 16
        newp.元素 = 内容类型.文本
        ' The font is the first family found in Fonts\楷体.ttf under the application's base
        ' directory, so this sheet depends on that file sitting beside the executable.
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory() & "Fonts\楷体.ttf")(0)
        newp.Content = "十卜厂" & ChrW(&HE815) & "勹凵匚冂八入人又大夂文亻彳儿几匕亠冖宀卩刀力刂厶干工土士艹寸廾尢兀弋小口囗山巾彡夕丬广门辶廴走彐尸己弓子屮女马幺巛王玉韦支犬犭歹车牙戈比瓦止攵殳日贝水冫氵求见牛手" & ChrW(&HE826) & "扌气毛片斤爫父月欠风方火灬斗户心忄" & ChrW(&HE823) & "母示礻石龙目田四皿矢木朩禾瓜鸟疒立疋矛耒老耳西而页至虍虫缶舌竹臼自血舟色衣衤羊米艮羽糸纟赤豆酉辰豕里足邑阝身采谷豸角言讠辛青" & ChrW(&HE854) & "雨非齿隹阝金钅鱼革骨鬼饣音髟鬲麻鹿鼎黑黍鼓鼠鼻"
        newp.Sign = New 标注
        newp.Csize = New Size(60, 60)
        newp.Fsize = 40
        newp.Type = "Auto"
        newp.Ftyp = "Left"
        newp.KuangJu = New Thickness(5)
        newp.WaiKuang = 2
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "bushou"
        newp.Dige = "米字格"
        newp.重复 = 重复类型.行
        newp.Wop = 50
        newp.Dop = 80
        newp.Sli = ""
        newp.Eli = "-1"
        newp.ChaiBi = True
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.XYN = New Size(12, 16)
        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Single-component character practice: 元素 单体字, 事件 一次一字, hollow glyphs (空心字), Zuju 0, and a Dop
    ''' of 30, which is lower than the 80–100 the other practice buttons use.
    ''' </summary>
    Private Sub DutiZiLianxi_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 16
        newp.元素 = 内容类型.单体字
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory() & "Fonts\楷体.ttf")(0)
        newp.Fsize = 40
        newp.Content = "一二三工土士廿五主立壬丘止卫互生女七亡亚且皿丑甘世里业韭山十卜卞卡干平千牛半丰巾中斤升年井开乍串革币弓车川州卅册甲申耳丹弗片爿聿事不之心必幺东乐虫斥厂产户石尸少乡严夕尹人八入个大犬义又叉火丈夫久尺失文父长爪瓜吏及央矢夹史更夷臾艮良禾木术本水未末米来永求朱农承果柬秉隶乘兼丁才寸于亍乎手了子孑孓矛牙成氐飞戈戋民我氏曳刁刀刃力办匆万方为乃亏丐乙匕儿兀几凡己已巳九丸乜也乞气巴电毛屯瓦龙口日曰目月四田由凹曲凸雨两白丙臼击出门内甩甫母毋垂重禺禹舟冉再"
        newp.Sign = New 标注
        newp.Csize = New Size(60, 60)
        newp.Type = "Auto"
        newp.Ftyp = "Left"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "DuTiZi"
        newp.KuangJu = New Thickness(5)
        newp.Zuju = 0
        newp.WaiKuang = 2
        newp.Dige = "米字格"
        newp.事件 = 单元事件.一次一字
        newp.Wop = 50
        newp.Dop = 30
        newp.重复 = 重复类型.行
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)

        newp.XYN = New Size(12, 16)
        newp.ChaiBi = True
        newp.Ziyang = "空心字"
        RaiseEvent ReAction(newp)

    End Sub
    ''' <summary>
    ''' Tcolor is assigned the same 丹 brush twice, so the second assignment leaves the result
    ''' unchanged. Snum 10 matches XYN's second value of 10, and 行距 3 and Zuju 5 are set only here
    ''' and in muban2019091300 (Zuju) among the Rows presets.
    ''' </summary>
    Private Sub DanLieYinHua_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 10 '设置页面大小
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory() & "Fonts\楷体.ttf")(0) '设置字体
        newp.Fsize = 40 '设置字体大小
        newp.Content = "米来永求朱农承果柬秉隶" '设置文本
        newp.Sign = New 标注 '设置标注

        newp.Csize = New Size(60, 60) '设置一个单元格的大小
        newp.Type = "Rows" '选择填充类型
        newp.Ftyp = "RowCp" '填充子类型
        newp.Paper = "A4" '设置纸张类型
        newp.Pfx = "纵向" '设置打印方向
        newp.Sli = "0" '设置填充起点
        newp.Eli = "-1" '设置填充终点
        newp.Style = "YinShun_Zi" '填充方式 这个在前面填充类型里面有
        newp.行距 = 3
        newp.Dige = "米字格"
        newp.Wop = 80
        newp.Dop = 50
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.XYN = New Size(12, 10)
        newp.Ziyang = "实心字"
        newp.WaiKuang = 2
        newp.Zuju = 5
        newp.KuangJu = New Thickness(6)
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        RaiseEvent ReAction(newp)

    End Sub

    ''' <summary>
    ''' Snum 6 matches XYN's second value of 6. It leaves 行距, Zuju, WaiKuang and KuangJu unset, so
    ''' after DanLieYinHua those would still be 3, 5, 2 and Thickness(6).
    ''' </summary>
    Private Sub NewTest_Click(sender As Object, e As RoutedEventArgs)
        newp.Snum = 6 '设置页面大小

        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory() & "Fonts\楷体.ttf")(0) '设置字体
        newp.Fsize = 40 '设置字体大小
        newp.Content = "米来永求朱农承果柬秉隶" '设置文本
        newp.Sign = New 标注 '设置标注

        newp.Csize = New Size(60, 60) '设置一个单元格的大小
        newp.Type = "Rows" '选择填充类型
        newp.Ftyp = "RowCp" '填充子类型
        newp.Sli = "0" '设置填充起点
        newp.Eli = "-1" '设置填充终点
        newp.Paper = "A4" '设置纸张类型
        newp.Pfx = "纵向" '设置打印方向
        newp.Style = "Yin_Shun_2" '填充方式 这个在前面填充类型里面有
        newp.Dige = "米字格"
        newp.Wop = 50
        newp.Dop = 100
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.XYN = New Size(11, 6)
        newp.Ziyang = "实心字"
        RaiseEvent ReAction(newp)

    End Sub
    ''' <summary>
    ''' Uses the custom paper type "CM" with an explicit Psize of 21 × 14. muban2019090701_00 below
    ''' uses the same 12 × 3 grid and 55-pixel cells, but A5 paper, Snum 1 and Style OneCharM0. It
    ''' does not set Psize, so this routine's 21 × 14 would remain in newp.
    ''' </summary>
    Private Sub muban2019090701()
        newp.Snum = 3 '设置页面大小
        newp.Sign = New 标注 '设置标注对象
        newp.XYN = New Size(12, 3) '设置行数和列数
        newp.Csize = New Size(55, 55) '设置一个单元格的大小
        newp.Fsize = 45 '设置字体大小
        newp.Type = "Rows" '选择填充类型
        newp.Ftyp = "TwoRow" '填充子类型
        newp.Style = "BiHua"
        newp.JianJu = 5
        newp.Paper = "CM" '设置纸张类型
        newp.Psize = New Size(21, 14) '指定大小 用于自定义大小的纸张
        newp.Pfx = "横向" '设置打印方向
        newp.Sli = "0"
        newp.Eli = "-1"

        newp.Wop = 50
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)

        newp.Dige = "米字格"
        newp.Content = "易字帖"  '   设置要填充的文本  可以留空
        RaiseEvent ReAction(newp)
    End Sub
    Private Sub muban2019090701_00()
        newp.Snum = 1 '设置页面大小
        newp.Sign = New 标注 '设置标注对象
        newp.XYN = New Size(12, 3) '设置行数和列数
        newp.Csize = New Size(55, 55) '设置一个单元格的大小
        newp.Fsize = 45 '设置字体大小
        newp.Type = "Rows" '选择填充类型
        newp.Ftyp = "TwoRow" '填充子类型
        newp.Style = "OneCharM0" '填充方式 这个在前面填充类型里面有
        newp.Paper = "A5" '设置纸张类型
        newp.Pfx = "横向" '设置打印方向

        newp.Wop = 50
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)

        newp.Dige = "米字格"
        newp.Content = "易字帖"  '   设置要填充的文本  可以留空
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.ChaiBi = False

        newp.JianJu = 5

        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Card layout on a 2 × 3 XYN. It sets no Font, Csize, Fsize or Style, so the card takes those
    ''' from whatever newp already held.
    ''' </summary>
    Private Sub muban2019090700()
        newp.Snum = 6 '设置页面大小
        newp.Sign = New 标注 '设置标注对象

        newp.XYN = New Size(2, 3) '设置行数和列数
        newp.Type = "Wrap" '选择填充类型
        newp.Ftyp = "Card" '填充子类型
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Paper = "A4" '设置纸张类型
        newp.Pfx = "纵向" '设置打印方向

        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.Content = "易字帖"  '   设置要填充的文本  可以留空

        RaiseEvent ReAction(newp)
    End Sub


    ''' <summary>
    ''' Differs from muban2019092201 only in Snum (10 against 5) and Style (empty against "Next").
    ''' </summary>
    Private Sub muban2019092200()
        newp.Snum = 10
        newp.XYN = New Size(2, 5)
        newp.Font = System.Windows.Media.Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory() & "Fonts\楷体.ttf")(0)
        newp.Sign = New 标注
        newp.Fsize = 36
        newp.Type = "Wrap"
        newp.Ftyp = "RowBox5"
        newp.Sli = "0"
        newp.Eli = "-1"

        newp.Style = ""
        newp.Paper = "16K"
        newp.Pfx = "纵向"
        newp.Wop = 10
        newp.Content = "锄禾日当午汗滴禾下土"
        RaiseEvent ReAction(newp)

    End Sub

    Private Sub muban2019092201()
        newp.Snum = 5
        newp.XYN = New Size(2, 5)
        newp.Font = System.Windows.Media.Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory() & "Fonts\楷体.ttf")(0)
        newp.Sign = New 标注
        newp.Fsize = 36
        newp.Type = "Wrap"
        newp.Ftyp = "RowBox5"
        newp.Sli = "0"
        newp.Eli = "-1"

        newp.Style = "Next"
        newp.Paper = "16K"
        newp.Pfx = "纵向"
        newp.Wop = 10
        newp.Content = "锄禾日当午汗滴禾下土"
        RaiseEvent ReAction(newp)

    End Sub
    ''' <summary>
    ''' ActiveKey is built by AcKey from a comma-separated list of names. Dige carries 12
    ''' pipe-separated grid names, the same count as XYN's first value. The indices in Style and Eli
    ''' all fall in 0–11, and each of Eli's four indices also appears in Style.
    ''' </summary>
    Private Sub muban2019111301()
        newp.ActiveKey = AcKey("实心字,空心字,楷书,行书,行楷书,隶书,瘦金,弹出文字编辑窗口,弹出背景编辑窗口,弹出注脚设置窗口")
        newp.Snum = 16
        newp.XYN = New Size(12, 16)

        newp.Font = System.Windows.Media.Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory() & "Fonts\楷体.ttf")(0)
        newp.Sign = New 标注
        newp.Csize = New Size(55, 55)
        newp.Fsize = 36
        newp.Type = "Wrap"
        newp.Ftyp = "DuoDi"
        newp.Style = "0,1,2,3,6,7,10,11"
        newp.Eli = "0,2,6,10"
        newp.Sli = "0"

        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Dige = "米字格|米字格|米字格|方格|方格|方格|米字格|方格|方格|方格|米字格|米字格"
        newp.Wop = 30
        newp.Ziyang = "实心字"
        newp.Content = "锄禾日当午汗滴禾下土"
        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Cells are made square at 20 mm each side through 毫米转像素, so their pixel size follows that
    ''' conversion rather than a fixed number. 内列 is 3 and Zuju is 100.
    ''' </summary>
    Private Sub muban2021081100()
        newp.Snum = 10
        newp.Sign = New 标注
        newp.XYN = New Size(2, 5)
        newp.Csize = New Size(毫米转像素(20), 毫米转像素(20))
        newp.Type = "Wrap"
        newp.Zuju = 100
        newp.内列 = 3
        newp.Ftyp = "CP013"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.Content = "易字帖"

        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' The 生字条 strip gets five options in list order: one character plus a blank, four characters
    ''' per row, pinyin, stroke order and word building. Sli "1,4" and Eli "0" are lists of indices
    ''' rather than the usual "0" and "-1".
    ''' </summary>
    Private Sub muban20190090200()
        newp.Snum = 3
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory() & "Fonts\楷体.ttf")(0)
        newp.Fsize = 40
        newp.Content = "说什了车北雨从好得边空弟语上只南着女衣那发没当"
        newp.Sign = New 标注
        newp.Csize = New Size(60, 60)
        newp.Type = "Rows"
        newp.Ftyp = "RowCp2"
        newp.内行 = 1
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "TiaoZiCiZiZi"
        newp.Sli = "1,4"
        newp.Eli = "0"
        newp.Dige = "米字格"
        newp.Wop = 50
        newp.Dop = 100
        newp.生字条.内容 = New List(Of 单元选项) From {单元选项.一字加一空, 单元选项.每行四字, 单元选项.拼音, 单元选项.笔顺, 单元选项.组词}
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.XYN = New Size(9, 3)
        newp.Ziyang = "实心字"
        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Snum 11 with XYN 12 × 11 and a five-character poem line, in the WuBaiHuan style.
    ''' </summary>
    Private Sub muban20190090201()
        newp.Snum = 11
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory() & "Fonts\楷体.ttf")(0)
        newp.Sign = New 标注
        newp.Fsize = 40
        newp.Content = "锄禾日当午"
        newp.Csize = New Size(60, 60)
        newp.Type = "Rows"
        newp.Ftyp = "RowCp"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "WuBaiHuan"
        newp.Dige = "米字格"
        newp.Wop = 50
        newp.Dop = 100
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.XYN = New Size(12, 11)
        newp.Ziyang = "实心字"
        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Only two characters of content. Sli is left empty and Eli lists the indices 0 to 3.
    ''' </summary>
    Private Sub muban2019091300()
        newp.Snum = 10
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory() & "Fonts\楷体.ttf")(0)
        newp.Sign = New 标注
        newp.Fsize = 40
        newp.Content = "晨阳"
        newp.Csize = New Size(60, 60)
        newp.Type = "Rows"
        newp.Ftyp = "RowCp"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "YinShun_Zi"
        newp.Dige = "米字格"
        newp.Eli = "0,1,2,3"
        newp.Sli = ""
        newp.Wop = 80
        newp.Dop = 50
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.XYN = New Size(12, 10)
        newp.Ziyang = "实心字"
        newp.Zuju = 5
        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Snum is assigned twice in this routine (208, then 164), and the later value 164 is what
    ''' ReAction receives. Sign is likewise replaced by a second New 标注 before raising.
    ''' </summary>
    Private Sub muban2019091700()
        newp.Snum = 208
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory() & "Fonts\楷体.ttf")(0)
        newp.Sign = New 标注
        newp.Type = "Baxing"
        newp.Style = "muban2019091700"
        newp.Paper = "K8Z"
        newp.Ftyp = "baxing"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Snum = 164
        newp.Psize = New Size(100, 100)
        newp.Pfx = "横向"
        newp.Tool = "硬笔"
        newp.Shuti = "楷书"
        newp.Dige = "方格"
        newp.Sign = New 标注
        newp.Content = "庆历四年春滕子京谪守巴陵郡越明年政通人和百废具兴乃重修岳阳楼增其旧制刻唐贤今人诗赋于其上属予作文以记之予观夫巴陵胜状在洞庭一湖衔远山吞长江浩浩汤汤横无际涯朝晖夕阴气象万千此则岳阳楼之大观也前人之述备矣然则北通巫峡南极潇湘迁客骚人多会于此览物之情得无异乎若夫淫雨霏霏连月不开阴风怒号浊浪排空日星隐曜山岳潜形商旅不行樯倾楫摧薄暮冥冥虎啸猿啼登斯楼也则有去国怀乡忧谗畏讥满目萧然感极而悲者矣至若春和景明波澜不惊上下天光一碧万顷沙鸥翔集锦鳞游泳岸芷汀兰郁郁青青而或长烟一空皓月千里浮光跃金静影沉璧渔歌互答此乐何极登斯楼也则有心旷神怡宠辱偕忘把酒临风其喜洋洋者矣嗟夫予尝求古仁人之心或异二者之为何哉不以物喜不以己悲居庙堂之高则忧其民处江湖之远则忧其君是进亦忧退亦忧然则何时而乐耶其必曰先天下之忧而忧后天下之乐而乐乎噫微斯人吾谁与归时六年九月十五日宋代范仲淹岳阳楼记"
        newp.Shuxie = "纵向书写"
        ' Takes the landscape size of K8Z paper from 打印纸.BMM with margins of 4, 3, 4 and 3 (left,
        ' top, right, bottom). XYN then widens each dimension by 20.
        Dim paperSize As Size = 打印纸.BMM("K8Z", New Thickness(4, 3, 4, 3)).横向
        newp.XYN = New Size(paperSize.Width + 20, paperSize.Height + 20)
        ' The left and top offsets are the 4 and 3 margins passed to BMM, converted to pixels as
        ' cm × Dpi / 2.54 and then reduced by 10. At 96 dpi this gives about 141.2 and 103.4, and
        ' the explicit Size-to-Point conversion turns them into X and Y.
        newp.LTG = CType(New Size(4 * 打印纸.Dpi() / 2.54 - 10, 3 * 打印纸.Dpi() / 2.54 - 10), Point)
        newp.Csize = New Size(60, 50)
        newp.Ziyang = "实心字"
        newp.Fsize = 48
        RaiseEvent ReAction(newp)
    End Sub


#End Region


End Class
