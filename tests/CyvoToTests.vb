Imports System.Drawing
Imports System.IO
Imports CyvoTo
Imports Xunit

Public Class CyvoToTests
    Private Shared Function 临时目录() As String
        Dim d = Path.Combine(Path.GetTempPath(), "cyvoto" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    <Fact>
    Public Sub MyDes_EncryptThenDecrypt_GivesTheChineseTextBack_InHexAndBase64()
        Dim d As New MyDes
        Dim hex = d.encrypt("永字八法")
        Assert.Matches("^[0-9a-f]+$", hex)
        Assert.Equal("永字八法", d.decrypt(hex))
        Dim b64 = d.encrypt("永字八法", MyDes.编码类型.Base64)
        Assert.Equal("永字八法", d.decrypt(b64, MyDes.编码类型.Base64))
        Assert.Equal("NOPATH", New MyDes().Decr(d.Encr("NOPATH")))
    End Sub

    <Fact>
    Public Sub MyJson_SaveJsonDes_ThenReadJsonDes_GivesTheObjectBack()
        Dim f = Path.Combine(临时目录(), "a.json")
        Dim j As New MyJson With {.Path = f, .Obj = New KeyVal With {.key = 3, .Val = "永"}}
        j.SaveJsonDes()
        Assert.DoesNotContain("永", File.ReadAllText(f))
        Dim 读到 As Object = Nothing
        AddHandler j.ReObj, Sub(o) 读到 = o
        j.ReadJsonDes()
        Assert.Equal("永", CStr(读到("Val")))
        Assert.Equal(3, CInt(读到("key")))
    End Sub

    <Fact>
    Public Sub Md5S_OfAbc_IsTheKnownDigest()
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", Md5.MD5S("abc"))
        Assert.Equal("3cd24fb0d6963f7d", Md5.MD5S("abc", 16))
        Assert.NotEqual(Md5.MD5S("一"), Md5.MD5S("二"))
    End Sub

    <Fact>
    Public Sub 汉字转UT_IsAsciiAndUT转汉字_TurnsItBack()
        Dim s = "{""字"":""永 a""}"
        Dim ut = 替换.汉字转UT(s)
        Assert.True(ut.All(Function(c) AscW(c) < 128))
        Assert.Equal(s, 替换.UT转汉字(ut))
    End Sub

    <Fact>
    Public Sub SvgPath_ZPath_ScalesEveryCommandToTheNewSize()
        Dim p As New SvgPath With {.Content = "M 1024,512 L 512 0 Z", .Nsize = New Size(100, 100)}
        Dim 结果 As String = Nothing
        AddHandler p.ReP, Sub(t) 结果 = t
        p.ZPath()
        Assert.Equal("M 100 50L 50 0Z", 结果)
        p = New SvgPath With {.Content = "M 1024,1024 Q 1024 512 512 1024 Z", .Nsize = New Size(100, 50)}
        AddHandler p.ReP, Sub(t) 结果 = t
        p.ZPath()
        Assert.Equal("M 100 50Q 100 25 50 50Z", 结果)
    End Sub

    <Fact>
    Public Sub SvgPath_MirrorAndMove_KeepRelativeOffsetsAndArcRadii_InAnyCulture()
        Dim p As New SvgPath With {.Content = "m 100 100 l 10 20 A 30 40 0 0 1 200 300 Z"}
        Dim 结果 As String = Nothing
        AddHandler p.ReP, Sub(t) 结果 = t
        p.XPath()
        Assert.Equal("M 924 100l -10 20A 30 40 0 0 0 824 300Z", 结果)
        p.Mpoint = New Windows.Point(5, 6)
        p.MPath()
        Assert.Equal("M 105 106l 10 20A 30 40 0 0 1 205 306Z", 结果)
        ' Pairs that repeat a command without its letter are kept; after m they are l.
        p.Content = "m 100 100 10 20 L 1 2 3 4"
        p.MPath()
        Assert.Equal("M 105 106l 10 20L 6 8L 8 10", 结果)
        Dim 原 = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            p.Content = "M 1.5 2"
            p.MPath()
            Assert.Equal("M 6.5 8", 结果)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = 原
        End Try
    End Sub

    <Fact>
    Public Sub 矢量化_OfADrawnSquare_GivesOneClosedFigureAroundIt()
        Dim bm As New Bitmap(40, 40)
        Using g = Graphics.FromImage(bm)
            g.Clear(Color.White)
            g.FillRectangle(Brushes.Black, 10, 10, 20, 20)
        End Using
        Dim v As New 矢量化 With {.原片 = bm, .阈值 = 128, .矢量 = True}
        Dim 路径 As String = Nothing
        AddHandler v.返回路径, Sub(s) 路径 = s
        v.生成()
        Assert.Equal("M10 10 L30 10 L30 30 L10 30 L10 10 Z", 路径)
        ' The traced picture itself is left as it was.
        Assert.Equal(Color.Black.ToArgb, bm.GetPixel(15, 15).ToArgb)
        ' With corner marks on, they sit on the traced corners: 位图区 draws the 40 x 40 crop at 512, so (10, 10) lands at 128.
        v.角点 = True
        v.填充 = False
        v.截区 = New Rectangle(0, 0, 40, 40)
        v.地址 = Path.Combine(临时目录(), "角点.png")
        v.生成()
        v.位图区()
        Using 图 As New Bitmap(v.地址)
            Assert.Equal(Color.Yellow.ToArgb, 图.GetPixel(128, 128).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub 矢量化2404_生成_KeepsItsSettingsOnTheirScale()
        Dim v As New 矢量化2404 With {.忽略 = 200, .角阈 = 100}
        v.生成()
        v.生成()
        Assert.Equal(200, v.忽略)
        Assert.Equal(100, v.角阈)
    End Sub

    <Fact>
    Public Sub 矢量化2404_剪裁WithASecondPicture_KeepsTheMainThreshold_And存储ToTheDefaultFolderStillTraces()
        Dim bm As New Bitmap(40, 40)
        Dim v As New 矢量化2404 With {.原片 = bm, .副片 = bm, .阈值 = 100, .副阈 = 200}
        v.剪裁()
        Assert.Equal(100, v.阈值)
        Dim 提示 As New List(Of String)
        AddHandler v.返回提示, Sub(m) 提示.Add(m)
        v.存储()
        Assert.Contains("开始初始化操作", 提示)
    End Sub

    <Fact>
    Public Sub Text_Inline_FindsAWholeLineOfACrLfFile()
        Assert.True(New Text().Inline("一" & vbCrLf & "二" & vbCrLf, "二"))
    End Sub

    <Fact>
    Public Sub EXIF_GetExif_OfAPictureWithoutTheTag_IsEmpty()
        Dim f = Path.Combine(临时目录(), "a.png")
        Using bm As New Bitmap(4, 4)
            bm.Save(f, Imaging.ImageFormat.Png)
        End Using
        Assert.Equal("", EXIF.Img.GetExif(f, EXIF.Propty.用户注释))
    End Sub

    <Fact>
    Public Sub WR_AppendTwice_ThenGetTxt_ReadsBothLines()
        Dim f = Path.Combine(临时目录(), "日志", "1.Log")
        Dim w As New WR With {.FileName = f, .FileValue = "一"}
        w.Append()
        w.Append()
        Assert.Equal("一" & Environment.NewLine & "一" & Environment.NewLine, w.GetTxt(f))
    End Sub

    <Fact>
    Public Sub 笔顺库_拆分_SplitsOnZ_AndPastTheEndGivesTheLastStroke()
        Dim b As New 笔顺库 With {.全笔 = "M1 1L2 2ZM3 3L4 4Z"}
        b.拆分("")
        Assert.Equal(2, b.笔画)
        Assert.Equal("M1 1L2 2Z", b.分笔(0))
        Assert.Equal("M3 3L4 4Z", b.分笔(9))
        Assert.Equal("M1 1L2 2ZM3 3L4 4Z", b.区间(0, 9))
    End Sub

    <Fact>
    Public Sub 数据编号_PacksAndUnpacksPageGroupRowColumn()
        Dim n = New 数据.编号(3, 2, 15, 7).合成
        Assert.Equal(302015007L, n)
        Dim b As New 数据.编号(n)
        Assert.Equal({3L, 2L, 15L, 7L}, {b.页, b.组, b.行, b.列})
        Assert.Equal(302015000L, b.分组(n))
        Assert.Equal(399015007L, b.换组(n, 99))
        Assert.Equal(15L, 数据.取行号(n))
    End Sub

    <Fact>
    Public Sub 矩形_区域_OfARectTurnedAQuarter_SwapsItsSides()
        Dim r = 矩形.区域(New Windows.Rect(0, 0, 4, 2), 90)
        Assert.Equal(2, r.Width, 6)
        Assert.Equal(4, r.Height, 6)
        Assert.Equal(-1, r.X, 6)
    End Sub

    <Fact>
    Public Sub 按序号_TextParts_AreFilledAndReadPerPart()
        Dim s = 替换.按序号填充文本("", 2, "天地")
        Assert.Equal("ϟϟ天地", s)
        s = 替换.按序号更新位置文本(s, "人", 3, 2)
        Assert.Equal("天地 人", 替换.按序号提取文本(s, 2))
        Assert.Equal("", 替换.按序号提取文本(s, 5))
        Assert.Equal("a你c", 替换.文本更新("abc", "你", 1, 1))
    End Sub

    <Fact>
    Public Sub NumberWords_ChineseRomanAndPinyinTones()
        Assert.Equal({"十二", "一百零五", "一百一十二", "一千零一十", "二万"}, {12, 105, 112, 1010, 20000}.Select(Function(n) 替换.阿拉伯转中文(n)))
        Assert.Equal("MCMXCIV", 替换.阿拉伯转希腊(1994))
        Assert.Equal("nǐ hǎo lǜ ma", 替换.数字转声调("ni3 hao3 lv4 ma5"))
    End Sub

    <Fact>
    Public Sub 获取所有文件_图片_FindsEachPictureExtension()
        Dim d = 临时目录()
        For Each n In {"a.png", "b.JPG", "c.txt"}
            File.WriteAllText(Path.Combine(d, n), "")
        Next
        Dim l = 文件.获取所有文件(d, 文件.后缀类型.图片).Select(Function(f) f.Name).OrderBy(Function(x) x)
        Assert.Equal({"a.png", "b.JPG"}, l)
    End Sub
    <Fact>
    Public Sub 手写入址_OfACellOnPage3_KeepsTheCharacterAboveTheCellNumber()
        Dim 址 = 替换.手写入址(New 数据.编号(3, 1, 2, 5).合成, "永", 0)
        Assert.Equal("永", 替换.INT转汉字(CInt(址 \ 100000000000000L), 0, 0))
    End Sub
End Class
