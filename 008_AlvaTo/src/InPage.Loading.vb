' Builds practice-sheet page settings for the InPage control and passes them to listeners. Each
' preset method assigns a fixed set of properties on the shared newp page object, then raises
' ReAction(newp). Properties a preset does not assign keep whatever newp already held. Template
' files go through 加载模板 and 打开模板, which recover text from a JPG comment, a TXT file or PNG data.
' That text either names a preset (strings beginning with "muban") or is a JSON page that replaces
' newp and is announced through ReTemplate. Module files are read from PNG data into a 模件 or a
' plain string.
Imports System.IO
Imports System.Printing
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes
Imports CyvoTo
Imports MoluControls
Imports Newtonsoft.Json
Imports System.Windows.Markup
Partial Public Class InPage
    Inherits UserControl

    '加载自制写字规范
    Private Sub GenXie()
        ' Builds a two-level context menu. Entries with 层级 0 and an empty 父名 are top-level groups,
        ' and each 层级 1 entry names its group in 父名, which must match that group's 名称 exactly. 点击
        ' is False on the group headers 字样选择 and 底格选择, and True on every leaf and on the
        ' stand-alone top entry 单元矫正.
        Dim 菜单 As New RalnoLio.右键
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "字样选择", .图标 = "F031", .层级 = 0, .父名 = "", .点击 = False})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "示例字", .图标 = "F23E", .层级 = 1, .父名 = "字样选择", .点击 = True})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "描红字", .图标 = "F044", .层级 = 1, .父名 = "字样选择", .点击 = True})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "空心字", .图标 = "F12D", .层级 = 1, .父名 = "字样选择", .点击 = True})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "散点字", .图标 = "F0D0", .层级 = 1, .父名 = "字样选择", .点击 = True})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "区块字", .图标 = "F248", .层级 = 1, .父名 = "字样选择", .点击 = True})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "空白区", .图标 = "F12D", .层级 = 1, .父名 = "字样选择", .点击 = True})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "默认值", .图标 = "F1AB", .层级 = 1, .父名 = "字样选择", .点击 = True})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "底格选择", .图标 = "F196", .层级 = 0, .父名 = "", .点击 = False})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "回字格", .图标 = "F196", .层级 = 1, .父名 = "底格选择", .点击 = True})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "米字格", .图标 = "F196", .层级 = 1, .父名 = "底格选择", .点击 = True})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "田字格", .图标 = "F196", .层级 = 1, .父名 = "底格选择", .点击 = True})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "方格", .图标 = "F0D0", .层级 = 1, .父名 = "底格选择", .点击 = True})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "更多底格", .图标 = "F16C", .层级 = 1, .父名 = "底格选择", .点击 = True})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "载入底格", .图标 = "F090", .层级 = 1, .父名 = "底格选择", .点击 = True})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "自制底格", .图标 = "F0C3", .层级 = 1, .父名 = "底格选择", .点击 = True})
        菜单.列表.Add(New RalnoLio.右键.按钮 With {.名称 = "单元矫正", .图标 = "F247", .层级 = 0, .父名 = "", .点击 = True})
        newp.WaiKuang = 0
        newp.XYN = New Size(12, 4)
        newp.Snum = 162
        ' The cell size is given as 15 mm per side and converted to pixels, unlike the presets
        ' that use a fixed 60 pixels.
        newp.Csize = New Size(替换.毫米转像素(15), 替换.毫米转像素(15))
        ' Loads the bundled 楷体.ttf from the Fonts folder beside the executable and takes the first
        ' family in it; the same lookup recurs in most presets below.
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory + "Fonts\楷体.ttf")(0)
        newp.Sign = New RalnoLio.标注()
        newp.Fsize = CInt(替换.毫米转像素(10))
        newp.Type = "Wrap"
        newp.Ftyp = "Li_Pbox"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Style = "GenXie"
        newp.Paper = "A4"
        newp.Psize = New Size(42, 29.4)
        newp.Pfx = "纵向"
        newp.Dige = "米字格"
        newp.Wop = 50
        newp.Dop = 50
        newp.ChuanTou = True
        newp.JianJu = 10
        newp.WaiKuang = 2
        newp.内行 = 4
        newp.Tcolor = 颜色.笔刷(颜色.中国.品红)
        newp.Content = "离离原上草一岁一枯荣野火烧不尽春风吹又生远芳侵古道晴翠接荒城又送王孙去萋萋满别情"
        ' The menu travels on the page, so whoever handles ReAction receives it together with the
        ' rest of the settings.
        newp.菜单 = 菜单
        RaiseEvent ReAction(newp)
    End Sub
    Private Sub CaiZI()
        newp.XYN = New Size(10, 15)
        ' The cell count follows the grid: 10 × 15 gives Snum = 150.
        newp.Snum = CInt(newp.XYN.Width * newp.XYN.Height)
        newp.Csize = New Size(60, 60)
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory + "Fonts\楷体.ttf")(0)
        newp.Sign = New RalnoLio.标注()
        newp.Fsize = CInt(替换.毫米转像素(10))
        newp.Type = "Wrap"
        newp.Ftyp = "Li_Pbox"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Style = "CaiZI"
        newp.Paper = "A4"
        newp.Psize = New Size(42, 29.4)
        newp.Pfx = "纵向"
        newp.Dige = "米字格"
        newp.Wop = 100
        newp.Dop = 100
        newp.ChuanTou = True
        newp.JianJu = 10
        newp.WaiKuang = 0
        newp.Tcolor = 颜色.笔刷(颜色.中国.品红)
        newp.Content = "人之初性本善性相近习相远苟不教性乃迁教之道贵以专昔孟母择邻处子不学断机"
        newp.ChaiBi = False
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Row-based preset with grey text, the ChaiBi and TeShuGe flags on, a Cli word length of 2,
    ''' and a visible vector area.
    ''' </summary>
    Private Sub Rows()
        newp.权限 = 5
        newp.Snum = 2
        newp.Sign = New RalnoLio.标注()
        newp.XYN = New Size(11, 2)
        newp.Csize = New Size(替换.毫米转像素(15), 替换.毫米转像素(15))
        newp.Fsize = 40
        newp.Type = "Rows"
        newp.Ftyp = "LI_UL"
        newp.Style = "LI_UL"
        newp.Paper = "A4"
        newp.Psize = New Size(21, 28.5)
        newp.Pfx = "纵向"
        newp.Sli = "0"
        newp.Eli = "1,3,5,8"
        newp.Wop = 50
        newp.Tcolor = 颜色.笔刷(颜色.中国.灰色)
        newp.Dige = "米字格"
        newp.Content = "天地玄黄宇宙洪荒日月盈昃辰宿列张寒来暑往秋收冬藏闰余成岁律吕调阳云腾致雨露结为霜金生丽水玉出昆冈剑号巨阙珠称夜光果珍李柰菜重芥姜海咸河淡鳞潜羽翔"
        newp.ChuanTou = True
        newp.ChaiBi = True
        newp.TeShuGe = True
        newp.Cli.词数 = 0
        newp.Cli.词长 = 2
        newp.WaiKuang = 0
        newp.Zuju = 20
        newp.内行 = 6
        ' The vector area's origin (16.39, 23.48) and size (186.31 × 254.79) are given in
        ' millimetres and converted to pixels, with 标记 set to 1.
        newp.矢量区 = New RalnoLio.矢量图区 With {.区域 = New Rect(替换.毫米转像素(16.39), 替换.毫米转像素(23.48), 替换.毫米转像素(186.31), 替换.毫米转像素(254.79)), .可见 = Visibility.Visible, .标记 = 1}
        newp.定制者 = "陈小明"
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Wrap-layout preset on the Cp_007 layout with a 3 × 10 grid, an ARC of (1, 0) and ten cells.
    ''' </summary>
    Private Sub Wrap()
        newp.Snum = 10
        newp.权限 = 5
        newp.XYN = New Size(3, 10)
        newp.ARC = New Size(1, 0)
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory + "Fonts\楷体.ttf")(0)
        newp.Sign = New RalnoLio.标注()
        newp.Csize = New Size(60, 60)
        newp.Fsize = 36
        newp.Type = "Wrap"
        newp.Ftyp = "Cp_007"
        newp.Style = "Cp_007"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Sli = "0"
        newp.Wop = 10
        newp.Zuju = 30
        ' The strip's cell options are listed as 原字 followed by 例字.
        newp.生字条.内容 = New List(Of RalnoLio.模板.单元选项) From {
            RalnoLio.模板.单元选项.原字,
            RalnoLio.模板.单元选项.例字
        }
        newp.Content = "白日依山尽黄河入海流欲穷千里目更上一层楼"
        newp.定制者 = "江南 某市 示例书友"
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Rows preset for the TiaoZi style. Besides the grid, it configures the 生字条 strip: brush-form
    ''' strokes with 笔宽 550, a white background, a black label colour, and cells listing 例字, 笔顺 and
    ''' 拼音.
    ''' </summary>
    Private Sub Muban_2020051800()
        newp.Snum = 6
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory + "Fonts\楷体.ttf")(0)
        newp.Fsize = 40
        newp.Content = "米来永求朱农承果柬秉隶"
        newp.Sign = New RalnoLio.标注()
        newp.Csize = New Size(60, 60)
        newp.Type = "Rows"
        newp.Ftyp = "RowCp"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Paper = "A4"
        newp.Pfx = "纵向"
        newp.Style = "TiaoZi"
        newp.生字条.笔宽 = 550
        newp.生字条.笔样 = RalnoLio.模板.笔画形态.毛笔
        newp.生字条.背色 = 颜色.白色笔刷
        newp.生字条.签色 = 颜色.笔刷(颜色.中国.乌黑)
        newp.生字条.内容 = New List(Of RalnoLio.模板.单元选项) From {
            RalnoLio.模板.单元选项.例字,
            RalnoLio.模板.单元选项.笔顺,
            RalnoLio.模板.单元选项.拼音
        }
        newp.Dige = "DL_YuanX_Ge"
        newp.Zuju = 5
        newp.Wop = 50
        newp.Dop = 100
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.XYN = New Size(11, 6)
        newp.Ziyang = "实心字"
        newp.WaiKuang = 0
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Baxing preset whose XYN comes from the portrait value of the A4 paper description rather
    ''' than a literal column and row count.
    ''' </summary>
    Private Sub Muban_M21052900()
        newp.Type = "Baxing"
        newp.Style = "M21060500"
        newp.Ftyp = "baxing"
        newp.Sli = "0"
        newp.Eli = "1"
        newp.Dige = "方格"
        newp.Csize = New Size(60, 60)
        newp.XYN = 打印纸.A4().纵向
        newp.Wop = 50
        newp.Snum = 24
        newp.Content = "锄禾日当午汗滴禾下土谁知盘中餐粒粒皆辛苦"
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Baxing preset with a single cell and XYN set to (742, 1000), far larger than the grid counts
    ''' used by the Rows and Wrap presets.
    ''' </summary>
    Private Sub Muban_20070700()
        newp.Type = "Baxing"
        newp.Style = "M20070700"
        newp.Ftyp = "baxing"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Csize = New Size(60, 60)
        newp.XYN = New Size(742, 1000)
        newp.Wop = 50
        newp.Snum = 1
        newp.Content = "锄禾日当午汗滴禾下土谁知盘中餐粒粒皆辛苦"
        RaiseEvent ReAction(newp)
    End Sub

    ''' <summary>
    ''' Same Baxing shape as Muban_20070700, but with the 千字文 style, 58-pixel cells, XYN (720, 960),
    ''' 12 cells and WaiKuang 1.
    ''' </summary>
    Private Sub Fix()
        newp.Type = "Baxing"
        newp.Style = "千字文"
        newp.Ftyp = "baxing"
        newp.Sli = "0"
        newp.Eli = "-1"
        newp.Csize = New Size(58, 58)
        newp.XYN = New Size(720, 960)
        newp.Wop = 50
        newp.Snum = 12
        newp.WaiKuang = 1
        newp.Content = "天地玄黄宇宙洪荒日月盈昃辰宿列张寒来暑往秋收冬藏闰余成岁律吕调阳云腾致雨露结为霜金生丽水玉出昆冈剑号巨阙珠称夜光果珍李柰菜重芥姜海咸河淡鳞潜羽翔"
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Rows preset on the CP_012 layout with an empty Style string, a 12 × 3 grid, solid characters
    ''' and Eli "1,4".
    ''' </summary>
    Private Sub muban2021052300()
        newp.Snum = 3
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory + "Fonts\楷体.ttf")(0)
        newp.Fsize = 40
        newp.Content = "说什了车北雨从好得边空弟语上只南着女衣那发没当"
        newp.Sign = New RalnoLio.标注()
        newp.Csize = New Size(60, 60)
        newp.Type = "Rows"
        newp.Ftyp = "CP_012"
        newp.内行 = 2
        newp.Pfx = "纵向"
        newp.Style = ""
        newp.Sli = "0"
        newp.Eli = "1,4"
        newp.Dige = "米字格"
        newp.Wop = 50
        newp.Dop = 100
        newp.WaiKuang = 0
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.XYN = New Size(12, 3)
        newp.Ziyang = "实心字"
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Differs from muban2021052300 in several ways: the CP_017 layout, 14.5 mm cells converted to
    ''' pixels, spacing 5, border 1 with a 6-pixel KuangJu on every side, a 10 × 6 grid and 6 cells.
    ''' 打开模板 also uses it as the fallback for any unrecognised string beginning with "muban".
    ''' </summary>
    Private Sub muban2021122400()
        newp.Snum = 6
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory + "Fonts\楷体.ttf")(0)
        newp.Fsize = 40
        newp.Content = "说什了车北雨从好得边空弟语上只南着女衣那发没当"
        newp.Sign = New RalnoLio.标注()
        newp.Csize = New Size(替换.毫米转像素(14.5), 替换.毫米转像素(14.5))
        newp.Type = "Rows"
        newp.Ftyp = "CP_017"
        newp.内行 = 2
        newp.JianJu = 5
        newp.Pfx = "纵向"
        newp.Style = ""
        newp.Sli = "0"
        newp.Eli = "1,4"
        newp.Dige = "米字格"
        newp.Wop = 50
        newp.Dop = 100
        newp.WaiKuang = 1
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.KuangJu = New Thickness(6)
        newp.XYN = New Size(10, 6)
        newp.Ziyang = "实心字"
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Button handler that produces a blank Div page. Content is a single space rather than an
    ''' empty string, with one cell and the grid and colours of muban2021052300.
    ''' </summary>
    Private Sub IButton_Click_1(sender As Object, e As RoutedEventArgs)
        newp.Snum = 1
        newp.Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory + "Fonts\楷体.ttf")(0)
        newp.Fsize = 40
        newp.Content = " "
        newp.Sign = New RalnoLio.标注()
        newp.Csize = New Size(60, 60)
        newp.Type = "Div"
        newp.Ftyp = ""
        newp.内行 = 2
        newp.Pfx = "纵向"
        newp.Style = "Div"
        newp.Sli = "0"
        newp.Eli = "1,4"
        newp.Dige = "米字格"
        newp.Wop = 50
        newp.Dop = 100
        newp.WaiKuang = 0
        newp.Tcolor = 颜色.笔刷(颜色.中国.丹)
        newp.XYN = New Size(12, 3)
        newp.Ziyang = "实心字"
        RaiseEvent ReAction(newp)
    End Sub
    ''' <summary>
    ''' Lets the user pick a saved .ezt or .xzt file from the given folder under the application
    ''' directory and reads it through 文件.读取. Any exception from the dialog or the read is caught
    ''' with no message shown.
    ''' </summary>
    Public Sub 打开字帖(Optional 文件夹 As String = "保存字帖")
        Dim P As String = ""
        Try
            P = New Ford().GetAs(AppDomain.CurrentDomain.BaseDirectory + 文件夹, "字帖文件 (*.ezt;*.xzt)|*.ezt;*.xzt")
            文件.读取(P)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub 加载模板(Optional 文件夹 As String = "模板")
        Try
            Dim P As String = ""
            ' Admin users get one combined filter that also admits .txt templates; other users may
            ' choose only .jpg or .png, through two separate filters.
            P = New Ford().GetAs(AppDomain.CurrentDomain.BaseDirectory + 文件夹, IIf(Admin, "模板 (*.txt;*.jpg;*.png)|*.txt;*.jpg;*.png", "模板 (*.jpg)|*.jpg|模板文件 (*.png)|*.png"))
            ' An empty path skips loading, so nothing changes when the dialog returns no file.
            If P <> "" Then 打开模板(P)
        Catch ex As Exception
            MsgBox("该模板文件无效或已经失效，请重新选择")
            Tlog.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a template file into page settings. The extension decides how the text is recovered,
    ''' and the text then selects either a preset method or a JSON page.
    ''' </summary>
    Public Sub 打开模板(Path As String)
        Dim str As String
        Dim s = 文件.后缀(Path)
        Dim bh = 文件.名称(Path)
        ' Any extension other than these three returns before str is read, so str is always
        ' assigned when the checks below run.
        Select Case s
            Case 文件.后缀类型.JPG
                ' JPG templates carry their text in the image's EXIF comment, which MyDes decrypts
                ' with argument 0.
                Dim s1 = EXIF.Img.extractComment(Path)
                str = New MyDes().decrypt(s1, 0)
            Case 文件.后缀类型.TXT
                str = 文件.读取(Path)
                ' Line breaks are removed so that a trailing newline cannot defeat the prefix
                ' check and the exact Select Case match below.
                str = 替换.删除回车(str)
            Case 文件.后缀类型.PNG
                ' PNG templates hold text read from the PNG data and then extracted by 数据.密文.提取.
                str = 数据.密文.提取(EXIF.Img.读PNG(Path))
            Case Else : Return
        End Select
        ' For example, "muban2019090700" matches its own case and runs that preset. "muban123" has
        ' the prefix but no case, so it falls to muban2021122400. Text starting with {" takes the
        ' JSON branch, and anything else is rejected with a warning.
        If Left(str, 5) = "muban" Then
            Select Case str
                Case "muban20190090200" : muban20190090200() : Return
                Case "muban20190090201" : muban20190090201() : Return
                Case "muban2019090700" : muban2019090700() : Return
                Case "muban2019090701" : muban2019090701() : Return
                Case "muban2019091300" : muban2019091300() : Return
                Case "muban2019091700" : muban2019091700() : Return
                Case "muban2019091701" : muban2019091701() : Return
                Case "muban2019092200" : muban2019092200() : Return
                Case "muban2019092201" : muban2019092201() : Return
                Case "muban2019101901" : muban2019101901() : Return
                Case "muban2019111301" : muban2019111301() : Return
                Case "muban2019111701" : muban2019111701() : Return
                Case "muban20190112401" : muban20190112401() : Return
                Case "muban20190112402" : muban20190112402() : Return
                ' This identifier only shows a restriction notice and loads nothing.
                Case "mubanYIZITIE" : MsgBox("此底格为用户专属定制，仅定制者有权使用") : Return
                Case Else : muban2021122400() : Return
            End Select
        Else
            If Left(str, 2) = "{""" Then
                Try
                    ' The JSON text passes through mFont.Made and then 替换.学名印注.解密后 before
                    ' deserializing. An exception in either step or in JsonConvert lands in the
                    ' Catch below.
                    str = mFont.Made(str)
                    str = 替换.学名印注.解密后(str)
                    ' Here newp is replaced by a new Page object, unlike the presets, which edit
                    ' the existing one.
                    newp = JsonConvert.DeserializeObject(Of RalnoLio.Page)(str)
                    ' Both the page and its 模组 take the file name returned by 文件.名称.
                    newp.名称 = bh
                    newp.模组.名称 = bh

                    ' Pages styled "bihua" get the single-stroke font from 模板.字库, whatever font
                    ' the JSON stored.
                    If newp.Style = "bihua" Then newp.Font = RalnoLio.模板.字库.单笔
                    Dim 版本 = Setting.Read("Base", "Bulid", "")
                    ' Appends the Bulid value from the Base settings section, or an empty string
                    ' when absent, to the deserialized UserId.
                    newp.UserId += 版本
                    ' Listeners receive the page together with its source path through ReTemplate
                    ' rather than ReAction.
                    RaiseEvent ReTemplate(newp, Path)
                Catch ex As Exception
                    ' The failure is traced and shown as a warning. If it happened after
                    ' deserializing, newp has already been replaced.
                    Trace.WriteLine(ex.ToString)
                    Msg.Warning("此文件无效，请重新选择。。", 200, Nothing, 14)
                End Try
            Else
                Msg.Warning("此文件无效，请重新选择", 200, Nothing, 14)
                Return
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads a module from a PNG chosen in the given folder; any other extension gets a warning.
    ''' The returned 模件 is new on each call and keeps its default values when no file is chosen, the
    ''' file is rejected, or an exception occurs.
    ''' </summary>
    Public Function 加载模块(Optional 文件夹 As String = "Lib\模组库") As RalnoLio.模件
        Dim Mu As New RalnoLio.模件
        Dim file As String
        Dim str As String
        Try
            file = New Ford().GetAs(AppDomain.CurrentDomain.BaseDirectory + 文件夹, "模板 (*.jpg)|*.jpg|模板文件 (*.png)|*.png")
            If file <> "" Then
                Select Case 文件.后缀(file)
                    Case 文件.后缀类型.PNG
                        str = EXIF.Img.读PNG(file)
                        ' Every "(" is removed from the PNG text before 替换.UT转汉字 converts it; 载入模块
                        ' applies the same two steps.
                        str = str.Replace("(", "")
                        Mu.地址 = file
                        Mu.资源 = 替换.绝对路径(file)
                        Mu.数据 = 替换.UT转汉字(str)
                    Case Else
                        Msg.Warning("该文件不是合格模块文件", 200, Nothing, 14)
                End Select
            End If
        Catch ex As Exception
            MsgBox("该模块文件无效或已经失效，请重新选择")
            Tlog.WriteLine(ex.ToString)
        End Try
        Return Mu
    End Function
    ''' <summary>
    ''' Path-based, dialog-free counterpart of the 数据 value built in 加载模块.
    ''' </summary>
    Public Function 载入模块(P As String) As String
        Dim 数据 = ""
        Try
            数据 = 替换.UT转汉字(EXIF.Img.读PNG(P).Replace("(", ""))
        Catch ex As Exception
        End Try
        ' Returns an empty string if reading or converting threw.
        Return 数据
    End Function
#Region "模板库"
    Private Sub Dingzhi_Click(sender As Object, e As RoutedEventArgs)
        Msg.Warning("目前正在进行模板的免费定制服务，添加军师微信：demo_helper，然后提交你的样图和需求即可。", 200, Nothing, 14)
    End Sub
#End Region
    ''' <summary>
    ''' Opens a custom template by path. Errors while reading JPG, TXT or PNG data are not caught
    ''' inside 打开模板, so they surface here as a message box showing only the exception text.
    ''' </summary>
    Private Sub 自制模板点击事件(p As String)
        Try
            打开模板(p)
        Catch ex As Exception
            MsgBox(ex.Message.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Forwards the integer unchanged to ReDelta listeners.
    ''' </summary>
    Private Sub Muban_ReDelta(i As Integer)
        RaiseEvent ReDelta(i)
    End Sub
    ''' <summary>
    ''' Reloads the local custom list through 获取本地, passing an empty first argument, the 自制
    ''' collection and True.
    ''' </summary>
    Public Sub 刷新首页()
        获取本地("", 自制, True)
    End Sub

End Class
