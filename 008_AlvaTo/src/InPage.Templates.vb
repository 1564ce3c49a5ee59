' Fills the shared newp settings object with fixed copybook presets, Kai-script hard-pen grids in
' the first region and overlay sheets in the second, then hands newp to ReAction subscribers.
' Every routine works on the same newp and none resets it first, so any property a preset leaves
' unassigned keeps whatever an earlier preset or other code put there. Most grid presets follow
' one order: font and marker, layout keys, content, then page geometry from 打印纸.BMM read through
' the member that matches Pfx, and finally the event. Two presets wrap their work in Try blocks
' that only trace exceptions, and they differ on whether the event still fires after a failure.
Imports Plugin
Imports System.Windows
Imports System.Windows.Media
Imports RalnoLio
Imports FenmetraControls
Imports CyvoTo

Partial Public Class InPage
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' InPage holds one routine per copybook preset. Each routine writes its settings into newp and
    ''' then raises ReAction with it. The presets differ only in the values they write.
    ''' </summary>
#Region "硬笔楷书模板"

    '----------------------------------------------------------------
    Private Sub muban2019091701()
        newp.Snum = 120
        ' Takes the first family loaded from the Kai font file in the Fonts folder under the
        ' application base directory, so that file has to ship beside the program for any preset
        ' that loads it.
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\楷体.ttf")(0)
        newp.Sign = New 标注() '与选择字在同一行，字间距必须为0，对应Data.Tag
        newp.Type = "Baxing"
        newp.Style = "muban2019091701"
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
        newp.Content = "庆历四年春滕子京谪守巴陵郡越明年政通人和百废具兴乃重修岳阳楼增其旧制刻唐贤今人诗赋于其上属予作文以记之予观夫巴陵胜状在洞庭一湖衔远山吞长江浩浩汤汤横无际涯朝晖夕阴气象万千此则岳阳楼之大观也前人之述备矣然则北通巫峡南极潇湘迁客骚人多会于此览物之情得无异乎若夫淫雨霏霏连月不开阴风怒号浊浪排空日星隐曜山岳潜形商旅不行樯倾楫摧薄暮冥冥虎啸猿啼登斯楼也则有去国怀乡忧谗畏讥满目萧然感极而悲者矣至若春和景明波澜不惊上下天光一碧万顷沙鸥翔集锦鳞游泳岸芷汀兰郁郁青青而或长烟一空皓月千里浮光跃金静影沉璧渔歌互答此乐何极登斯楼也则有心旷神怡宠辱偕忘把酒临风其喜洋洋者矣嗟夫予尝求古仁人之心或异二者之为何哉不以物喜不以己悲居庙堂之高则忧其民处江湖之远则忧其君是进亦忧退亦忧然则何时而乐耶其必曰先天下之忧而忧后天下之乐而乐乎噫微斯人吾谁与归时六年九月十五日宋代范仲淹岳阳楼记"
        newp.Shuxie = "纵向书写"
        ' The margin Thickness (4, 3, 4, 3) has to stay in step with the 4 and 3 multipliers in
        ' the LTG line below, and the .横向 member read here has to match the Pfx of 横向 set above.
        Dim paperSize As Size = 打印纸.BMM("K8Z", New Thickness(4, 3, 4, 3)).横向
        ' XYN is the paper size grown by 20 units on each axis; if BMM returned 1000 by 700, XYN
        ' would be 1020 by 720.
        newp.XYN = New Size(paperSize.Width + 20, paperSize.Height + 20)
        ' Multiplying centimetres by Dpi / 2.54 turns them into device units. If 打印纸.Dpi were 96,
        ' the left value would be 4 × 37.8 − 10 ≈ 141.2 and the top value 3 × 37.8 − 10 ≈ 103.4.
        newp.LTG = New Size(4 * 打印纸.Dpi / 2.54 - 10, 3 * 打印纸.Dpi / 2.54 - 10)    '页内留白20单位
        newp.Csize = New Size(60, 50)
        newp.Ziyang = "实心字"
        newp.Fsize = 62 '抄本，描红，白影字，描红，抄红字大小一致，让易字格四线三格一致
        RaiseEvent ReAction(newp)
    End Sub
    '----------------------------------
    Private Sub muban2019101901()
        ' If any assignment in this block throws, the remaining ones are skipped and the exception
        ' is only traced. The ReAction call after End Try still fires, with newp holding a mix of
        ' new and earlier values.
        Try
            newp.Snum = 7
            newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\楷体.ttf")(0)   '20191015初次加入
            newp.Sign = New 标注()
            newp.XYN = New Size(12, 7)
            newp.Csize = New Size(46, 46)
            newp.Fsize = 38
            newp.Type = "Rows"
            newp.Ftyp = "RowCp3" '两行范字
            ' These values, and the Sli list on the next line, are plain comma-separated indices;
            ' no index appears in both lists.
            newp.Eli = "1,3,6,8,11,13,15,18,20,23" '有效行
            newp.Sli = "0,5,10,12,17,22" '无效行
            newp.Paper = "A4"
            newp.Wop = 50
            newp.Dige = "米字格"
            newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
            newp.Content = "庆历四年春滕子京谪守巴陵郡越明年政通人和百废具兴"
        Catch ex As Exception
            Trace.WriteLine(ex.ToString())
        End Try
        RaiseEvent ReAction(newp)
    End Sub
    '2019.11.17模板
    Private Sub muban2019111701()
        ' Here the Try also encloses the ReAction call. An exception raised by a subscriber is
        ' caught and traced as well, and if an assignment throws, the event is not raised at all.
        Try
            newp.Snum = 2
            ' XYN is a fixed size here rather than derived from 打印纸.BMM. Csize is not assigned in
            ' this preset, so it carries over from whatever newp already held.
            newp.XYN = New Size(724, 426)

            newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\楷体.ttf")(0)   '20191015初次加入
            newp.Sign = New 标注()

            newp.Fsize = 36
            newp.Type = "Wrap"
            newp.Ftyp = "Cp_001"
            newp.Sli = "0"
            newp.Eli = "-1"
            newp.Style = ""
            newp.Paper = "A4"
            newp.Pfx = "纵向"

            newp.Wop = 50
            ' Builds a new pure-red brush from raw RGB on each call, unlike the other presets,
            ' which take their brushes from 颜色.
            newp.Tcolor = New SolidColorBrush(System.Windows.Media.Color.FromRgb(255, 0, 0))
            newp.Content = "锄禾日当午汗滴禾下土"
            RaiseEvent ReAction(newp)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString())
        End Try
    End Sub

    Private Sub muban20190112401()  ' //2行名帖+2行字帖模板
        ' No Font and no Sli are assigned in this preset, so both keep the values left in newp by
        ' whatever ran before.
        newp.Snum = 4
        newp.Sign = New 标注()
        newp.XYN = New Size(12, 3)
        newp.Csize = New Size(55, 55)
        newp.Fsize = 40
        newp.Type = "Rows"
        newp.Ftyp = "TwoRow" '两行范字
        newp.Style = "MingZi"
        newp.Paper = "A5"
        newp.Pfx = "横向"
        newp.Eli = "0,1,2,3" '仅前两行是笔帖，其它行不生成
        newp.Wop = 50
        newp.Dige = "米字格"
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.Content = "易字帖 孙红雷 张艺兴 王迅黄渤黄磊"
        RaiseEvent ReAction(newp)
    End Sub
    Private Sub muban20190112402()  ' //1行单字+1行字帖模板
        ' Like the previous preset, this one leaves Font untouched. It also leaves Eli untouched,
        ' so the earlier Eli value still applies alongside the Sli set below.
        newp.Snum = 1
        newp.Sign = New 标注()
        newp.XYN = New Size(12, 3)
        newp.Csize = New Size(55, 55)
        newp.Fsize = 40
        newp.Type = "Rows"
        newp.Ftyp = "TwoRow" '两行范字
        newp.Style = "OneChar"
        newp.Paper = "A5"
        newp.Pfx = "横向"
        newp.Sli = "0" '仅奇数行是笔帖，偶数行不生成
        newp.Wop = 50
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.Dige = "米字格"
        newp.Content = "易字帖"
        RaiseEvent ReAction(newp)
    End Sub
    '2020.04.04模板
    Private Sub muban2020040400()
        ' Same geometry path as the K8Z preset, but on portrait A4 with 中线格. Cells stay non-square
        ' at 60 by 50.
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\楷体.ttf")(0)   '20191015初次加入
        newp.Sign = New 标注() '与选择字在同一行，字间距必须为0，对应Data.Tag
        newp.Type = "Baxing"
        newp.Style = "muban2020040400"
        newp.Paper = "A4"
        newp.Ftyp = "baxing"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Snum = 4
        newp.Psize = New Size(100, 100)
        newp.Pfx = "纵向"
        newp.Tool = "硬笔"
        newp.Shuti = "楷书"
        newp.Dige = "中线格"
        newp.Content = "诸葛孔明司马相如张王李赵"
        newp.Shuxie = "纵向书写"

        ' The Thickness left of 1 and top of 2 are mirrored by the 1 and 2 multipliers in LTG
        ' below; change them together. If Dpi were 96, LTG would come to about 27.8 by 65.6.
        Dim paperSize As Size = 打印纸.BMM("A4", New Thickness(1, 2, 1, 2)).纵向
        newp.XYN = New Size(paperSize.Width + 20, paperSize.Height + 20)
        newp.LTG = New Size(1 * 打印纸.Dpi / 2.54 - 10, 2 * 打印纸.Dpi / 2.54 - 10)    '页内留白20单位
        newp.Csize = New Size(60, 50)
        newp.Ziyang = "实心字"
        newp.Fsize = 62 '抄本，描红，白影字，描红，抄红字大小一致，让易字格四线三格一致
        RaiseEvent ReAction(newp)
    End Sub
    '2021.09.05模板
    Private Sub muban2021090500()
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\楷体.ttf")(0)   '20191015初次加入
        newp.Sign = New 标注() '与选择字在同一行，字间距必须为0，对应Data.Tag
        newp.Type = "Baxing"
        newp.Style = "muban2021090500"
        newp.Paper = "A4"
        newp.Ftyp = "baxing"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Snum = 3
        ' Fenye is reset to 0 explicitly here. Most other Baxing presets never assign it, so they
        ' inherit any value left behind, for example the 2 written by Tongyong.
        newp.Fenye = 0
        newp.Psize = New Size(100, 100)
        newp.Pfx = "纵向"
        newp.Tool = "硬笔"
        newp.Shuti = "楷书"
        newp.Dige = "回字格"
        ' 内列 and 内行 are set only here and, for 内列, in muban_kongbi02. Other presets inherit the
        ' last values written.
        newp.内列 = 12
        newp.内行 = 1
        newp.Zuju = 20
        newp.Content = "张学友 诸葛孔明 黎明 刘德华"
        newp.Shuxie = "纵向书写"

        newp.Wop = 50
        newp.Tcolor = 颜色.描红笔刷

        ' The 生字条 sub-settings are written onto whatever object newp already holds. 内容 gets a
        ' fresh three-entry list on each call, so repeated runs replace the list rather than
        ' append to it.
        newp.生字条.笔宽 = 550
        newp.生字条.笔样 = 5
        newp.生字条.背色 = 颜色.白色笔刷
        newp.生字条.签色 = 颜色.笔刷(颜色.中国.乌黑)
        newp.生字条.内容 = New List(Of 模板.单元选项) From {模板.单元选项.名称, 模板.单元选项.示例, 模板.单元选项.二维码}

        Dim paperSize As Size = 打印纸.BMM("A4", New Thickness(1, 2, 1, 2)).纵向
        newp.XYN = New Size(paperSize.Width + 20, paperSize.Height + 20)
        newp.LTG = New Size(1 * 打印纸.Dpi / 2.54 - 10, 2 * 打印纸.Dpi / 2.54 - 10)    '页内留白20单位
        newp.Csize = New Size(55, 55)
        newp.Ziyang = "实心字"
        newp.Fsize = 50 '抄本，描红，白影字，描红，抄红字大小一致，让易字格四线三格一致
        RaiseEvent ReAction(newp)
    End Sub
    '2021.03.01模板  单字田字格
    Private Sub muban2021030100()   '//自动生成一行三格临摹本
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\楷体.ttf")(0)   '20191015初次加入
        newp.Sign = New 标注()
        newp.Type = "Baxing"
        newp.Style = "muban2021030100"
        newp.Paper = "A4"
        newp.Ftyp = "baxing"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Snum = 3
        newp.Psize = New Size(100, 100)
        newp.Pfx = "纵向"
        newp.Tool = "硬笔"
        newp.Shuti = "楷书"
        ' A 田字格 preset with a three-cell practice row, going by its heading.
        newp.Dige = "田字格"
        newp.Csize = New Size(55, 55)
        newp.Content = "诸葛孔明司马相如张王李赵"

        Dim paperSize As Size = 打印纸.BMM("A4", New Thickness(1, 2, 1, 2)).纵向
        newp.XYN = New Size(paperSize.Width + 20, paperSize.Height + 20)
        newp.LTG = New Size(1 * 打印纸.Dpi / 2.54 - 10, 2 * 打印纸.Dpi / 2.54 - 10)    '页内留白20单位
        newp.Csize = New Size(60, 60)
        newp.Ziyang = "实心字"
        newp.Fsize = 50 '抄本，描红，白影字，描红，抄红字大小一致，让易字格四线三格一致
        RaiseEvent ReAction(newp)
    End Sub
    Private Sub muban2021042100()
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\楷体.ttf")(0)   '20191015初次加入
        newp.Sign = New 标注() '与选择字在同一行，字间距必须为0，对应Data.Tag
        newp.Type = "Baxing"
        newp.Style = "muban2021042100"
        newp.Paper = "A4"
        newp.Ftyp = "baxing"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Snum = 42
        newp.Psize = New Size(100, 100)
        newp.Pfx = "纵向"
        newp.Tool = "硬笔"
        newp.Shuti = "楷书"
        newp.Dige = "田字格"
        newp.Wop = 50
        newp.WaiKuang = 1
        newp.Csize = New Size(55, 55)
        ' The content keeps its leading and doubled spaces; nothing here trims it, so they reach
        ' subscribers exactly as written.
        newp.Content = "     登鹳雀楼      白日依山尽  黄河入海流  欲穷千里目  更上一层楼"

        Dim paperSize As Size = 打印纸.BMM("A4", New Thickness(1, 2, 1, 2)).纵向
        newp.XYN = New Size(paperSize.Width + 20, paperSize.Height + 20)
        newp.LTG = New Size(1 * 打印纸.Dpi / 2.54 - 10, 2 * 打印纸.Dpi / 2.54 - 10)    '页内留白20单位
        newp.Ziyang = "实心字"
        newp.Fsize = 45 '抄本，描红，白影字，描红，抄红字大小一致，让易字格四线三格一致
        RaiseEvent ReAction(newp)
    End Sub
    Private Sub muban2021042101()
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\楷体.ttf")(0)   '20191015初次加入
        newp.Sign = New 标注() '与选择字在同一行，字间距必须为0，对应Data.Tag
        newp.Type = "Baxing"
        newp.Style = "muban2021042101"
        newp.Paper = "A4"
        newp.Ftyp = "baxing"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Snum = 42
        newp.Psize = New Size(100, 100)
        newp.Pfx = "纵向"
        newp.Tool = "硬笔"
        newp.Shuti = "楷书"
        newp.Dige = "田字格"
        newp.Wop = 50
        newp.WaiKuang = 1
        ' ChaiBi is assigned explicitly in this and the later grid presets. Presets before this
        ' point leave it as newp already holds it.
        newp.ChaiBi = False
        newp.Csize = New Size(52, 52)
        newp.Content = "  早发白帝城 唐 李白  朝辞白帝彩云间千里江陵一日还两岸猿声啼不住轻舟已过万重山"

        Dim paperSize As Size = 打印纸.BMM("A4", New Thickness(1, 2, 1, 2)).纵向
        newp.XYN = New Size(paperSize.Width + 20, paperSize.Height + 20)
        newp.LTG = New Size(1 * 打印纸.Dpi / 2.54 - 10, 2 * 打印纸.Dpi / 2.54 - 10)    '页内留白20单位
        newp.Ziyang = "实心字"
        newp.Fsize = 42 '抄本，描红，白影字，描红，抄红字大小一致，让易字格四线三格一致
        RaiseEvent ReAction(newp)
    End Sub
    '--空白格练习---处理的是文本
    Private Sub muban_kongbi00()
        ' Uses the same text as muban2021042101 but with 32 for Snum, larger 60 by 60 cells and a
        ' font size of 50.
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\楷体.ttf")(0)   '20191015初次加入
        newp.Sign = New 标注() '与选择字在同一行，字间距必须为0，对应Data.Tag
        newp.Type = "Baxing"
        newp.Style = "muban_kongbi00"
        newp.Paper = "A4"
        newp.Ftyp = "baxing"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Snum = 32
        newp.Psize = New Size(100, 100)
        newp.Pfx = "纵向"
        newp.Tool = "硬笔"
        newp.Shuti = "楷书"
        newp.Dige = "田字格"
        newp.Wop = 50
        newp.WaiKuang = 1
        newp.ChaiBi = False
        newp.Csize = New Size(60, 60)
        newp.Content = "  早发白帝城 唐 李白  朝辞白帝彩云间千里江陵一日还两岸猿声啼不住轻舟已过万重山"

        Dim paperSize As Size = 打印纸.BMM("A4", New Thickness(1, 2, 1, 2)).纵向
        newp.XYN = New Size(paperSize.Width + 20, paperSize.Height + 20)
        newp.LTG = New Size(1 * 打印纸.Dpi / 2.54 - 10, 2 * 打印纸.Dpi / 2.54 - 10)    '页内留白20单位
        newp.Ziyang = "实心字"
        newp.Fsize = 50   '抄本，描红，白影字，描红，抄红字大小一致，让易字格四线三格一致
        RaiseEvent ReAction(newp)
    End Sub
    Private Sub muban_kongbi02()   '空白格
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\楷体.ttf")(0)
        newp.Sign = New 标注() '与选择字在同一行，字间距必须为0，对应Data.Tag
        newp.Type = "Baxing"
        newp.Style = "muban_kongbi04"
        newp.Paper = "A4"
        newp.Ftyp = "baxing"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.内列 = 12
        newp.Snum = 5
        ' 起点 is reset to 0 here, while the test presets set it to 18. Presets that never assign it
        ' inherit the last value.
        newp.起点 = 0
        newp.Psize = New Size(100, 100)
        newp.Pfx = "纵向"
        newp.Tool = "硬笔"
        newp.Shuti = "楷书"
        newp.Dige = "田字格"
        newp.Wop = 50
        newp.WaiKuang = 1
        newp.Csize = New Size(60, 60)
        newp.Fsize = 45

        ' ChaiBi is True only in this preset. Its content also drops the spaces that the other
        ' 早发白帝城 presets keep.
        newp.ChaiBi = True
        newp.Content = "早发白帝城唐李白朝辞白帝彩云间千里江陵一日还两岸猿声啼不住轻舟已过万重山"
        Dim paperSize As Size = 打印纸.BMM("A4", New Thickness(1, 2, 1, 2)).纵向
        newp.XYN = New Size(paperSize.Width + 20, paperSize.Height + 20)
        newp.LTG = New Size(1 * 打印纸.Dpi / 2.54 - 10, 2 * 打印纸.Dpi / 2.54 - 10)    '页内留白20单位
        newp.Ziyang = "实心字"
        RaiseEvent ReAction(newp)
    End Sub
    Private Sub muban_kongbi05()   '空白格
        ' Every value assigned here matches muban_kongbi00 except Style, so the two produce the
        ' same settings apart from that key.
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\楷体.ttf")(0)   '20191015初次加入
        newp.Sign = New 标注()
        newp.Type = "Baxing"
        newp.Style = "muban_kongbi05"
        newp.Paper = "A4"
        newp.Ftyp = "baxing"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Snum = 32
        newp.Psize = New Size(100, 100)
        newp.Pfx = "纵向"
        newp.Tool = "硬笔"
        newp.Shuti = "楷书"
        newp.Dige = "田字格"
        newp.Wop = 50
        newp.WaiKuang = 1
        newp.ChaiBi = False
        newp.Csize = New Size(60, 60)

        newp.Content = "  早发白帝城 唐 李白  朝辞白帝彩云间千里江陵一日还两岸猿声啼不住轻舟已过万重山"
        Dim paperSize As Size = 打印纸.BMM("A4", New Thickness(1, 2, 1, 2)).纵向
        newp.XYN = New Size(paperSize.Width + 20, paperSize.Height + 20)
        newp.LTG = New Size(1 * 打印纸.Dpi / 2.54 - 10, 2 * 打印纸.Dpi / 2.54 - 10)    '页内留白20单位
        newp.Ziyang = "实心字"
        newp.Fsize = 50   '抄本，描红，白影字，描红，抄红字大小一致，让易字格四线三格一致
        RaiseEvent ReAction(newp)
    End Sub
    Private Sub muban_ceshi00()   '用于测试新功能
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\楷体.ttf")(0)   '20191015初次加入
        newp.Sign = New 标注()
        newp.Type = "Baxing"
        newp.Style = "muban_ceshi00"
        newp.Paper = "A4"
        newp.Ftyp = "baxing"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Snum = 48
        ' 起点 of 18 and 5 for Zuju are set together with 48 for Snum. The content mixes single
        ' numerals with a poem that keeps its full-width punctuation.
        newp.起点 = 18
        newp.Psize = New Size(100, 100)
        newp.Pfx = "纵向"
        newp.Tool = "硬笔"
        newp.Shuti = "楷书"
        newp.Dige = "田字格"
        newp.Wop = 50
        newp.WaiKuang = 1
        newp.Csize = New Size(60, 60)
        newp.Fsize = 45  '//新增加了字体设置功能
        newp.Zuju = 5
        newp.ChaiBi = False

        newp.Content = "一二三四五六七八九十人木  静夜思 唐 李白  床前明月光，疑似地上霜。举头望明月，低头思故乡。"
        Dim paperSize As Size = 打印纸.BMM("A4", New Thickness(1, 2, 1, 2)).纵向
        newp.XYN = New Size(paperSize.Width + 20, paperSize.Height + 20)
        newp.LTG = New Size(1 * 打印纸.Dpi / 2.54 - 10, 2 * 打印纸.Dpi / 2.54 - 10)    '页内留白20单位
        newp.Ziyang = "实心字"
        RaiseEvent ReAction(newp)
    End Sub

    '用于测试InPages的新特性
    Private Sub muban_ceshi01()   '用于测试新功能
        ' Identical to muban_ceshi00 in every assigned value except Style.
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\楷体.ttf")(0)   '20191015初次加入
        newp.Sign = New 标注()
        newp.Type = "Baxing"
        newp.Style = "muban_ceshi01"
        newp.Paper = "A4"
        newp.Ftyp = "baxing"
        newp.Sli = ""
        newp.Eli = "-1"
        newp.Snum = 48
        newp.起点 = 18
        newp.Psize = New Size(100, 100)
        newp.Pfx = "纵向"
        newp.Tool = "硬笔"
        newp.Shuti = "楷书"
        newp.Dige = "田字格"
        newp.Wop = 50
        newp.WaiKuang = 1
        newp.Csize = New Size(60, 60)
        newp.Fsize = 45  '//新增加了字体设置功能
        newp.Zuju = 5
        newp.ChaiBi = False

        newp.Content = "一二三四五六七八九十人木  静夜思 唐 李白  床前明月光，疑似地上霜。举头望明月，低头思故乡。"
        Dim paperSize As Size = 打印纸.BMM("A4", New Thickness(1, 2, 1, 2)).纵向
        newp.XYN = New Size(paperSize.Width + 20, paperSize.Height + 20)
        newp.LTG = New Size(1 * 打印纸.Dpi / 2.54 - 10, 2 * 打印纸.Dpi / 2.54 - 10)    '页内留白20单位
        newp.Ziyang = "实心字"
        RaiseEvent ReAction(newp)
    End Sub
