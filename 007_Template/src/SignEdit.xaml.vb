' Edits one RalnoLio.Label, held in InLa, from a small window. Every change, from the text box,
' the colour, angle, size and font rows, a Copick dialog or the page value, is written into that
' same label, and then ReEdit is raised with it so listeners can redraw. On load the window builds
' a grid of clickable symbols from Sstr and sets up the property rows from the label's angle and
' font size. So InLa and 类型 must be set before the window is shown; otherwise the rows start from
' a fresh Label and the default symbol set.
Imports System.Windows, System.Windows.Media, System.Windows.Media.Effects, System.Windows.Controls, System.Windows.Shapes, System.Windows.Input
Imports System.ComponentModel, System.Reflection, System.Text.RegularExpressions
Imports CyvoTo.软件版本, CyvoTo.事实

Partial Public Class SignEdit
    Inherits MoluControls.WindowBase

    Public Property 总页 As Integer = 10
    Public Property 版本 As CyvoTo.软件版本 = 0
    Private MyFlib As New List(Of MyFont)
    Public Event ReEdit(r As RalnoLio.Label)
    Private _Inla As New RalnoLio.Label
    ''' <summary>
    ''' These are the symbols shown as buttons on load. The field starts as the 标注 set, and 类型 can
    ''' swap it.
    ''' </summary>
    Private Sstr As String = "•‐―—〈〉〖〗［］《》〔〕{}「」【】«»『』﹃﹄︵︶︷︸︿﹀︹︺︽︾﹁﹂︻︼◈▣☒✓✗㊫㊔㊞㊟✐✎✏✑✒☜☞✆✉☎☏❖✻✼❈❉❊※巜"

    ''' <summary>
    ''' The setter fills InputText from BackCon when Type is "RpStr" and from Content otherwise.
    ''' InputText_TextChanged uses the same split when writing back.
    ''' </summary>
    Public Property InLa As RalnoLio.Label
        Get
            Return _Inla
        End Get
        Set(ByVal value As RalnoLio.Label)
            _Inla = value
            InputText.Text = IIf(value.Type = "RpStr", value.BackCon, value.Content)
        End Set
    End Property

    Public Enum 文本类型
        标注
        编号
        标签文本
    End Enum
    ''' <summary>
    ''' Setting 类型 replaces Sstr with the 标注 or the 编号 set; 标签文本 keeps the current set. Only
    ''' SignEdit_Loaded reads Sstr, so a change made after loading does not change the buttons.
    ''' </summary>
    Public Property 类型 As 文本类型
        Get
            Return _类型
        End Get
        Set(ByVal value As 文本类型)
            _类型 = value
            Select Case value
                Case 文本类型.标注
                    Sstr = "•‐―—〈〉〖〗［］《》〔〕{}「」【】«»『』﹃﹄︵︶︷︸︿﹀︹︺︽︾﹁﹂︻︼◈▣☒✓✗㊫㊔㊞㊟✐✎✏✑✒☜☞✆✉☎☏❖✻✼❈❉❊※巜"
                Case 文本类型.编号
                    Sstr = "①②③④⑤⑥⑦⑧⑨⑩❶❷❸❹❺❻❼❽❾❿⓵⓶⓷⓸⓹⓺⓻⓼⓽⓾㊀㊁㊂㊃㊄㊅㊆㊇㊈㊉㈠㈡㈢㈣㈤㈥㈦㈧㈨⑴⑵⑶⑷⑸⑹⑺⑻⑼⒈⒉⒊⒋⒌⒍⒎⒏⒐⒑"
            End Select
        End Set
    End Property
    Private _类型 As 文本类型 = 文本类型.标注


    Public Property MFontF As FontFamily
    ''' <summary>
    ''' Copies the whole text box into the field that the InLa setter read from, then raises ReEdit
    ''' with the label on every text change.
    ''' </summary>
    Private Sub InputText_TextChanged(sender As Object, e As TextChangedEventArgs)
        If InLa.Type = "RpStr" Then
            InLa.BackCon = InputText.Text
        Else
            InLa.Content = InputText.Text
        End If
        RaiseEvent ReEdit(InLa)
    End Sub
    ''' <summary>
    ''' Maps ids 0 to 3 to direction names. Any other id keeps the id 0 name that is assigned before
    ''' the Select.
    ''' </summary>
    Private Function Fang(ByVal id As Integer) As String
        Fang = "横向文本"
        Select Case id
            Case 0
                Fang = "横向文本"
            Case 1
                Fang = "纵向文本"
            Case 2
                Fang = "顺时垂直"
            Case 3
                Fang = "逆时垂直"
        End Select
    End Function


    Private Sub SignEdit_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Both collections are cleared first, so a second Loaded rebuilds the buttons instead of
        ' adding a duplicate set.
        MyFlib.Clear()
        SpStr.Children.Clear()
        ' Mid is 1-based, so i runs from 1 to Sstr.Length, which gives one 42 by 42 label per
        ' character.
        For i = 1 To Sstr.Length
            Dim fs = Mid(Sstr, i, 1)
            Dim l As New Label With {.Width = 42, .Height = 42, .FontSize = 24, .FontFamily = RalnoLio.模板.字体库.宋体, .BorderThickness = New Thickness(1), .BorderBrush = New SolidColorBrush(Color.FromRgb(200, 200, 200)), .HorizontalContentAlignment = HorizontalAlignment.Center, .VerticalContentAlignment = VerticalAlignment.Center, .Content = fs, .Margin = New Thickness(1)}
            AddHandler l.MouseDoubleClick, AddressOf Label_MouseDoubleClick
            AddHandler l.MouseEnter, AddressOf Label_MouseEnter
            AddHandler l.MouseLeave, AddressOf Label_MouseLeave
            SpStr.Children.Add(l)
        Next
        ' The rows for colour, angle, size and font start from the label being edited.
        字色选择.项目名称 = "文字颜色"
        文字角度.项目名称 = "文字角度"
        文字角度.最小值 = -180
        文字角度.最大值 = 180
        文字角度.选值 = InLa.角度
        文字字号.项目名称 = "文字字号"
        文字字号.类型 = QuaraLor.加载文件.返回类型.文本
        文字字号.仅赋值 = InLa.FontSize
        文字字体.项目名称 = "文字字体"
        文字字体.文本 = "系统字体,默认字体"

    End Sub

    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copick's ReColor is routed into Cp_ReColor, so colours picked in the modal dialog reach the
    ''' label and raise ReEdit.
    ''' </summary>
    Private Sub ColorS_Click(sender As Object, e As RoutedEventArgs)
        Dim cf As New Copick
        AddHandler cf.ReColor, AddressOf Cp_ReColor

        cf.ShowDialog()
    End Sub


    ''' <summary>
    ''' Handles both the 字色选择 row and any Copick opened by ColorS_Click. In both cases the colour
    ''' becomes a new solid FColor brush.
    ''' </summary>
    Private Sub Cp_ReColor(c As CyvoTo.颜色.色彩) Handles 字色选择.返回颜色
        InLa.FColor = New SolidColorBrush(c.色彩)
        RaiseEvent ReEdit(InLa)
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' TextBox.SelectedText replaces the current selection with the symbol, or inserts the symbol
    ''' at the caret when nothing is selected.
    ''' </summary>
    Private Sub Label_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        '选定文本
        InputText.SelectedText = CType(sender, Label).Content
    End Sub

    ''' <summary>
    ''' Enter and leave swap the background, so the symbol under the pointer stands out; leaving
    ''' restores the 白 brush.
    ''' </summary>
    Private Sub Label_MouseEnter(sender As Object, e As MouseEventArgs)
        CType(sender, Label).Background = New SolidColorBrush(CyvoTo.颜色.中国.银白)
    End Sub
    Private Sub Label_MouseLeave(sender As Object, e As MouseEventArgs)
        CType(sender, Label).Background = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.白)
    End Sub
    Private Sub Label_MouseDown(sender As Object, e As MouseButtonEventArgs)
        CType(sender, Label).Background = CyvoTo.颜色.笔刷(CyvoTo.颜色.中国.花白)
    End Sub


    Private Sub PageN_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

    End Sub

    ''' <summary>
    ''' The value is stored in InLa.PageN as received, without any check, and ReEdit follows.
    ''' </summary>
    Private Sub PageN_ReValue(val As String)
        InLa.PageN = val
        RaiseEvent ReEdit(InLa)
    End Sub

    ''' <summary>
    ''' Keeps the window above others only while it is visible.
    ''' </summary>
    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Me.Visibility = Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub

    ''' <summary>
    ''' Non-numeric text is ignored. CInt rounds to the nearest integer and sends ties to the even
    ''' one, so "12.5" gives 12 and "13.5" gives 14.
    ''' </summary>
    Private Sub 文字字号_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)
        If Not IsNumeric(数据) Then Return
        InLa.FontSize = CInt(数据)
        RaiseEvent ReEdit(InLa)
    End Sub

    ''' <summary>
    ''' The angle comes from the row whose range was set on load to -180 through 180.
    ''' </summary>
    Private Sub 文字角度_返回单值(默认 As Boolean, V As Single) Handles 文字角度.返回单值
        InLa.角度 = V
        RaiseEvent ReEdit(InLa)
    End Sub

    Private Sub 文字字号_返回操作(类型 As RalnoLio.模板.属性控件类型, 名称 As String, 操作 As RalnoLio.模板.鼠标动作)

    End Sub

    ''' <summary>
    ''' Only results of type 字体 are used. A JSON null, or a 字库 whose 字体 is Nothing, returns without
    ''' raising ReEdit.
    ''' </summary>
    Private Sub 文字字体_返回数据(类型 As QuaraLor.加载文件.返回类型, 数据 As String)
        ' Fonts arrive as the JSON of a 系统字体.字库.
        If 类型 <> QuaraLor.加载文件.返回类型.字体 Then Return
        Dim k = Newtonsoft.Json.JsonConvert.DeserializeObject(Of QuaraLor.系统字体.字库)(数据)
        If k?.字体 Is Nothing Then Return
        InLa.FFont = k.字体
        RaiseEvent ReEdit(InLa)
    End Sub

    Private Sub 文字字体_返回操作(类型 As RalnoLio.模板.属性控件类型, 名称 As String, 操作 As RalnoLio.模板.鼠标动作)

    End Sub
End Class
