' A WPF control that pairs a text box with mode-dependent buttons for editing text, inserting
' symbols and loading files, and passes results to its host through two events. Setting 类型 decides
' which buttons are visible, and it also decides how text is treated: outside 矢量 mode, whitespace
' that is loaded, pasted or set through 文字 is turned into the □ marker. In 矢量 mode, loading a PNG
' raises 返回指令 with the text read from the image, and the save and reference buttons raise it with
' the box's text. Since 文字 reads 类型, set 类型 first.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Class 输入按钮
    ''' <summary>
    ''' Raised on every text change while 有返回 is True, including changes made by code such as the 文字
    ''' setter and the button handlers.
    ''' </summary>
    Public Event 文字更改(s As String)
    ''' <summary>
    ''' The command kind tells the host the source: 打开数据 from a loaded PNG, 更改 from 保存, and 编辑 from
    ''' 参考.
    ''' </summary>
    Public Event 返回指令(指令 As RalnoLio.模板.单元事件, s As String)
    Enum 按钮类型
        文本
        符号
        矢量
    End Enum
    Public Property 有返回 As Boolean = True
    ''' <summary>
    ''' The initializer sets only this field, so Btn's icon changes only when the 图标 setter runs,
    ''' after conversion by CyvoTo.替换.图标输入.
    ''' </summary>
    Private _图标 As String = "F145"
    Public Property 图标 As String
        Set(value As String)
            _图标 = value
            Btn.MIcon = CyvoTo.替换.图标输入(value)
        End Set
        Get
            Return _图标
        End Get
    End Property
    Public Property 提示 As String
        Set(value As String)
            FenmetraControls.ControlAttachProperty.SetWatermark(Me.输入, value)
        End Set
        Get
            Return FenmetraControls.ControlAttachProperty.GetWatermark(Me.输入)
        End Get
    End Property
    Public Property 文字 As String
        Set(value As String)
            ' Only plain spaces are replaced here, so "a b" becomes "a□b". Tabs and newlines are
            ' kept, unlike the \s replacement used when loading and pasting.
            If Me.类型 = 按钮类型.矢量 Then
                输入.Text = value
            Else
                输入.Text = value.Replace(" ", "□")
            End If
        End Set
        Get
            Return 输入.Text
        End Get
    End Property
    Public Property 按钮宽 As Integer
        Set(value As Integer)
            ' The width is in pixels. The getter converts Value back with CInt, which rounds.
            BRect.Width = New GridLength(value)
        End Set
        Get
            Return CInt(BRect.Width.Value)
        End Get
    End Property
    Public Property 标号 As Integer
        Set(value As Integer)
            Btn.FIconSize = value
        End Set
        Get
            Return Btn.FIconSize
        End Get
    End Property
    Public Property 背色 As SolidColorBrush
        Set(value As SolidColorBrush)
            Xbox.Background = value
        End Set
        Get
            Return Xbox.Background
        End Get
    End Property

    Private Sub TextBox_TextChanged(sender As Object, e As TextChangedEventArgs)
        If 有返回 = True Then
            RaiseEvent 文字更改(输入.Text)
        End If
    End Sub
    ''' <summary>
    ''' As with 图标, the initializer does not run the setter, so the visibility at startup comes from
    ''' the markup.
    ''' </summary>
    Private _类型 As 按钮类型 = 按钮类型.符号
    Public Property 类型 As 按钮类型
        Set(value As 按钮类型)
            _类型 = value
            ' Each branch sets all eight elements, so switching between modes never leaves a
            ' button visible from an earlier mode.
            Select Case value
                Case 按钮类型.符号
                    Me.Btn.Visibility = Windows.Visibility.Visible
                    Me.加载.Visibility = Windows.Visibility.Collapsed
                    Me.参考.Visibility = Windows.Visibility.Collapsed
                    Me.保存.Visibility = Windows.Visibility.Collapsed
                    Me.清除标点.Visibility = Windows.Visibility.Collapsed
                    Me.清除空格.Visibility = Windows.Visibility.Collapsed
                    Me.保留汉字.Visibility = Windows.Visibility.Collapsed
                    Me.清除全部.Visibility = Windows.Visibility.Collapsed

                Case 按钮类型.文本
                    Me.Btn.Visibility = Windows.Visibility.Collapsed
                    Me.加载.Visibility = Windows.Visibility.Visible
                    Me.参考.Visibility = Windows.Visibility.Collapsed
                    Me.保存.Visibility = Windows.Visibility.Collapsed
                    Me.清除标点.Visibility = Windows.Visibility.Visible
                    Me.清除空格.Visibility = Windows.Visibility.Visible
                    Me.保留汉字.Visibility = Windows.Visibility.Visible
                    Me.清除全部.Visibility = Windows.Visibility.Visible
                Case 按钮类型.矢量
                    Me.Btn.Visibility = Windows.Visibility.Collapsed
                    Me.加载.Visibility = Windows.Visibility.Visible
                    Me.参考.Visibility = Windows.Visibility.Visible
                    Me.保存.Visibility = Windows.Visibility.Visible
                    Me.清除标点.Visibility = Windows.Visibility.Collapsed
                    Me.清除空格.Visibility = Windows.Visibility.Collapsed
                    Me.保留汉字.Visibility = Windows.Visibility.Collapsed
                    Me.清除全部.Visibility = Windows.Visibility.Collapsed
            End Select


        End Set
        Get
            Return _类型
        End Get
    End Property

    Private Sub Btn_Click(sender As Object, e As RoutedEventArgs)
        ' Only 符号 mode opens the symbol dialog. 文本 does nothing, and 矢量 has no case here.
        Select Case Me.类型
            Case 按钮类型.文本

            Case 按钮类型.符号
                Dim x As New 特殊字符选择
                ' A fresh dialog and handler are created on each click. ShowDialog blocks until
                ' the dialog closes.
                AddHandler x.返回符号, AddressOf Me.符号_返回符号
                x.ShowDialog()

        End Select
    End Sub

    ''' <summary>
    ''' Inserts str at the caret and moves the caret forward by one. For example, inserting "⏎" at
    ''' position 3 leaves the caret at 4. Assigning Text raises TextChanged, so 文字更改 fires as well.
    ''' </summary>
    Private Sub 符号_返回符号(str As String)
        Dim tmp = 输入.Text
        Dim i = 输入.SelectionStart
        tmp = tmp.Insert(i, str)
        Trace.WriteLine(tmp)
        输入.Text = tmp
        输入.SelectionStart = i + 1
        输入.Focus()
    End Sub

    Private Sub 清除_Click(sender As Object, e As RoutedEventArgs)
        输入.Text = ""
    End Sub

    Private Sub 加载_Click(sender As Object, e As RoutedEventArgs)
        Select Case 类型
            Case 按钮类型.矢量
                Try
                    Dim 路径 = New CyvoTo.Ford().GetAs(AppDomain.CurrentDomain.BaseDirectory & "LIB\SVG\", "模板 (*.jpg)|*.jpg|模板文件 (*.png)|*.png")
                    ' An empty path skips all processing. The filter offers .jpg files, but only a
                    ' .png suffix is accepted.
                    If 路径 <> "" Then
                        Select Case CyvoTo.文件.后缀(路径)
                            Case CyvoTo.文件.后缀类型.png
                                Dim pt = CyvoTo.EXIF.Img.读PNG(路径)
                                ' The text read from the PNG has "(" removed and is converted by
                                ' UT转汉字 before it goes to the host.
                                pt = pt.Replace("(", "")
                                pt = CyvoTo.替换.UT转汉字(pt)
                                RaiseEvent 返回指令(RalnoLio.模板.单元事件.打开数据, pt)
                            Case Else
                                FenmetraControls.Msg.Warning("该文件不是合格模块文件", 200, Nothing, 14)
                        End Select
                    End If

                Catch ex As Exception
                    MsgBox("该模块文件无效或已经失效，请重新选择")
                    Trace.WriteLine(ex.ToString)
                End Try
            Case Else
                Dim Fc As New CyvoTo.Ford
                Dim FilePath As String = Fc.GetAs(AppDomain.CurrentDomain.BaseDirectory & "小初高诗词文言文", "文本文件(*.txt)|*.txt")
                Dim tmp As String = New CyvoTo.Text().GetTxt(FilePath)
                Dim reg As New Text.RegularExpressions.Regex("\s")
                ' Every whitespace character, newlines included, becomes □, and the result is
                ' appended to the existing text, so "床前\n明月" adds "床前□明月".
                If 类型 <> 按钮类型.矢量 Then tmp = reg.Replace(tmp, "□")

                输入.Text += tmp
        End Select
    End Sub

    Private Sub 保留汉字_Click(sender As Object, e As RoutedEventArgs)
        输入.Text = CyvoTo.替换.保留汉字(输入.Text)
    End Sub

    Private Sub 清除空格_Click(sender As Object, e As RoutedEventArgs)
        ' □ markers are removed first and real whitespace second, so both kinds of spacing
        ' disappear.
        Dim tmp = Text.RegularExpressions.Regex.Replace(输入.Text, "□", "")
        tmp = Text.RegularExpressions.Regex.Replace(tmp, "\s", "")
        输入.Text = tmp
    End Sub

    Private Sub 清除标点_Click(sender As Object, e As RoutedEventArgs)
        输入.Text = Text.RegularExpressions.Regex.Replace(输入.Text, "[\p{P}*]", "□")
    End Sub
    Private Sub Tbox_PreviewKeyUp(sender As Object, e As KeyEventArgs)
    End Sub

    Private Sub 保存_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' RaiseEvent calls the host's handlers synchronously, so exceptions they throw are
            ' caught and shown here.
            RaiseEvent 返回指令(RalnoLio.模板.单元事件.更改, 输入.Text)

        Catch ex As Exception
            MsgBox(ex.Message)
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    Private Sub 参考_Click(sender As Object, e As RoutedEventArgs)
        Try
            RaiseEvent 返回指令(RalnoLio.模板.单元事件.编辑, 输入.Text)

        Catch ex As Exception
            MsgBox(ex.Message)
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the built-in paste. The clipboard text replaces the current selection, with
    ''' whitespace turned into □ outside 矢量 mode.
    ''' </summary>
    Private Sub CommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            Dim 剪贴文本 = Clipboard.GetText()

            Dim reg As New Text.RegularExpressions.Regex("\s")
            Dim 粘贴文本 = 剪贴文本
            If 类型 <> 按钮类型.矢量 Then 粘贴文本 = reg.Replace(剪贴文本, "□")
            输入.SelectedText = 粘贴文本
            输入.SelectionStart += Len(粘贴文本)
            输入.SelectionLength = 0
            ' Marking the event handled stops the default paste from inserting the text a second
            ' time.
            e.Handled = True
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Enter inserts the ⏎ marker, and PageUp, PageDown and Insert insert ↹, all through the same
    ''' caret insertion used for dialog symbols.
    ''' </summary>
    Private Sub 输入_KeyUp(sender As Object, e As KeyEventArgs)
        Select Case e.Key
            Case Key.Enter
                符号_返回符号("⏎")
            Case Key.PageUp, Key.PageDown, Key.Insert
                符号_返回符号("↹")
        End Select
    End Sub
End Class