#End Region

#Region "透明笔帖模板"
    Private Sub Tongyong()   '用于测试新功能
        newp.WaiKuang = 0
        ' XYN is a fixed 10 by 10 here rather than derived from paper size, and Psize uses 42 by
        ' 29.4 instead of the 100 by 100 used by the grid presets.
        newp.XYN = New Size(10, 10)
        newp.Snum = 144
        newp.Csize = New Size(60, 90)
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\楷体.ttf")(0)   '20191015初次加入
        newp.Sign = New 标注()


        newp.Fsize = 28  '//新增加了字体设置功能

        ' This Fenye of 2 stays in newp after this preset runs. Later Baxing presets inherit it
        ' unless they assign Fenye themselves, as muban2021090500 does.
        newp.Fenye = 2 'nonThreeLine暂时仅用于分格行数自动扩大，同行字间距不行，将来会全部修改Csize,fsize字体大小
        newp.Type = "SW" '本来加这个是为了把Y=0的偏移责任推给SW,避免影响Baxing笔帖，但因最开始用此字段本来就命名不当
        newp.Ftyp = "TingXie"   '默认用作标识，透明度100%，不处理字格线粗大，不处理仿影字（粗体字+阴影--任何图片都可放在C:\Windows)，//不处理实心，处理镂空--辅助颜色+0.1-0.9透明**大小浮动'也用作批量生图图片名
        newp.Sli = "0" '有效行
        newp.Eli = "-1" '有效行

        newp.Style = "" '保留关键字，一定要列出所有控件后缀，用于整体升级数据结构
        newp.Paper = "A4"
        newp.Psize = New Size(42, 29.4)
        newp.Pfx = "纵向"
        newp.Dige = "米字格"
        newp.Wop = 50
        ' Dop is assigned only in the two overlay presets. Grid presets inherit whichever of 50 or
        ' 100 was written last.
        newp.Dop = 50
        newp.ChuanTou = True
        newp.JianJu = 0
        newp.WaiKuang = 2
        newp.Tcolor = 颜色.笔刷(颜色.中国.品红)
        ' Words are separated by single spaces and the text includes a Latin fragment. It is
        ' passed on verbatim, with no splitting done here.
        newp.Content = "衣服 脱掉 果冻 解冻 冻冰 小溪 溪水 棉花 棉衣 棉被 打探zhi 探头 探身 探亲 摇头 摇动 田野 野草 野花 野外 原野 视野 野生 躲开 躲闪 讲解 理解 解放 解开 分解 了解 一知半解 枝条解冻的小溪丁丁冬冬，那是春天的琴声  未来 未知 追赶 追问 追求 追寻 书店 店员 花店 干枯 枯草 枯黄 烧火 发烧 烧水 光荣 荣幸 荣华 白菜 青菜 菜园 住宿 徐徐上升 清风徐来 前所未有 井冈山 山冈 世界 世上 边界 轰动 轰走 轰响 竹笋 笋芽 豆芽 大喊 呼喊 喊叫 外界 喊声 欢呼 呼叫 呼吸 叫唤 呼唤 呼风唤雨 鸟语花香 春色满园 欢声笑语"
        RaiseEvent ReAction(newp)
    End Sub
    Private Sub touming()   '用于测试新功能
        newp.WaiKuang = 0
        newp.XYN = New Size(6, 13)
        newp.Snum = 156
        ' Both axes use the same 替换.毫米转像素(14) result, so the cells stay square whatever value that
        ' call returns.
        newp.Csize = New Size(替换.毫米转像素(14), 替换.毫米转像素(14))
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\楷体.ttf")(0)   '20191015初次加入
        newp.Sign = New 标注()


        newp.Fsize = 32  '//新增加了字体设置功能
        newp.Type = "Wrap"
        newp.Ftyp = "Cp_Box"  '有整名帖 'WrapTurn' WrapTurn002
        newp.Sli = "0" '有效行
        newp.Eli = "-1"

        newp.Style = "Cp_002" '保留关键字，一定要列出所有控件后缀，用于整体升级数据结构
        newp.Paper = "A4"
        newp.Psize = New Size(42, 29.4)
        newp.Pfx = "横向"
        newp.Dige = "米字格"
        ' Wop and Dop are both 100 here, against 50 in Tongyong. JianJu of −1 is also unique to
        ' this preset.
        newp.Wop = 100
        newp.Dop = 100
        newp.ChuanTou = True
        newp.JianJu = -1
        newp.Tcolor = 颜色.笔刷(颜色.中国.品红)
        newp.Content = "易字帖"
        RaiseEvent ReAction(newp)
    End Sub

#End Region
End Class
