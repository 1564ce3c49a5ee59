' Lists the installed system fonts as buttons, ordered by how often each one has been picked, and
' saves those pick counts as JSON in Fonts\系统库\Sys.Fonts. 字体 rebuilds 列表 from
' Fonts.SystemFontFamilies, merges the saved counts through 更新字体库, sorts the list and adds one
' styled MButton per font to Fbox; 筛选 does the same for a name substring. Clicking a button raises
' its count, rewrites the file and raises 返回字库. Each button's Loaded handler records its position
' in Li, so the last button of a finished row can be stretched to fill that row; 新组号 must be reset
' to 0 before each rebuild.
Imports CyvoTo
Imports MoluControls
Imports RalnoLio
Imports RalnoLio.模板
Imports Newtonsoft.Json
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media
Public Class 系统字体
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    Public Property 编号 As Long = 0
    Public Property 文字 As String = "永"
    Public Property 总数 As Integer = 1
    ''' <summary>
    ''' Working list of fonts, keyed by 名称. The whole list is serialized on every click, so the
    ''' saved file holds every listed font, not only the picked ones.
    ''' </summary>
    Dim 列表 As New List(Of 字库)
    Public 计数 As New List(Of 字库)
    Dim Dli As New List(Of 字体注释)
    ''' <summary>
    ''' 返回的指令
    ''' </summary>
    Public Event 返回指令(指令 As 单元事件, 编号 As 事件内容)
    Public Event 返回字库(K As 字库)

    ''' <summary>
    ''' If reading fails, a message box is shown and 计数 keeps its previous contents. A file that
    ''' deserializes to null becomes an empty list.
    ''' </summary>
    Private Sub 加载计数器()
        Try
            Dim s = (New WR).GetTxt(AppDomain.CurrentDomain.BaseDirectory & "Fonts\系统库\Sys.Fonts")
            计数 = JsonConvert.DeserializeObject(Of List(Of 字库))(s)
            If 计数 Is Nothing Then
                计数 = New List(Of 字库)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Copies 次数 from saved entries whose 名称 matches. Fonts with no saved entry keep 0, and saved
    ''' entries for fonts that are no longer listed are ignored.
    ''' </summary>
    Private Sub 更新字体库()
        加载计数器()
        For I = 0 To 列表.Count - 1
            Dim T = 计数.FindIndex(Function(x) x.名称 = 列表(I).名称)
            If T >= 0 Then
                列表(I).次数 = 计数(T).次数
            End If
        Next
    End Sub
    ''' <summary>
    ''' Raises the in-memory count first and then overwrites the file with all of 列表. A write
    ''' failure goes only to Trace, so the count still grows for this session.
    ''' </summary>
    Private Sub 更新计数器(z As String)
        Dim T = 列表.FindIndex(Function(x) x.名称 = z)
        If T >= 0 Then
            列表(T).次数 += 1
        End If
        Try
            Dim K As WR = New WR With {
                .FileName = AppDomain.CurrentDomain.BaseDirectory & "Fonts\系统库\Sys.Fonts",
                .FileValue = JsonConvert.SerializeObject(列表)
            }
            K.Create()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Li and Fbox are cleared together so the row-layout records match the buttons about to be
    ''' created.
    ''' </summary>
    Public Sub 字体()
        列表.Clear()
        Li.Clear()
        Fbox.Children.Clear()

        For Each fontFamily As FontFamily In Fonts.SystemFontFamilies
            ' 获取字体的所有语言名称
            Try
                Dim LS As LanguageSpecificStringDictionary = fontFamily.FamilyNames
                ' Uses the zh-cn family name when there is one, otherwise the first name
                ' available. Fonts with no names, or whose names throw, are skipped without
                ' notice.
                If LS.ContainsKey(XmlLanguage.GetLanguage("zh-cn")) Then
                    Dim s As String = Nothing
                    If LS.TryGetValue(XmlLanguage.GetLanguage("zh-cn"), s) Then
                        列表.Add(New 字库 With {.名称 = s, _
                                              .字体 = fontFamily})
                    End If
                ElseIf LS.Count > 0 Then
                    ' 如果没有中文名称，则使用第一个可用的语言版本
                    Dim K As String = LS.First.Value
                    列表.Add(New 字库 With {.名称 = K, _
                                          .字体 = fontFamily})
                End If
            Catch ex As Exception

            End Try

        Next
        更新字体库()
        列表 = 列表.OrderByDescending(Function(x) x.次数).ThenByDescending(Function(x) x.名称).ToList
        列表.ForEach(Sub(X)
                         Dim T As New MButton
                         T.Style = T.FindResource("DefaultMButtonZStyle")
                         AddHandler T.Click, AddressOf Button_Click
                         AddHandler T.MouseDoubleClick, AddressOf Button_MouseDoubleClick
                         AddHandler T.Loaded, AddressOf T_Loaded
                         T.FontFamily = X.字体
                         T.FIconSize = 32
                         T.FontSize = 12
                         T.Height = 90

                         T.Background = 颜色.白色笔刷
                         T.Foreground = 颜色.黑色笔刷
                         T.Content = X.名称
                         ' The icon shows the first character of the name, drawn in the font
                         ' itself.
                         T.MIcon = Left(X.名称, 1)
                         T.Padding = New System.Windows.Thickness(10)
                         T.Margin = New System.Windows.Thickness(2)
                         T.BorderBrush = 颜色.黑色笔刷
                         T.BorderThickness = New System.Windows.Thickness(1)
                         Fbox.Children.Add(T)

                     End Sub)

    End Sub
    Public Sub 筛选(s As String)
        Try
            ' Searches 列表 as last built by 字体, using a case-sensitive IndexOf. When nothing
            ' matches, the current buttons stay as they are and only a message is shown.
            Dim FT = 列表.FindAll(Function(x) x.名称.IndexOf(s) >= 0)
            If FT.Count <= 0 Then
                MsgBox("未发现相关字体")
                Exit Sub
            End If
            Li.Clear()
            Fbox.Children.Clear()
            FT.ForEach(Sub(X)
                           Dim T As New MButton
                           T.Style = T.FindResource("DefaultMButtonZStyle")
                           AddHandler T.Click, AddressOf Button_Click
                           AddHandler T.MouseDoubleClick, AddressOf Button_MouseDoubleClick
                           AddHandler T.Loaded, AddressOf T_Loaded
                           T.FontFamily = X.字体
                           T.FIconSize = 32
                           T.FontSize = 12
                           T.Height = 90

                           T.Background = 颜色.白色笔刷
                           T.Foreground = 颜色.黑色笔刷
                           T.Content = X.名称
                           T.MIcon = Left(X.名称, 1)
                           T.Padding = New System.Windows.Thickness(10)
                           T.Margin = New System.Windows.Thickness(2)
                           T.BorderBrush = 颜色.黑色笔刷
                           T.BorderThickness = New System.Windows.Thickness(1)
                           Fbox.Children.Add(T)

                       End Sub)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' With 编号 &gt;= 0 and left Shift held, 总数 copies of the template are made, each with 列 set to
    ''' 0..总数-1 inside the decomposed 编号. Otherwise a single unit is made, taking 编号 when it is
    ''' non-negative. The list replaces 内容.信息 before 返回指令 is raised.
    ''' </summary>
    Private Sub 接收指令(事件 As 单元事件, 内容 As 事件内容)
        Dim L As New List(Of RalnoLio.模板.单元)  '反馈信息
        内容.编号 = 编号  '反馈返回编号
        Dim D As RalnoLio.模板.单元 = JsonConvert.DeserializeObject(Of 模板.单元)(内容.信息)  '获取原信息
        If 编号 >= 0 Then
            If Keyboard.IsKeyDown(Key.LeftShift) Then   '按下SHIFT健，批量新建
                For I = 0 To 总数 - 1
                    Dim O As New CyvoTo.数据.编号
                    O.分解(编号)
                    O.列 = I
                    Dim T = RalnoLio.模板.新单(D)
                    T.编号 = O.合成
                    L.Add(T)

                Next
            Else  '否则仅新建一个，用于更新、或者查询指令
                D.编号 = 编号
                L.Add(D)
            End If

        Else   '未选中任何事件，用于新建
            L.Add(D)
        End If
        内容.信息 = JsonConvert.SerializeObject(L)

        RaiseEvent 返回指令(事件, 内容)

    End Sub

    Private Sub Button_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        MsgBox("因双击选择造成了很严重的BUG,故而当前选择字体只需单击即可")
    End Sub
    ''' <summary>
    ''' 名称 comes from the button's Content, which holds the same display name used in 列表, so 更新计数器
    ''' can find the entry.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Dim T As Button = sender
        Dim F As New 字库 With {
            .名称 = T.Content,
            .字体 = T.FontFamily
        }
        更新计数器(F.名称)
        RaiseEvent 返回字库(F)   '返回字库

    End Sub
    ''' <summary>
    ''' Row = Y / 94 truncated, because each row is 90 high plus 2+2 margin; for example, Y=188
    ''' gives row 2. When a new row begins, the previous button is widened by the leftover width
    ''' minus 3. With Fbox 800, X 600 and width 150, Sy is 50 and the width becomes 197.
    ''' </summary>
    Private Sub T_Loaded(sender As Object, e As RoutedEventArgs)

        Dim T As MButton = sender
        Dim Size As Size = New Size(T.ActualWidth, T.ActualHeight)
        ' 获取相对坐标
        Dim relativePosition As Point = T.TransformToAncestor(Fbox).Transform(New Point(0, 0))
        Dim K As New 坐标
        K.控件 = T
        K.坐标 = relativePosition
        K.尺寸 = Size
        K.组号 = Int(K.坐标.Y / 94)
        If K.组号 <> 新组号 Then
            新组号 = K.组号
            Dim Sy As Integer = Fbox.ActualWidth - Li.Last.坐标.X - Li.Last.尺寸.Width
            Li.Last.控件.Width = Li.Last.尺寸.Width + Sy - 3
        End If
        Li.Add(K)

    End Sub
    ''' <summary>
    ''' Row of the most recently loaded button, compared in T_Loaded to spot the start of a new row.
    ''' </summary>
    Private 新组号 As Integer = 0
    Dim Li As New List(Of 坐标)
    Public Class 坐标
        Public Property 控件 As New MButton
        Public Property 坐标 As New Point(0, 0)
        Public Property 尺寸 As Size = New Size(10, 10)
        Public Property 组号 As Integer = 0
    End Class
    ''' <summary>
    ''' A search box that is empty after trimming rebuilds the full list; any other text filters it.
    ''' </summary>
    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)
        新组号 = 0
        Dim K = Search.Text.Trim
        If K = "" Then
            字体()
        Else
            筛选(K)
        End If

    End Sub
    Public Class 字库
        Public Property 名称 As String = ""
        ''' <summary>
        ''' Number of times this font has been picked, loaded from and saved to the counts file.
        ''' </summary>
        Public Property 次数 As Integer = 0
        Public Property 字体 As FontFamily
    End Class
End Class
