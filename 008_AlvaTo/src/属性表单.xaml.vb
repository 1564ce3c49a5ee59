' A WPF panel for editing the display properties of one 矢量 object, S, such as line style, colours,
' opacities, text, font and rotation. On load it fills the line-style list and collects the system
' fonts that have a zh-cn name. 重置 copies S's current values into the controls. Each control's
' handler then writes its value back into S and raises 返回属性 with that same S instance, so
' listeners can redraw. 显示文本区 switches the visible areas between text and shape editing.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Imports RalnoLio.模板
Imports CyvoTo
Imports CyvoTo.颜色
Imports QuaraLor
Imports Newtonsoft.Json


Partial Public Class 属性表单
    Property M As 单元 = New 单元
    Property S As 矢量 = New 矢量
    Public Event 返回单元(单元 As 单元)
    Public Event 返回属性(单元 As 矢量)

    ''' <summary>
    ''' Pairs each system font family with its zh-cn family name; 系统字体 clears and rebuilds it.
    ''' </summary>
    Dim MyFlib As New List(Of MyFont)

    Private 总色 As List(Of 色彩) = 中国.列表()
    Private Sub 属性表单_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        线型.Items.Add("实线")
        线型.Items.Add("虚线")
        线型.Items.Add("点画线")
        线型.SelectedIndex = 0
        系统字体()
    End Sub
    ''' <summary>
    ''' Visibility value 0 is Visible. For example, 显示=True with 文字=False shows the text area,
    ''' collapses the shape area, and keeps the fill and rotation controls visible. When 文字 is True,
    ''' those three controls are hidden whatever 显示 is.
    ''' </summary>
    Public Sub 显示文本区(Optional 显示 As Boolean = False, Optional 文字 As Boolean = False)
        If 显示 Then
            文本区.Visibility = 0
            图形区.Visibility = IIf(文字, Visibility.Visible, Visibility.Collapsed)
        Else
            文本区.Visibility = Visibility.Collapsed
            图形区.Visibility = 0
        End If
        If 文字 Then
            填充度.Visibility = Visibility.Collapsed
            填充色.Visibility = Visibility.Collapsed
            旋转.Visibility = Visibility.Collapsed
        Else
            填充度.Visibility = 0
            填充色.Visibility = 0
            旋转.Visibility = 0
        End If
    End Sub
    Private Sub 系统字体()
        MyFlib.Clear()
        For Each item As FontFamily In Fonts.SystemFontFamilies
            Dim FN As LanguageSpecificStringDictionary = item.FamilyNames
            ' Families without a zh-cn name are skipped, so MyFlib may hold fewer entries than the
            ' system font list.
            If FN.ContainsKey(System.Windows.Markup.XmlLanguage.GetLanguage("zh-cn")) Then
                Dim YS As String = Nothing
                If FN.TryGetValue(System.Windows.Markup.XmlLanguage.GetLanguage("zh-cn"), YS) Then

                    MyFlib.Add(New MyFont With {.Name = YS, .Font = item})

                End If
            End If
        Next
    End Sub
    Private Sub 线型_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim 当前 As Integer = 线型.SelectedIndex
        ' Index 1 maps to 虚线, 2 to 点划线 (the shapes draw these two dashed), and any other index,
        ' including -1 when nothing is selected, to 实线; 重置 maps them back.
        S.线形 = IIf(当前 = 1, 矢量.线型.虚线, IIf(当前 = 2, 矢量.线型.点划线, 矢量.线型.实线))
        RaiseEvent 返回属性(S)
    End Sub
    ''' <summary>
    ''' For text objects the 半径 control replaces the line-style list. Any exception is traced and
    ''' swallowed, so controls after the failing assignment keep their previous values.
    ''' </summary>
    Public Sub 重置()
        Try
            If S.类型 = 矢量.图形.文本 Then
                半径.Visibility = 0
                线型.Visibility = Visibility.Collapsed
            Else
                半径.Visibility = Visibility.Collapsed
                线型.Visibility = 0
            End If
            线型.SelectedIndex = IIf(S.线形 = 矢量.线型.虚线, 1, IIf(S.线形 = 矢量.线型.点划线, 2, 0))
            线号.选值 = S.线号
            线透明.选值 = S.线透
            填充度.选值 = S.背透
            线条色.选色 = S.线色
            填充色.选色 = S.背色
            新输入.文字 = S.文本
            字色.选色 = S.字色
            旋转.选值 = S.角度
            字号.文本 = S.字号
            字体.字体 = S.字体
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub 设置()
    End Sub

    Private Sub 填充色_返回颜色(色 As 色彩) Handles 填充色.返回颜色
        ' Each colour pick wraps the chosen colour in a new SolidColorBrush rather than changing
        ' the old brush.
        S.背色 = New SolidColorBrush(色.色彩)
        RaiseEvent 返回属性(S)
    End Sub

    Private Sub 线透明_返回单值(M As Boolean, V As Single) Handles 线透明.返回单值
        S.线透 = V
        RaiseEvent 返回属性(S)
    End Sub

    Private Sub 属性表单_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
    End Sub

    Private Sub 填充度_返回单值(M As Boolean, V As Single) Handles 填充度.返回单值
        S.背透 = V

        RaiseEvent 返回属性(S)
    End Sub

    Private Sub 线条色_返回颜色(色 As 色彩) Handles 线条色.返回颜色

        S.线色 = New SolidColorBrush(色.色彩)
        RaiseEvent 返回属性(S)
    End Sub

    Private Sub 线号_返回单值(M As Boolean, V As Single) Handles 线号.返回单值

        S.线号 = V

        RaiseEvent 返回属性(S)
    End Sub

    Private Sub 半径_返回单值(M As Boolean, V As Single) Handles 半径.返回单值
        S.半径 = V
        RaiseEvent 返回属性(S)
    End Sub
    Private Sub 字号_返回数据(类型 As 加载文件.返回类型, 数据 As String) Handles 字号.返回数据

        ' The converted size is stored even when it is 5 or less, but no event is raised for it.
        ' For example, a value of 3 stays in S unannounced until another handler raises 返回属性.
        S.字号 = 替换.转数字(数据)
        If S.字号 > 5 Then RaiseEvent 返回属性(S)

    End Sub
    Private Sub 字体_返回数据(类型 As 加载文件.返回类型, 数据 As String) Handles 字体.返回数据
        Try
            ' If the JSON fails to parse, the error is swallowed, S keeps its old font and no
            ' event is raised.
            Dim 字库 = JsonConvert.DeserializeObject(Of QuaraLor.系统字体.字库)(数据)
            S.字体 = 字库.字体
            RaiseEvent 返回属性(S)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub 表格旋转_返回单值(默认 As Boolean, V As Single) Handles 旋转.返回单值
        S.角度 = V
        RaiseEvent 返回属性(S)
    End Sub
    Private Sub 字色_返回颜色(色 As 色彩) Handles 字色.返回颜色
        S.字色 = New SolidColorBrush(色.色彩)
        RaiseEvent 返回属性(S)

    End Sub
    Private Sub 返回操作(类型 As 属性控件类型, 名称 As String, 操作 As 鼠标动作) Handles 字色.返回操作, 旋转.返回操作, 字号.返回操作, 字体.返回操作
    End Sub

    Private Sub 新输入_文字更改(t As String) Handles 新输入.文字更改
        ' Raised on every text change, so listeners see each intermediate edit.
        S.文本 = t
        RaiseEvent 返回属性(S)
    End Sub


    Private Sub 角度值_文字更改(值 As String)
    End Sub
End Class
