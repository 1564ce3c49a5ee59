' A WPF window for editing the text settings of a 流文 value. Assigning 流 copies its font size,
' character spacing, line spacing, font name and colour into the controls. On load, the colour
' list is filled from 总色 and the font list from installed fonts that have a zh-cn name. Editing 字距
' stores the parsed value back into 流 and raises 返回指令 with the serialized 流. Closing only hides
' the window, so one instance can be shown again.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Media
Imports CyvoTo
Imports MoluControls
Imports MoluControls.流文本
Imports RalnoLio
Imports Newtonsoft.Json

Partial Public Class 流文设置器
    Inherits WindowBase
    ''' <summary>
    ''' Raised with an event kind and a payload whose 信息 holds 流 as JSON.
    ''' </summary>
    Public Event 返回指令(ByVal 指令 As RalnoLio.模板.单元事件, ByVal 编号 As RalnoLio.模板.事件内容)
    ''' <summary>
    ''' Holds each listed font name with its FontFamily, in the order the names are added to 字体.
    ''' </summary>
    Private MyFlib As List(Of MyFont) = New List(Of MyFont)
    ''' <summary>
    ''' The order of this list sets the item indexes of 字色, so a selected index maps back to a
    ''' colour by position.
    ''' </summary>
    Private 总色 As List(Of CyvoTo.颜色.色彩) = CyvoTo.颜色.中国.列表
    Private _流 As 流文 = New 流文
    Public Property 流 As 流文
        Get
            Return _流
        End Get
        Set(ByVal value As 流文)
            _流 = value
            Me.字号.Text = _流.字号
            Me.字距.Text = _流.字距
            Me.行距.Text = _流.行距
            Me.字体.Text = mFont.Name(_流.字体)
            ' FindIndex gives -1 when no palette colour matches exactly, which leaves 字色 with no
            ' selection.
            Me.字色.SelectedIndex = 总色.FindIndex(Function(x) x.色彩 = _流.字色.Color)
        End Set
    End Property

    Private Sub InputText_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
    End Sub

    Private Sub 字号_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
    End Sub

    Private Sub 字距_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        Dim C As New 模板.事件内容
        流.字距 = CyvoTo.替换.提取数字(Me.字距.Text, 0)
        C.编号 = 流.编号
        ' The whole 流 is serialized, so the receiver gets every setting, not just the spacing.
        C.信息 = JsonConvert.SerializeObject(流)
        RaiseEvent 返回指令(模板.单元事件.流文格式, C)
    End Sub

    Private Sub 行号_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
    End Sub

    Private Sub Me_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Me.Hide()
        ' Cancelling the close keeps the window and its filled lists alive for the next Show.
        e.Cancel = True
    End Sub

    Private Sub Clear_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.Hide()
    End Sub

    Private Sub 字体_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
    End Sub

    Private Sub 字色_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
    End Sub

    Private Sub InputOK_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
    End Sub

    Private Sub 流文设置器_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles MyBase.Loaded
        For i As Integer = 0 To 总色.Count - 1
            Dim box As New ComboBoxItem With {
                .Content = 总色(i).名称
                }
            MoluControls.ControlAttachProperty.SetMoluBackground(box, New SolidColorBrush(总色(i).色彩))
            Me.字色.Items.Add(box)
        Next
        系统字体()
    End Sub

    Private Sub 系统字体()
        MyFlib.Clear()
        Dim fontList As ICollection(Of FontFamily) = Fonts.SystemFontFamilies
        Dim fontFamily As FontFamily
        For Each fontFamily In fontList
            Dim typefaces As LanguageSpecificStringDictionary
            typefaces = fontFamily.FamilyNames
            ' Font families without a zh-cn name are skipped entirely.
            If typefaces.ContainsKey(XmlLanguage.GetLanguage("zh-cn")) Then
                Dim name As String = Nothing
                If (typefaces.TryGetValue(XmlLanguage.GetLanguage("zh-cn"), name)) Then
                    Me.字体.Items.Add(name)
                    MyFlib.Add(New MyFont With {.Name = name, .Font = fontFamily})
                End If
            End If
        Next fontFamily

    End Sub

    Private Sub 行距_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
    End Sub

    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        ' Topmost is set only while the window is visible.
        If Me.Visibility = Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub

End Class
