' Builds a window listing every installed font that has a zh-cn family name, each shown as a 字注
' tile drawn with the sample text 文字. Each tile's 返回指令 goes to 接收指令. It stamps the picker's 编号
' onto the chosen unit, can copy it across 总数 columns, re-raises it as a JSON list and hides the
' window. Tiles are built on Loaded and their sample text is refreshed on each activation.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media
Imports System.ComponentModel
Imports RalnoLio

''' <summary>
''' 字体选择器.xaml 的交互逻辑
''' </summary>
Partial Public Class 字体选择器

    Public Property 编号 As Long = 0

    Public Property 文字 As String = "永"
    Public Property 总数 As Integer = 1
    Dim Dli As New List(Of 字注)
    Public Event 返回指令(ByVal 指令 As RalnoLio.模板.单元事件, ByVal 编号 As RalnoLio.模板.事件内容)

    ''' <summary>
    ''' 获取系统已安装字体
    ''' </summary>
    Dim MyFlib As New List(Of MyFont)
    Private Sub 系统字体()
        Try
            MyFlib.Clear()
            Fbox.Children.Clear()
            For Each fontfamily As FontFamily In Fonts.SystemFontFamilies
                Dim dic As LanguageSpecificStringDictionary = fontfamily.FamilyNames
                ' Fonts with no zh-cn entry in FamilyNames are skipped, so a font known only by
                ' names in other languages never gets a tile.
                If dic.ContainsKey(XmlLanguage.GetLanguage("zh-cn")) Then
                    Dim thefontcn As String = Nothing
                    If dic.TryGetValue(XmlLanguage.GetLanguage("zh-cn"), thefontcn) Then
                        Dim ff As New 字注
                        Dli.Add(ff)
                        ff.编号 = 编号
                        AddHandler ff.返回指令, AddressOf 接收指令
                        ff.Margin = New Thickness(5)
                        ff.文字 = 文字
                        ff.字体 = fontfamily
                        ff.注释 = thefontcn
                        Fbox.Children.Add(ff)
                        ff.设置()
                        MyFlib.Add(New MyFont() With {.Name = thefontcn, .Font = fontfamily})
                    End If
                End If
            Next

        Catch ex As Exception
            ' An exception ends the enumeration early, and the tiles already added stay in place.
            MsgBox(ex.ToString)
        End Try

    End Sub
    Private Sub 字体选择器_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded

        系统字体()
    End Sub
    Public Sub 新字()
        Dli.ForEach(Sub(x)
                        x.文字 = 文字
                        x.SetC()
                    End Sub)

    End Sub

    Private Sub 字体选择器_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Hide()
        ' Cancelling keeps this window alive, so a later Show reuses its tiles and subscriptions.
        e.Cancel = True
    End Sub
    Private Sub 接收指令(ByVal 事件 As RalnoLio.模板.单元事件, ByVal 内容 As RalnoLio.模板.事件内容)
        Dim lis As New List(Of RalnoLio.模板.单元)
        内容.编号 = 编号
        Dim G As RalnoLio.模板.单元 = Newtonsoft.Json.JsonConvert.DeserializeObject(Of RalnoLio.模板.单元)(内容.信息)
        ' A negative 编号 forwards the unit as the tile sent it, without overwriting its 编号.
        If 编号 >= 0 Then
            If Input.Keyboard.IsKeyDown(Key.LeftShift) Then
                ' Holding Left Shift copies the unit once per column. With 总数 = 3 the list gets
                ' three units whose 编号 differ only in 列 = 0, 1, 2.
                For i As Integer = 0 To 总数 - 1
                    Dim bh = New CyvoTo.数据.编号
                    bh.分解(编号)
                    bh.列 = i
                    Dim m = RalnoLio.模板.新单(G)
                    m.编号 = bh.合成
                    lis.Add(m)
                Next
            Else
                G.编号 = 编号
                lis.Add(G)
            End If
        Else
            lis.Add(G)
        End If

        内容.信息 = Newtonsoft.Json.JsonConvert.SerializeObject(lis)
        ' 信息 now carries a JSON array of units, even when it holds only one.
        RaiseEvent 返回指令(事件, 内容)
        Hide()
    End Sub

    Private Sub 字体选择器_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        新字()
    End Sub


End Class
