' Turns a grid name or serialized text into a list of drawable lines (Dline), each with path data,
' stroke, fill, dash pattern and opacity. FromData either deserializes JSON or keeps the text as a
' name; FromName then fills Item by the name's prefix. Prefixes DL and KB, and names found in
' 模板.文字库.独体字, build lines through PathDige; ZZ and FF read from the shared 底格缓存器 list. Zoom
' rescales each line's path afterwards, and 底格缓存器 holds loaded grids for the whole process.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Media
Imports System.Windows.Media.Brushes
Imports Newtonsoft.Json
Public Class DLineS
    Public Property Name As String = "米字格"
    Public Property Dsize As Size = New Size(1024, 1024)
    Public Property Item As List(Of Dline) = New List(Of Dline)
    Public Shared Function FromData(D As String) As DLineS
        Dim A As New DLineS
        ' When the extracted piece is "{", the text is read as a serialized DLineS. Anything else
        ' becomes an empty DLineS carrying that text as its Name.
        If CyvoTo.替换.提取(D, 1, 1) = "{" Then
            A = JsonConvert.DeserializeObject(Of DLineS)(D)
        Else
            A = New DLineS With {.Name = D}
        End If
        Return A
    End Function
    Enum 类型
        示例
        描画
        点阵
        空白
    End Enum
    ''' <summary>
    ''' Item is cleared first, so an unmatched ZZ name, or a failure inside either Try, leaves Item
    ''' empty or partly filled.
    ''' </summary>
    Public Sub FromName(底格 As String, Optional 类型 As DLineS.类型 = DLineS.类型.示例)
        Item.Clear()
        ' These two short aliases are rewritten to DL names, so they take the DL branch below.
        If 底格 = "横中" Then 底格 = "DL_横中_GE"
        If 底格 = "横三" Then 底格 = "DL_两线三格_Ge"
        Dim B As New PathDige With {.Bsize = Dsize, .Name = 底格}
        If Left(底格, 2) = "DL" Then
            Item = B.DL()
        ElseIf Left(底格, 2) = "KB" Then
            Dim CA As List(Of Dline) = B.KB()
            Item.Clear()
            For CB = 0 To CA.Count - 1
                ' 空白 leaves Item empty whatever KB returns.
                If 类型 = DLineS.类型.空白 Then Exit Sub
                ' 点阵 keeps only point-type lines.
                If 类型 = DLineS.类型.点阵 AndAlso CA(CB).线型 <> DLineS.Dline.类型.点 Then Continue For
                Dim CC As New DLineS.Dline
                ' 线型 is not copied, so every copy has the default 线.
                CC.填充 = CA(CB).填充
                CC.数据 = CA(CB).数据
                CC.粗细 = CA(CB).粗细
                CC.线色 = CA(CB).线色
                CC.虚线 = CA(CB).虚线
                ' 描画 forces opacity 30 on every copy; other types keep the source value.
                CC.透明 = IIf(类型 = DLineS.类型.描画, 30, CA(CB).透明)
                Item.Add(CC)
            Next
        ElseIf InStr(模板.文字库.独体字, 底格) > 0 Then
            Dim CA As List(Of Dline) = B.KB()
            Item.Clear()
            For CB = 0 To CA.Count - 1
                If 类型 = DLineS.类型.空白 Then Exit Sub
                If 类型 = DLineS.类型.点阵 AndAlso CA(CB).线型 <> DLineS.Dline.类型.点 Then Continue For
                Dim CC As New DLineS.Dline
                CC.填充 = CA(CB).填充
                CC.数据 = CA(CB).数据
                CC.粗细 = CA(CB).粗细
                CC.线色 = CA(CB).线色
                CC.虚线 = CA(CB).虚线
                CC.透明 = IIf(类型 = DLineS.类型.描画, 30, CA(CB).透明)
                Item.Add(CC)
            Next
        ElseIf Left(底格, 2) = "ZZ" Then
            Try
                ' Only an exact Name match counts, and its lines are copied field by field into
                ' new Dline objects.
                Dim DN As DLineS = 底格缓存器.列表.Find(Function(X As DLineS) X.Name = 底格)
                If DN IsNot Nothing Then
                    Item.Clear()
                    For CB = 0 To DN.Item.Count - 1
                        Dim DM As New Dline
                        DM.填充 = DN.Item(CB).填充
                        DM.数据 = DN.Item(CB).数据
                        DM.粗细 = DN.Item(CB).粗细
                        DM.线色 = DN.Item(CB).线色
                        DM.虚线 = DN.Item(CB).虚线
                        DM.透明 = DN.Item(CB).透明
                        Item.Add(DM)
                    Next
                End If
            Catch ex As Exception
                Trace.WriteLine(底格缓存器.列表.Count)
                Trace.WriteLine(ex.ToString)
            End Try
        ElseIf Left(底格, 2) = "FF" Then
            Try
                Dim DM As DLineS = 底格缓存器.列表.Find(Function(X As DLineS) X.Name = 底格)
                If DM IsNot Nothing Then
                    Item.Clear()
                    For CB = 0 To DM.Item.Count - 1
                        Dim DN As New Dline
                        DN.填充 = DM.Item(CB).填充
                        DN.数据 = DM.Item(CB).数据
                        DN.粗细 = DM.Item(CB).粗细
                        DN.线色 = DM.Item(CB).线色
                        DN.虚线 = DM.Item(CB).虚线
                        DN.透明 = DM.Item(CB).透明
                        Item.Add(DN)
                    Next
                Else
                    ' Every "FF" in the name is removed, so "FF圆" loads 底格\自制\圆.PNG under the
                    ' program's base directory.
                    Dim PathName As String = AppDomain.CurrentDomain.BaseDirectory & "底格\自制\" & 底格.Replace("FF", "") & ".PNG"
                    Dim PngS As String = CyvoTo.EXIF.Img.读PNG(PathName)
                    Dim vp As New Dline With {.数据 = PngS, .填充 = CyvoTo.颜色.可调笔刷, .粗细 = 0}
                    Dim KX As New DLineS With {.Name = 底格}
                    ' The same Dline object goes into both the cache entry and Item, so later
                    ' changes to it, such as Zoom, also reach the cache.
                    KX.Item.Add(vp)
                    底格缓存器.列表.Add(KX)
                    Item.Add(vp)
                End If
            Catch ex As Exception
                Trace.WriteLine(底格缓存器.列表.Count)
                Trace.WriteLine(ex.ToString)
            End Try
        Else
            Dim CA As New XArr
            CA = B.Li()
            Dim C As New DLineS.Dline With {.粗细 = 0.5, .数据 = CA.Shi}
            Item.Add(C)
            Dim D As New DLineS.Dline With {.粗细 = 0.5, .数据 = CA.Xu, .虚线 = "4,4", .线色 = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.黑)}
            Item.Add(D)
            Dim E As New DLineS.Dline With {.粗细 = 0.5, .数据 = CA.Xu1, .虚线 = "2,2", .线色 = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.黑)}
            Item.Add(E)
        End If
    End Sub

    ''' <summary>
    ''' Only cs.Width is used, for both dimensions, so a 200×100 size scales every path to 200×200.
    ''' Each 数据 is overwritten in place.
    ''' </summary>
    Public Sub Zoom(cs As Size)
        For CA As Integer = 0 To Item.Count - 1
            Dim svp As New CyvoTo.SvgPath With {.Nsize = New System.Drawing.Size(CInt(cs.Width), CInt(cs.Width)), .Content = Item(CA).数据}
            Dim B As String = svp.ZoomPath()
            Item(CA).数据 = B
        Next
    End Sub
    Class Dline
        Public Enum 类型
            点
            线
            面
        End Enum
        Public Property 线型 As 类型 = 类型.线
        ''' <summary>
        ''' Opacity defaults to 100. The 描画 branch above lowers it to 30.
        ''' </summary>
        Public Property 透明 As Integer = 100
        Public Property 粗细 As Double = 1
        Public Property 虚线 As String = ""
        Public Property 线色 As SolidColorBrush = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.黑)
        ''' <summary>
        ''' The default fill is fully transparent, with alpha 0.
        ''' </summary>
        Public Property 填充 As SolidColorBrush = CyvoTo.颜色.笔刷(Color.FromArgb(0, 0, 0, 0))
        Public Property 数据 As String = ""
    End Class
End Class
Public Class 底格缓存器
    ''' <summary>
    ''' Shared across the process. Nothing in this code removes entries, so each FF grid loaded from
    ''' disk stays cached.
    ''' </summary>
    Public Shared 列表 As List(Of DLineS) = New List(Of DLineS)
    Public Shared Sub 抛出()
        列表.ForEach(Sub(x As DLineS) Trace.WriteLine(x.Name))
    End Sub
End Class
