' Handles clicks on a panel of page templates. Each handler either fills the shared newp object
' with fixed layout values and sample text and then raises ReAction with it, or passes the clicked
' button's Name to GetSty along with "RE" and Comm.Cid. The direct handlers come in two groups by
' newp.Type. "Baxing" templates are told apart by Style and give Snum as a fixed number. "Auto"
' templates put a column-by-row count in XYN and derive Snum from it. Every direct handler writes
' into the same newp but assigns only some of its properties, so a value set by an earlier click
' (Paper, XYN, Csize, KuangJu, 重复 and others) is still there when ReAction is raised, unless the
' current handler overwrites it.
Imports System.Windows

Partial Public Class InPage
    Inherits System.Windows.Controls.UserControl

    '定义一个事件

    Private Sub BP7JUE_Click(sender As Object, e As RoutedEventArgs)
        '八行临摹七绝
        '单字 定字书写
        '主要映射
        newp.Type = "Baxing"
        ' Most Baxing handlers below start with these six mapping fields and the same values.
        ' Style names the template, and Pfx is 横向 in a few. The BhDan handlers differ: they set
        ' Ftyp to an empty string and skip Pfx, Dige and Shuxie.
        newp.Style = "BP7JUE"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        'guding
        newp.XYN = New Size(600, 400)
        ' Baxing handlers put values in the hundreds into XYN, here 600 by 400. The Auto handlers
        ' put a column and row count such as 7 by 12 into the same property, so XYN carries two
        ' kinds of value depending on Type.
        newp.Snum = 72
        'gycanz
        newp.LTG = New Size(60, 100)
        newp.Fsize = 40
        'unit 自己的属性
        newp.Content = " 赠汪伦 李白乘舟将欲行忽闻岸上踏歌声桃花潭水深千尺不及汪伦送我情   李白作"

        ' This handler sets no Csize, KuangJu or Paper, so the event carries whatever an earlier
        ' template left in them.
        RaiseEvent ReAction(newp)
    End Sub
    Private Sub Bajiao84_Click(sender As Object, e As RoutedEventArgs)
        '八角古书体八行七言八句诗
        '单字 定字书写
        '主要映射
        newp.Type = "Baxing"
        newp.Style = "Bajiao84"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"
        'guding
        newp.XYN = New Size(605, 960)
        ' Snum is a literal in every Baxing handler; only the Auto handlers compute it from XYN.
        newp.Snum = 84
        'gycanz
        newp.LTG = New Size(96, 81)
        newp.Fsize = 40
        'unit 自己的属性
        newp.Content = "江城子      十年生死两茫茫不思量自难忘千里孤坟无处话凄凉纵使相逢应不识尘满面鬓如霜夜来幽梦忽还乡小轩窗正梳妆相顾无言惟有泪千行料得年年肠断处明月夜短松冈     北宋 苏轼"


        RaiseEvent ReAction(newp)

    End Sub
    ''' <summary>
    ''' ZGJ9X9 and JueMi5 share XYN 634 by 634, LTG 79 by 100 and Fsize 40. They differ only in
    ''' Style, Snum (81 against 72) and Content.
    ''' </summary>
    Private Sub ZGJ9X9_Click(sender As Object, e As RoutedEventArgs)
        '中国心蓝色
        '单字 定字书写
        '主要映射
        newp.Type = "Baxing"
        newp.Style = "ZGJ9X9"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"
        'guding
        newp.XYN = New Size(634, 634)
        newp.Snum = 81
        'gycanz
        newp.LTG = New Size(79, 100)
        newp.Fsize = 40
        'unit 自己的属性
        newp.Content = "江城子      十年生死两茫茫不思量自难忘千里孤坟无处话凄凉纵使相逢应不识尘满面鬓如霜夜来幽梦忽还乡小轩窗正梳妆相顾无言惟有泪千行料得年年肠断处明月夜短松冈     北宋 苏轼"


        RaiseEvent ReAction(newp)
    End Sub
    Private Sub JueMi5_Click(sender As Object, e As RoutedEventArgs)
        '五绝米字 定S  单字 单行 404 
        '主要映射
        newp.Type = "Baxing"
        newp.Style = "JueMi5"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"
        'guding
        newp.XYN = New Size(634, 634)
        newp.Snum = 72
        'gycanz
        newp.LTG = New Size(79, 100)
        newp.Fsize = 40
        'unit 自己的属性
        newp.Content = "竹里馆 独坐幽篁里弹琴复长啸深林人不知明月来相照  王维作"
        RaiseEvent ReAction(newp)
    End Sub
    Private Sub JueMi5M_Click(sender As Object, e As RoutedEventArgs)

    End Sub
    ''' <summary>
    ''' 十行十九 404高 黑体字汉 左右结构字
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub F10X19_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "F10X19"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.XYN = New Size(520, 970)
        newp.Snum = 190
        newp.LTG = New Size(136, 76)
        ' Among the Baxing templates, only this one, LiuB7X6, the two Kong2 templates and the
        ' BhDan group assign Csize. Any other Baxing template clicked after this one still sends
        ' 60 by 60.
        newp.Csize = New Size(60, 60)
        newp.Fsize = 40

        newp.Content = "六州歌头·项羽庙         秦亡草昧刘项起吞并鞭寰宇驱龙虎扫欃枪斩长鲸血染中原战视余耳皆鹰犬平祸乱归炎汉势奔倾兵散月明风急旌旗乱刁斗三更共虞姬相对泣听楚歌声玉帐魂惊泪盈盈     念花无主凝愁苦挥雪刃掩泉扃时不利骓不逝困阴陵叱追兵呜咽摧天地望归路忍偷生功盖世何处见遗灵江静水寒烟冷波纹细古木凋零遣行人到此追念益伤情胜负难凭              宋 李冠"

        RaiseEvent ReAction(newp)
    End Sub

    Private Sub LiuB7X6_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "LiuB7X6"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.XYN = New Size(660, 660)
        newp.Snum = 190

        newp.LTG = New Size(68, 231)
        newp.Csize = New Size(60, 60)
        newp.Fsize = 42

        newp.Content = "赠汪伦  李白乘舟将欲行忽闻岸上踏歌声桃花潭水深千尺不及汪伦送我情   李白作"


        RaiseEvent ReAction(newp)
    End Sub

    Private Sub TuoY13X10_Click(sender As Object, e As RoutedEventArgs)
        ' CType throws InvalidCastException if the sender is not an IBtn. The button's Name is the
        ' key GetSty receives. Handlers of this form assign nothing on newp and raise no ReAction
        ' themselves.
        GetSty("RE", CType(sender, IBtn).Name, Comm.Cid)
    End Sub

    ''' <summary>
    ''' 二集 十行十一 124高 宋体字标点符号 左右结构字
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Kong2_10X11_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "Kong2_10X11"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.XYN = New Size(545, 624)
        newp.Snum = 86
        newp.LTG = New Size(126, 150)
        newp.Csize = New Size(60, 60)
        newp.Fsize = 42

        newp.Content = "花褪残红青杏小燕子飞时绿水人家绕枝上柳绵吹又少天涯何处无芳草    蝶恋花            苏轼   墙里秋千墙外道墙外行人墙里佳人笑笑渐不闻声渐悄多情却被无情恼"


        RaiseEvent ReAction(newp)

    End Sub

    ''' <summary>
    ''' 二集 十四行八  纵向书写
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Kong2_8X14_Click(sender As Object, e As RoutedEventArgs)

        newp.Type = "Baxing"
        newp.Style = "Kong2_8X14"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        ' Unlike Kong2_10X11, this handler leaves XYN untouched, so the size from the previously
        ' clicked template goes out with the event.
        newp.Snum = 112
        newp.LTG = New Size(170, 170)
        newp.Csize = New Size(60, 60)
        newp.Fsize = 42

        newp.Content = "小花静院有个人人现缥缈更娉婷算不数歌朋舞伴鸣珂曲里常记偶相逢无语恨有情愁绿嫩红妆浅  蓦山溪·小花静院            宋 石孝友  别来谁念人面关山远凝睇倚危楼眼波长眉峰不展一年心事到此向谁论书雁杳梦云深寂寞江天晚"


        RaiseEvent ReAction(newp)

    End Sub

    Private Sub HuaBan6X7_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "HuaBan6X7"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.Snum = 38
        newp.LTG = New Size(66, 231)

        newp.Fsize = 42
        ' Thickness(30, 30, 0, 0) sets left 30 and top 30, with right and bottom 0. BaBian10X11
        ' and the other templates that do not assign KuangJu send this margin if clicked after
        ' this one.
        newp.KuangJu = New Thickness(30, 30, 0, 0)
        newp.Content = "赠汪伦  李白乘舟将欲行忽闻岸上踏歌声桃花潭水深千尺不及汪伦送我情  李白"


        RaiseEvent ReAction(newp)
    End Sub


    Private Sub BaBian10X11_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "BaBian10X11"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.Snum = 52
        newp.LTG = New Size(96, 271)

        newp.Fsize = 42

        newp.Content = "浣溪沙  一曲新词酒一杯去年天气旧亭台夕阳西下几时回无可奈何花落去似曾相识燕归来小园香径独徘徊   晏殊"


        RaiseEvent ReAction(newp)

    End Sub
    Private Sub Nan12_10X10_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "Nan12_10X10"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.Snum = 72
        ' Nan12_10X10 sends the same Content as BaBian10X11 and differs only in Style, Snum and
        ' LTG.
        newp.LTG = New Size(43, 208)

        newp.Fsize = 42

        newp.Content = "浣溪沙  一曲新词酒一杯去年天气旧亭台夕阳西下几时回无可奈何花落去似曾相识燕归来小园香径独徘徊   晏殊"


        RaiseEvent ReAction(newp)

    End Sub
    Private Sub Shan10X7_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Comm.Cid)
    End Sub
    ''' <summary>
    ''' 诗文 十一行十一    
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub PiLun11X11_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "PiLun11X11"
        newp.Ftyp = "baxing"
        ' This is the first template here with Pfx set to 横向 while Shuxie stays 纵向书写; the two
        ' fields are assigned independently.
        newp.Pfx = "横向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.Snum = 81
        newp.LTG = New Size(0, 118)

        newp.Fsize = 42

        newp.Content = "小花静院有个人人现缥缈更娉婷算不数歌朋舞伴鸣珂曲里常记偶相逢无语恨有情愁绿嫩红妆浅别来谁念人面关山远凝睇倚危楼眼波长眉峰不展一年心事到此向谁论书雁杳梦云深寂寞江天晚"


        RaiseEvent ReAction(newp)

    End Sub
    Private Sub Dunbi5X11_Click(sender As Object, e As RoutedEventArgs)

        GetSty("RE", CType(sender, IBtn).Name, Comm.Cid)

    End Sub
    Private Sub Fang10X6_Click(sender As Object, e As RoutedEventArgs)

        GetSty("RE", CType(sender, IBtn).Name, Comm.Cid)

    End Sub
    Private Sub A3_4_20X15_Click(sender As Object, e As RoutedEventArgs)
        ' Paper is assigned only by the A3 templates, the Auto templates and the BhDan group. A
        ' Baxing template clicked after this one, such as BP7JUE, still sends Paper "A3".
        newp.Paper = "A3"
        newp.Type = "Baxing"
        newp.Style = "A3_4_20X15"
        newp.Ftyp = "baxing"
        newp.Pfx = "横向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        ' At 307, this is the largest fixed Snum in the file.
        newp.Snum = 307
        newp.LTG = New Size(25, 25)

        newp.Fsize = 42

        ' The & joins a seasonal heading and the main text into one string before it is stored.
        ' A3_12X17 and MeiLan send this same combined string.
        newp.Content = "春 夏 秋 冬   " &
                       "六州歌头·项羽庙         秦亡草昧刘项起吞并鞭寰宇驱龙虎扫欃枪斩长鲸血染中原战视余耳皆鹰犬平祸乱归炎汉势奔倾兵散月明风急旌旗乱刁斗三更共虞姬相对泣听楚歌声玉帐魂惊泪盈盈     念花无主凝愁苦挥雪刃掩泉扃时不利骓不逝困阴陵叱追兵呜咽摧天地望归路忍偷生功盖世何处见遗灵江静水寒烟冷波纹细古木凋零遣行人到此追念益伤情胜负难凭              宋 李冠"


        RaiseEvent ReAction(newp)
    End Sub


    Private Sub Shuang0_4X12_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "Shuang0_4X12"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.Snum = 48
        newp.LTG = New Size(350, 100)

        newp.Fsize = 42

        newp.Content = "浣溪沙  一曲新词酒一杯去年天气旧亭台夕阳西下几时回无可奈何花落去似曾相识燕归来小园香径独徘徊   晏殊"

        RaiseEvent ReAction(newp)
    End Sub
    '单行 五行五 横向书写 隶书 模板 黑体字楷 左右结构字
    Private Sub Shuang_5X12_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Comm.Cid)
    End Sub

    Private Sub Lv5_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Comm.Cid)
    End Sub
    Private Sub Zajiao9X12_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Comm.Cid)
    End Sub

    Private Sub Fxian7X10_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Comm.Cid)
    End Sub

    Private Sub F10X10_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "F10X10"
        newp.Ftyp = "baxing"
        newp.Pfx = "横向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.Snum = 100
        newp.LTG = New Size(70, 70)


        newp.Fsize = 42
        ' Thickness(8, 18, 0, 0) is read as left, top, right, bottom, so only the left and top
        ' margins are non-zero.
        newp.KuangJu = New Thickness(8, 18, 0, 0)
        newp.Content = "小花静院有个人人现缥缈更娉婷算不数歌朋舞伴鸣珂曲里常记偶相逢无语恨有情愁绿嫩红妆浅别来谁念人面关山远凝睇倚危楼眼波长眉峰不展一年心事到此向谁论书雁杳梦云深寂寞江天晚"


        RaiseEvent ReAction(newp)

    End Sub

    Private Sub Wen3X10_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Comm.Cid)

    End Sub

    Private Sub Dun5X10_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Comm.Cid)

    End Sub

    Private Sub A3_12X17_Click(sender As Object, e As RoutedEventArgs)
        newp.Paper = "A3"
        newp.Type = "Baxing"
        newp.Style = "A3_12X17"
        newp.Ftyp = "baxing"
        newp.Pfx = "横向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.Snum = 204
        ' Compared with A3_4_20X15, this template keeps the same Paper, Pfx and Content but uses
        ' Snum 204 instead of 307 and an LTG of 180 by 60 instead of 25 by 25.
        newp.LTG = New Size(180, 60)

        newp.Fsize = 42

        newp.Content = "春 夏 秋 冬   " &
               "六州歌头·项羽庙         秦亡草昧刘项起吞并鞭寰宇驱龙虎扫欃枪斩长鲸血染中原战视余耳皆鹰犬平祸乱归炎汉势奔倾兵散月明风急旌旗乱刁斗三更共虞姬相对泣听楚歌声玉帐魂惊泪盈盈     念花无主凝愁苦挥雪刃掩泉扃时不利骓不逝困阴陵叱追兵呜咽摧天地望归路忍偷生功盖世何处见遗灵江静水寒烟冷波纹细古木凋零遣行人到此追念益伤情胜负难凭              宋 李冠"


        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' 卿三行八七绝书写
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Jueju5B_Click(sender As Object, e As RoutedEventArgs)
        '绝句隶书 小楷 单字 定字书写
        '主要映射
        newp.Type = "Baxing"
        newp.Style = "Jueju5B"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"
        'guding
        newp.Snum = 23
        'gycanz
        newp.LTG = New Size(171, 325)
        newp.Fsize = 42
        'unit 自己的属性
        newp.KuangJu = New Thickness(0, 60, 0, 0)
        newp.Content = "红豆生南国春来发几枝相思 愿君多采撷此物最相思"


        RaiseEvent ReAction(newp)
    End Sub
    Private Sub ShuangLian3X14x2_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Comm.Cid)
    End Sub
    ''' <summary>
    ''' 篆古书 十行十 黑体字楷 上下结构字
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ZhuanWen_Click(sender As Object, e As RoutedEventArgs)

        ' Pfx and Fsize are assigned in this template and in the three below it (Fang8X14,
        ' Chan8X8, Fang8X12), with the values a new page has. Neither keeps the value the last
        ' template left on newp.
        newp.Type = "Baxing"
        newp.Style = "ZhuanWen"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        ' Of the four templates sharing Snum 10, LTG 36 by 81 and Fsize 50, only Style, Content
        ' and XYN vary. XYN is 400 by 700 here and in Fang8X14, 480 by 480 in Chan8X8, and 720 by
        ' 960 in Fang8X12.
        newp.XYN = New Size(400, 700)
        newp.Snum = 10
        newp.LTG = New Size(36, 81)
        newp.Fsize = 50
        newp.Content = "黄河远上白云间一片孤城万仞山羌笛何须怨杨柳春风不度玉门关凉州词其一  单于北望拂云堆杀马登坛祭几回汉家天子今神武不肯和亲归去来凉州词其二"

        RaiseEvent ReAction(newp)

    End Sub

    ''' <summary>
    ''' 方八行十四 上下结构字
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Fang8X14_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "Fang8X14"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.XYN = New Size(400, 700)
        newp.Snum = 10
        newp.LTG = New Size(36, 81)
        newp.Fsize = 50
        newp.Content = "锄禾日当午汗滴禾下土谁知盘中餐粒粒皆辛苦"

        RaiseEvent ReAction(newp)

    End Sub

    Private Sub Chan8X8_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "Chan8X8"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.XYN = New Size(480, 480)
        newp.Snum = 10
        newp.LTG = New Size(36, 81)
        newp.Fsize = 50
        newp.Content = "锄禾日当午汗滴禾下土谁知盘中餐粒粒皆辛苦"

        RaiseEvent ReAction(newp)

    End Sub

    Private Sub Fang8X12_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "Fang8X12"
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.XYN = New Size(720, 960)
        newp.Snum = 10
        newp.LTG = New Size(36, 81)
        newp.Fsize = 50
        newp.Content = "锄禾日当午汗滴禾下土谁知盘中餐粒粒皆辛苦"

        RaiseEvent ReAction(newp)

    End Sub
    ''' <summary>
    ''' 梅竹 四行十一 模板 黑体字标点符号 单字 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MeiLan_Click(sender As Object, e As RoutedEventArgs)
        ' GetSty is called first with this button's name, and the handler then also fills newp and
        ' raises ReAction. Both paths run on each click, in that order, so whatever GetSty does
        ' happens before newp is changed here.
        GetSty("RE", CType(sender, IBtn).Name, Comm.Cid)
        newp.Paper = "A3"
        newp.Type = "Baxing"
        newp.Style = "MeiLan"
        newp.Ftyp = "baxing"
        newp.Pfx = "横向"
        newp.Dige = "方格"
        newp.Shuxie = "纵向书写"

        newp.Snum = 84
        newp.LTG = New Size(72, 38)

        newp.KuangJu = New Thickness(0, 30, 0, 0)
        newp.Fsize = 42

        newp.Content = "春 夏 秋 冬   " &
               "六州歌头·项羽庙         秦亡草昧刘项起吞并鞭寰宇驱龙虎扫欃枪斩长鲸血染中原战视余耳皆鹰犬平祸乱归炎汉势奔倾兵散月明风急旌旗乱刁斗三更共虞姬相对泣听楚歌声玉帐魂惊泪盈盈     念花无主凝愁苦挥雪刃掩泉扃时不利骓不逝困阴陵叱追兵呜咽摧天地望归路忍偷生功盖世何处见遗灵江静水寒烟冷波纹细古木凋零遣行人到此追念益伤情胜负难凭              宋 李冠"


        RaiseEvent ReAction(newp)


    End Sub
    Private Sub A3_18X12_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Comm.Cid)
    End Sub
    Private Sub A4_1_4X4X5_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Comm.Cid)

    End Sub

    Private Sub A_A4XR_Click(sender As Object, e As RoutedEventArgs)
        ' Auto templates set Tool, Shuti, Eli, Sli and Ziyang. No non-BhDan Baxing handler assigns
        ' these, so they stay on newp after switching back to a Baxing template.
        newp.Type = "Auto"
        newp.Paper = "A4"
        newp.Ftyp = ""
        newp.Pfx = "纵向"
        newp.Tool = "软笔"
        newp.Shuti = "楷书"
        newp.Dige = "横格"
        newp.Shuxie = "纵向书写"
        newp.XYN = New Size(7, 12)
        ' Snum is derived from the grid: 7 columns by 12 rows gives 84 cells. The product is
        ' computed from the Double Width and Height of Size.
        newp.Snum = newp.XYN.Width * newp.XYN.Height
        newp.LTG = New Size(0, 0)
        newp.Csize = New Size(90, 80)
        newp.Eli = "-1"
        newp.Sli = ""
        newp.Ziyang = "实体字"
        ' New Thickness(10) applies 10 to all four sides.
        newp.KuangJu = New Thickness(10)
        newp.Content = "锄禾日当午汗滴禾下土谁知盘中餐粒粒皆辛苦"
        newp.Fsize = 70
        ' Unlike the other three Auto handlers, this one does not set 重复, so the event carries the
        ' mode left by the last template that set it.
        RaiseEvent ReAction(newp)

    End Sub


    Private Sub A_A4MM_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Auto"
        newp.Paper = "A4"
        newp.Ftyp = ""
        newp.Pfx = "纵向"
        newp.Tool = "硬笔"
        newp.Shuti = "楷书"
        newp.Dige = "线格"
        newp.Shuxie = "纵向书写"
        newp.XYN = New Size(3, 4)
        ' 3 columns by 4 rows gives Snum 12.
        newp.Snum = newp.XYN.Width * newp.XYN.Height
        newp.LTG = New Size(0, 0)
        newp.Csize = New Size(240, 240)
        newp.重复 = RalnoLio.模板.重复类型.一行多栏
        ' Dige is assigned twice in this handler; 米字格 replaces the earlier 线格 and is what the
        ' event carries.
        newp.Dige = "米字格"
        newp.Eli = "-1"
        newp.Sli = ""
        newp.KuangJu = New Thickness(8)
        newp.Fsize = 200
        newp.Ziyang = "实体字"
        newp.Content = "锄禾日当午汗滴禾下土谁知盘中餐粒粒皆辛苦"
        RaiseEvent ReAction(newp)

    End Sub

    Private Sub A_A4FS_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Auto"
        newp.Paper = "A4"
        ' This template and A_A3MT set Ftyp to "baxing", while A_A4XR and A_A4MM set it to an
        ' empty string.
        newp.Ftyp = "baxing"
        newp.Pfx = "纵向"
        newp.Tool = "硬笔"
        newp.Shuti = "楷书"
        newp.Shuxie = "纵向书写"
        newp.XYN = New Size(11, 16)
        ' 11 columns by 16 rows gives Snum 176.
        newp.Snum = newp.XYN.Width * newp.XYN.Height
        newp.LTG = New Size(0, 0)
        newp.Csize = New Size(60, 60)
        newp.重复 = RalnoLio.模板.重复类型.一行多栏
        newp.Dige = "方格"
        newp.Eli = "-1"
        newp.Sli = ""
        newp.KuangJu = New Thickness(8)
        newp.Fsize = 50
        newp.Ziyang = "实体字"
        newp.Content = "锄禾日当午汗滴禾下土谁知盘中餐粒粒皆辛苦"
        RaiseEvent ReAction(newp)

    End Sub

    Private Sub A_A3MT_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Auto"
        newp.Paper = "A3"
        newp.Ftyp = "baxing"
        newp.Pfx = "横向"
        newp.Tool = "硬笔"
        newp.Shuti = "楷书"
        newp.Shuxie = "纵向书写"
        newp.XYN = New Size(4, 6)
        ' 4 columns by 6 rows gives Snum 24. This is the only Auto template with Paper A3 and Pfx
        ' 横向.
        newp.Snum = newp.XYN.Width * newp.XYN.Height
        newp.LTG = New Size(0, 0)
        newp.Csize = New Size(240, 240)
        newp.重复 = RalnoLio.模板.重复类型.一行多栏
        newp.Dige = "方格"
        newp.Eli = "-1"
        newp.Sli = ""
        newp.KuangJu = New Thickness(8)
        newp.Fsize = 200
        newp.Ziyang = "实体字"
        newp.Content = "锄禾日当午汗滴禾下土谁知盘中餐粒粒皆辛苦"
        RaiseEvent ReAction(newp)
    End Sub

    Private Sub DanziMiao_Click(sender As Object, e As RoutedEventArgs)
        GetSty("RE", CType(sender, IBtn).Name, Comm.Cid)
    End Sub

    ''' <summary>
    ''' 单字描红 方格字帖435 35字 40页
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BhDanShiMore_Click(sender As Object, e As RoutedEventArgs)

        ' The four BhDan handlers send the same Style, sizes, Snum 1 and sample text. They differ
        ' only in Ziyang (实体字 or 空心字), 重复 (全页不重复 or 单页不重复) and Tcolor. The solid variants use 描红笔刷
        ' and the hollow ones 黑色笔刷.
        newp.Type = "Baxing"
        newp.Style = "BhDan"
        newp.Paper = "A4"
        newp.Ftyp = ""
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Ziyang = "实体字"
        newp.XYN = New Size(720, 960)
        newp.Csize = New Size(60, 60)
        newp.Snum = 1
        newp.LTG = New Size(51, 81)
        newp.Content = "易字帖"
        newp.Fsize = 42
        newp.重复 = RalnoLio.模板.重复类型.全页不重复
        ' Wop, Dop and Gop are assigned only in the BhDan group; other templates leave them as
        ' they are.
        newp.Wop = 50
        newp.Dop = 80
        newp.Gop = 80
        ' Tcolor is also assigned only in the BhDan group, so it keeps its value while other
        ' templates are clicked.
        newp.Tcolor = CyvoTo.颜色.描红笔刷

        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Same values as BhDanShiMore except Ziyang 空心字 and Tcolor 黑色笔刷.
    ''' </summary>
    Private Sub BhDanKongMore_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "BhDan"
        newp.Paper = "A4"
        newp.Ftyp = ""
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Ziyang = "空心字"
        newp.XYN = New Size(720, 960)
        newp.Csize = New Size(60, 60)
        newp.Snum = 1
        newp.LTG = New Size(51, 81)
        newp.Content = "易字帖"
        newp.Fsize = 42
        newp.重复 = RalnoLio.模板.重复类型.全页不重复
        newp.Wop = 50
        newp.Dop = 80
        newp.Gop = 80
        newp.Tcolor = CyvoTo.颜色.黑色笔刷

        RaiseEvent ReAction(newp)

    End Sub

    ''' <summary>
    ''' Same values as BhDanShiMore except 重复, which is 单页不重复.
    ''' </summary>
    Private Sub BhDanShiOne_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "BhDan"
        newp.Paper = "A4"
        newp.Ftyp = ""
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Ziyang = "实体字"
        newp.XYN = New Size(720, 960)
        newp.Csize = New Size(60, 60)
        newp.Snum = 1
        newp.LTG = New Size(51, 81)
        newp.Content = "易字帖"
        newp.Fsize = 42
        newp.重复 = RalnoLio.模板.重复类型.单页不重复
        newp.Wop = 50
        newp.Dop = 80
        newp.Gop = 80
        newp.Tcolor = CyvoTo.颜色.描红笔刷

        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Combines the hollow glyphs and black brush of BhDanKongMore with the 单页不重复 mode of
    ''' BhDanShiOne.
    ''' </summary>
    Private Sub BhDanKongOne_Click(sender As Object, e As RoutedEventArgs)
        newp.Type = "Baxing"
        newp.Style = "BhDan"
        newp.Paper = "A4"
        newp.Ftyp = ""
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Ziyang = "空心字"
        newp.XYN = New Size(720, 960)
        newp.Csize = New Size(60, 60)
        newp.Snum = 1
        newp.LTG = New Size(51, 81)
        newp.Content = "易字帖"
        newp.Fsize = 42
        newp.重复 = RalnoLio.模板.重复类型.单页不重复
        newp.Wop = 50
        newp.Dop = 80
        newp.Gop = 80
        newp.Tcolor = CyvoTo.颜色.黑色笔刷

        RaiseEvent ReAction(newp)
    End Sub

End Class
