' Keeps the annotation set shown on pages: a logo, pictures and text labels. 保存 writes it as JSON,
' changed by 替换.学名印注 and written by MyDes to Path, and 读取 reverses these steps. 转文本库 and 转图片库 turn
' the labels and the logo into 模板 items, all with 编号 on page 99, group 99.
Imports System.Windows
Imports CyvoTo
Imports CyvoTo.数据
Imports Newtonsoft.Json

Public Class 标注
    Public Property Path As String = AppDomain.CurrentDomain.BaseDirectory & "标注.Eset"
    Public Property Logo As New Elogo
    Public Property Pic As New List(Of Bgpic)
    Public Property Tag As New List(Of Label)
    ''' <summary>
    ''' Returns one more than the largest Id mod 1000 among the labels, or 0 when there are none.
    ''' For example, Ids 3 and 1005 (which counts as 5) give 6.
    ''' </summary>
    Function newid() As Integer
        Dim nid As Integer = 0
        For i = 0 To Tag.Count - 1
            Dim _id As Integer = CInt(Tag(i).Id Mod 1000)
            If nid <= _id Then
                nid = _id + 1
            End If
        Next
        Return nid
    End Function
    Public Sub 追加(l As Label)
        l.Id = newid()
        Tag.Add(l)
    End Sub
    Public Sub 删除(Id As Int64)
        ' Only the first matching label is removed, and an unknown Id changes nothing. The page's text of a label
        ' (转文本库) carries its 文本编号, which names the label too.
        Dim index = Tag.FindIndex(Function(x) x.Id = Id OrElse 文本编号(x.Id) = Id)
        If index >= 0 Then
            Tag.RemoveAt(index)
        End If
    End Sub
    Public Sub 保存()

        Dim _新标注 As New 标注 With {
            .Tag = Tag,
            .Pic = Pic,
            .Logo = Logo,
            .Path = Path
            }
        Dim st = JsonConvert.SerializeObject(_新标注)
        ' 读取 undoes this with UTSTR转标注, so the two conversions must stay paired.
        st = 替换.学名印注.标注转UTSTR(st)
        Dim _myDs = New MyDes(st, Path)
        _myDs.WriteStr()
    End Sub
    Public Sub 读取()
        Dim d = New MyDes() With {.Fname = Path}
        Dim sc = d.ReadStrFn()
        Dim st = 替换.学名印注.UTSTR转标注(CStr(sc))

        ' Path is not read back from the file, so the loaded set keeps its current Path.
        Dim _新标注 As 标注 = JsonConvert.DeserializeObject(Of 标注)(st)
        Logo = _新标注.Logo
        Pic = _新标注.Pic
        Tag = _新标注.Tag
    End Sub
    ''' <summary>The 编号 of a label's page text: 99/99/999/Id.</summary>
    Private Shared Function 文本编号(Id As Int64) As Int64
        Return New 编号() With {.页 = 99, .组 = 99, .行 = 999, .列 = Id}.合成
    End Function
    Public Function 转文本库() As List(Of 模板.文本)
        Dim wbs = New List(Of 模板.文本)
        Dim cid = 0
        For Each t In Tag
            ' 列号 numbers the labels 1, 2, … in list order, while 编号 comes from each label's own
            ' Id.
            cid += 1
            Dim _id = 文本编号(t.Id)
            ' The page-code label's BackCon ("第X/Y页") is the format its 页码 text fills in.
            t.扩展.总页.格式 = t.BackCon
            wbs.Add(New 模板.文本 With {
                .页码 = 99,
                .组号 = 99,
                .行号 = 999,
                .列号 = cid,
                .编号 = _id,
                .扩展 = t.扩展,
                .内容 = t.Content,
                .方向 = t.方向,
                .字号 = t.FontSize,
                .坐标 = t.Point,
                .水印 = t.BackCon, .字色 = t.FColor, .字体 = t.FFont, .尺寸 = t.尺寸, .角度 = If(t.Ran = 0, t.角度, If(t.Ran = 3, 90, -90)),
                .背透 = t.背透, .背色 = t.背色, .适应 = True,
                .类型 = If(t.Type = "RpStr", 模板.文本类型.页码, 模板.文本类型.文本),
                .可见 = t.Show
                })
        Next
        Return wbs
    End Function
    Public Function 转图片库() As 模板.图片
        Dim pic As New List(Of 模板.图片)
        Dim cid = 0
        cid += 1
        ' Row 998 keeps the logo's 编号 apart from the labels' (row 999, 列 = Id from 0 up).
        Dim _id = New 编号() With {.页 = 99, .组 = 99, .行 = 998, .列 = 0}.合成
        ' 行号 stays 999 like the labels, while the 编号 uses row 998.
        Dim 模板图片 = New 模板.图片 With {.页码 = 99, .组号 = 99, .行号 = 999, .列号 = cid, .编号 = _id}
        模板图片.扩展.类型 = 模板.页码扩展.扩展类型.全部页
        模板图片.坐标 = Logo.Point
        模板图片.尺寸 = Logo.Size
        模板图片.可见 = If(Logo.IsShow, Visibility.Visible, Visibility.Collapsed)
        模板图片.图源 = If(文件.存在(Logo.Img), Logo.Img, AppDomain.CurrentDomain.BaseDirectory & "img\logo.png")
        ' After a call the logo is marked hidden, so a later call gives a Collapsed picture unless
        ' IsShow is set again.
        Logo.IsShow = False
        Return 模板图片
    End Function
End Class
