' Implements a WPF input for a pair of sizes. Two text boxes hold X and Y, and the shared field 三
' mirrors them, with its Z component holding the 长宽比 link mode chosen from the 选择项 list. A
' non-blank text change cleans the box's value according to 输入类型 and stores it in 三. In a linked
' mode it also rewrites the other box. It then goes through 返回, which refreshes the millimetre
' hint in 附加 and calls 延迟执行 to raise 返回默认 or 返回三维. The flags 改X中 and 改Y中 mark a write made by code
' into the other box, so the nested handler does not push a value back.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports CyvoTo
Imports CyvoTo.替换
Imports CyvoTo.维度
Imports CyvoTo.数据
Imports CyvoTo.GDI
Imports CyvoTo.几何
Imports CyvoTo.CV
Imports FenmetraControls

Partial Public Class 二维输入
    ''' <summary>
    ''' These are the link modes, stored as a number in 三.Z. In the text handlers only 等值, 等比 and 小等
    ''' make one box follow the other. 小于 matches no case in either handler, and 选择项_重新选择 never sets
    ''' it.
    ''' </summary>
    Public Enum 长宽比
        各值 = 0
        等值 = 1
        等比 = 2
        极值 = 3
        小于 = 4
        小等 = 5
    End Enum
    ''' <summary>
    ''' 延迟执行 raises this event instead of 返回三维 when the default column is shown (有默认). It passes the
    ''' 默认值 checkbox state along with 三.
    ''' </summary>
    Public Event 返回默认(默认 As Boolean, 值 As 三维)
    Public Event 返回三维(值 As 三维)
    ''' <summary>
    ''' When False, 延迟执行 raises neither event, but 三 and the boxes still update.
    ''' </summary>
    Public Property 有返回 As Boolean = True
    ''' <summary>
    ''' This is the width-to-height ratio used by 等比. The X handler sets Y = X / 比例, rounded; for
    ''' example X=5 and 比例=2 give 2.5, which CInt makes 2.
    ''' </summary>
    Public Property 比例 As Double = 1
    ''' <summary>
    ''' Chooses how typed text is cleaned up and how the wheel steps. 闲置 has no case in either, so
    ''' its text is stored as typed and the wheel does nothing.
    ''' </summary>
    Public Property 输入类型 As 输入类型 = 输入类型.数字
    Public Property Xname As String
        Get
            Return ControlAttachProperty.GetLabel(参数X)
        End Get
        Set(ByVal value As String)
            ControlAttachProperty.SetLabel(参数X, value)
        End Set
    End Property

    Public Property Yname As String
        Get
            Return ControlAttachProperty.GetLabel(参数Y)
        End Get
        Set(ByVal value As String)
            ControlAttachProperty.SetLabel(参数Y, value)
        End Set
    End Property

    ''' <summary>
    ''' Writes the same width to both boxes, while the getter reads only the X box. Lwidth below
    ''' follows the same pattern.
    ''' </summary>
    Public Property 宽度 As Integer
        Get
            Return 参数X.Width
        End Get
        Set(ByVal value As Integer)
            参数X.Width = value
            参数Y.Width = value
        End Set
    End Property

    Public Property Lwidth As Integer
        Get
            Return ControlAttachProperty.GetLwidth(参数X)
        End Get
        Set(ByVal value As Integer)
            ControlAttachProperty.SetLwidth(参数X, value)
            ControlAttachProperty.SetLwidth(参数Y, value)
        End Set
    End Property

    ''' <summary>
    ''' Reads as the two box texts joined by a comma. Setting it copies both parsed values into 三
    ''' first and then writes the rounded numbers into the boxes, so the handlers can still relink
    ''' them. For example, in 等值, setting "30,40" on boxes that held other values ends with both at
    ''' 40, because the Y write runs last.
    ''' </summary>
    Public Property 参数 As String
        Get
            Return 参数X.Text + "," + 参数Y.Text
        End Get
        Set(ByVal value As String)
            Dim 二 As 二维 = 转二维(value)
            三.X = 二.X
            三.Y = 二.Y
            参数X.Text = CInt(二.X)
            参数Y.Text = CInt(二.Y)
        End Set
    End Property


    ''' <summary>
    ''' X and Y mirror the boxes. Z holds a 长宽比 value, which the handlers read and 选择项_重新选择 sets.
    ''' </summary>
    Dim 三 As New 三维(50, 50, 0)
    ''' <summary>
    ''' Replaces 三 as a whole, including the mode in Z, and then writes the rounded X and Y into the
    ''' boxes. Their handlers then apply the new mode to the values.
    ''' </summary>
    Public Property 三相 As 三维
        Get
            Return 三
        End Get
        Set(ByVal value As 三维)
            三 = value
            参数X.Text = CInt(value.X)
            参数Y.Text = CInt(value.Y)
        End Set
    End Property

    ''' <summary>
    ''' The setter applies the style resource named after the icon's font plus 标 and shows the icon
    ''' glyph. If the found resource is not a Style, TryCast leaves Style as Nothing.
    ''' </summary>
    Public Property 连接符 As String
        Get
            Return 替换.图标(Link.Content).文本
        End Get
        Set(ByVal value As String)
            Dim 字体图标 As 字体图标 = 替换.图标(value)
            Link.Style = TryCast(FindResource(字体图标.字体 + "标"), Style)
            Link.Content = 字体图标.图标
        End Set
    End Property

    Public Property 待选项 As String
        Get
            Return 列表转字符串(选择项.列表)
        End Get
        Set(ByVal value As String)
            ' The check reads 项目名称 at set time, so set the name first. For 单元尺寸 the list value is
            ' ignored and the millimetre hint takes the list's place.
            If 项目名称 <> "单元尺寸" Then
                选择项.Visibility = Visibility.Visible
                附加.Visibility = Visibility.Collapsed
                选择项.列值 = 字符串转列表(value, ",")
                选择项.重载()
            Else
                选择项.Visibility = Visibility.Collapsed
                附加.Visibility = Visibility.Visible
            End If
        End Set
    End Property

    ''' <summary>
    ''' This property and the five that follow forward to 选择项 and call its 设置 so the change takes
    ''' effect.
    ''' </summary>
    Public Property 间距 As Integer
        Get
            Return 选择项.间距
        End Get
        Set(ByVal value As Integer)
            选择项.间距 = value
            选择项.设置()
        End Set
    End Property

    Public Property 倒角 As Integer
        Get
            Return 选择项.倒角
        End Get
        Set(ByVal value As Integer)
            选择项.倒角 = value
            选择项.设置()
        End Set
    End Property

    Public Property 字号 As Integer
        Get
            Return 选择项.字号
        End Get
        Set(ByVal value As Integer)
            选择项.字号 = value
            选择项.设置()
        End Set
    End Property

    Public Property 标号 As Integer
        Get
            Return 选择项.标号
        End Get
        Set(ByVal value As Integer)
            选择项.标号 = value
            选择项.设置()
        End Set
    End Property

    Public Property 标距 As Thickness
        Get
            Return 选择项.标距
        End Get
        Set(ByVal value As Thickness)
            选择项.标距 = value
            选择项.设置()
        End Set
    End Property

    Public Property 高度 As Integer
        Get
            Return 选择项.高度
        End Get
        Set(ByVal value As Integer)
            选择项.高度 = value
            选择项.设置()
        End Set
    End Property

    Public Property 有默认 As Boolean
        Get
            ' The default column is shown or hidden through its width: the setter uses 69 to show
            ' it and 0 to hide it, and the getter treats any width above 1 as shown. 延迟执行 relies
            ' on this to pick its event.
            Return IIf(默认项.Width.Value > 1, True, False)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                默认项.Width = New GridLength(69)
            Else
                默认项.Width = New GridLength(0)
            End If
            默认值.IsChecked = value
        End Set
    End Property

    Public Property 默认 As String
        Get
            ' Stored in 选择项 as a short through 字符串转短整, after which the list is reloaded.
            Return 短整转字符串(选择项.默认)
        End Get
        Set(ByVal value As String)
            选择项.默认 = 字符串转短整(value)
            选择项.重载()
        End Set
    End Property

    Public Property 背色 As SolidColorBrush
        Get
            ' The setter colours both the name label and the link, while the getter reads only the
            ' link. 字色 works the same way.
            Return Link.Background
        End Get
        Set(ByVal value As SolidColorBrush)
            名称.Background = value
            Link.Background = value
        End Set
    End Property
    Public Property 字色 As SolidColorBrush
        Get
            Return Link.Foreground
        End Get
        Set(ByVal value As SolidColorBrush)
            名称.Foreground = value
            Link.Foreground = value
        End Set
    End Property

    Public Property 边色 As SolidColorBrush
        Get
            Return 边框.BorderBrush
        End Get
        Set(ByVal value As SolidColorBrush)
            边框.BorderBrush = value
        End Set
    End Property

    Public Property 边线 As Thickness
        Get
            Return 边框.BorderThickness
        End Get
        Set(ByVal value As Thickness)
            边框.BorderThickness = value
        End Set
    End Property


    ''' <summary>
    ''' Cleans the X text, lets the mode derive a Y from it, stores X, writes Y into the other box
    ''' when the mode is linked, and then reports. When a cleanup case rewrites 参数X.Text, this
    ''' handler runs again on the new text before the outer run continues.
    ''' </summary>
    Private Sub 参数X_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            ' Blank text changes nothing, so the user can clear the box before typing.
            If 参数X.Text.Trim = "" Then Exit Sub

            返回提示 = "参数X"
            Select Case 输入类型
                ' CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4. Text that is not
                ' a number throws, and the error is only traced.
                Case 输入类型.整数
                    参数X.Text = CInt(参数X.Text)

                Case 输入类型.数字
                    ' Negative values are clamped to 0; positive fractions are kept.
                    If 转数字(参数X.Text) < 0 Then
                        参数X.Text = 0
                    End If

                Case 输入类型.正数
                    ' Values below 1 become 1, so 0.4 turns into 1.
                    If 转数字(参数X.Text) < 1 Then
                        参数X.Text = 1
                    End If
            End Select

            ' 三.Z holds a 长宽比 value. 三.X is still the previous width here, so 小等 sets Y to the
            ' larger of the old Y and the new X. 各值, 极值 and values not listed leave Y
            ' unchanged.
            Select Case 三.Z
                Case 长宽比.各值, 长宽比.极值

                Case 长宽比.等值

                    三.Y = 参数X.Text
                Case 长宽比.等比
                    三.Y = CInt(转数字(参数X.Text) / 比例)
                Case 长宽比.小等
                    三.Y = IIf(三.Y >= CInt(参数X.Text), 三.Y, CInt(参数X.Text))
            End Select

            三.X = CInt(参数X.Text)
            ' Only a linked mode changes Y, and a run nested in the Y handler leaves the typed Y.
            If Not 改Y中 AndAlso (三.Z = 长宽比.等值 Or 三.Z = 长宽比.等比 Or 三.Z = 长宽比.小等) Then
                改X中 = True
                参数Y.Text = 三.Y
                改X中 = False
            End If

            返回("参数X的改变")
        Catch ex As Exception
            ' A failure ends the run here. 三.Y may already have changed while 三.X has not, and no
            ' event is raised.
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Works like the X handler, but the order differs: the linked X is written first and 三.Y is
    ''' stored last. Any Y that the nested X run derived is therefore replaced by the typed height.
    ''' </summary>
    Private Sub 参数Y_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            If 参数Y.Text.Trim = "" Then Exit Sub
            返回提示 = "参数Y"

            Select Case 输入类型
                Case 输入类型.整数
                    参数Y.Text = CInt(参数Y.Text)

                Case 输入类型.数字

                    If 转数字(参数Y.Text) < 0 Then
                        参数Y.Text = 0
                    End If

                Case 输入类型.正数
                    If 转数字(参数Y.Text) < 1 Then
                        参数Y.Text = 1
                    End If

            End Select

            ' In 等比, X = Y × 比例, rounded; for example Y=100 and 比例=2 give X=200. 三.Y is still
            ' the old height here, so 小等 keeps the smaller of the old X and the new Y.
            ' A run nested in the X handler keeps the typed X, so rounding cannot rewrite it.
            If Not 改X中 Then
                Select Case 三.Z
                    Case 长宽比.各值, 长宽比.极值

                    Case 长宽比.等值

                        三.X = 参数Y.Text
                    Case 长宽比.等比
                        三.X = CInt(转数字(参数Y.Text) * 比例)

                    Case 长宽比.小等
                        三.X = IIf(三.X <= CInt(参数Y.Text), 三.X, CInt(参数Y.Text))
                End Select
                改Y中 = True
                参数X.Text = 三.X
                改Y中 = False
            End If
            三.Y = CInt(参数Y.Text)

            返回("参数Y的改变")
        Catch ex As Exception
            ' As on the X side, an exception skips both the storing of Y and the report.
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Option text that matches no case keeps the current mode. 三 is rebuilt from the boxes and
    ''' reported even when 序号 is out of range. Here, 等比 divides without rounding.
    ''' </summary>
    Private Sub 选择项_重新选择() Handles 选择项.重新选择
        Try
            ' An empty selection skips everything, including the report.
            If 选择项.选项.Count > 0 Then
                ' Only the first selected index is used.
                Dim 序号 = 选择项.选项(0)
                If 序号 < 选择项.列表.Count Then
                    Dim 值 = 选择项.列表(序号).Val
                    Select Case 值
                        Case "长宽等值", "等值"
                            三.Z = 长宽比.等值
                        Case "等比", "保持纵横比"
                            三.Z = 长宽比.等比
                        ' 极值 only turns off linking in the text handlers; no size is set here.
                        Case "全画幅尺寸", "全幅", "全画幅"
                            三.Z = 长宽比.极值
                        Case "长宽各值", "各值"
                            三.Z = 长宽比.各值
                        Case "自定义", "自定义尺寸"
                            三.Z = 长宽比.各值
                    End Select
                End If
                三.X = 转数字(参数X.Text)
                三.Y = IIf(三.Z = 长宽比.等比, 三.X / 比例, 转数字(参数Y.Text))

                返回("选择项_重新选择")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each wheel event steps X by exactly one, whatever the size of Delta. The new text then
    ''' passes through 参数X_TextChanged for clamping and linking. 取数 is an Integer, so 2.5 is first
    ''' rounded to 2 and then stepped to 3 or 1. For 数字 and 正数, stepping down stops at 0, and the 正数
    ''' handler then lifts 0 back to 1.
    ''' </summary>
    Private Sub 参数X_MouseWheel(sender As Object, e As MouseWheelEventArgs)

        Try

            Select Case 输入类型
                Case 输入类型.整数
                    Dim 取数 As Integer = 转数字(参数X.Text)
                    参数X.Text = IIf(e.Delta > 0, 取数 + 1, 取数 - 1)

                Case 输入类型.数字
                    Dim 取数 As Integer = 转数字(参数X.Text)
                    参数X.Text = IIf(e.Delta > 0, 取数 + 1, IIf(取数 > 0, 取数 - 1, 取数))

                Case 输入类型.正数
                    Dim 取数 As Integer = 转数字(参数X.Text)
                    参数X.Text = IIf(e.Delta > 0, 取数 + 1, IIf(取数 > 0, 取数 - 1, 取数))
            End Select

        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

        ' Marking the event handled keeps the wheel from also scrolling a parent, even for 闲置,
        ' where nothing changes.
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Steps the same way as the X wheel, but exceptions are dropped without tracing.
    ''' </summary>
    Private Sub 参数Y_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        Try
            Select Case 输入类型
                Case 输入类型.整数
                    Dim 取数 As Integer = 转数字(参数Y.Text)
                    参数Y.Text = IIf(e.Delta > 0, 取数 + 1, 取数 - 1)


                Case 输入类型.数字

                    Dim 取数 As Integer = 转数字(参数Y.Text)
                    参数Y.Text = IIf(e.Delta > 0, 取数 + 1, IIf(取数 > 0, 取数 - 1, 取数))


                Case 输入类型.正数

                    Dim 取数 As Integer = 转数字(参数Y.Text)
                    参数Y.Text = IIf(e.Delta > 0, 取数 + 1, IIf(取数 > 0, 取数 - 1, 取数))

            End Select
        Catch ex As Exception
        End Try
        e.Handled = True
    End Sub

    Private Sub 参数X_MouseMove(sender As Object, e As MouseEventArgs)

        ' The tooltip is recomputed on every move. Its hint about wheel stepping is cleared for
        ' 闲置, which does not step.
        If 输入类型 <> 输入类型.闲置 Then
            参数X.ToolTip = "滚动鼠标滚轮可快速加减数字"
        Else
            参数X.ToolTip = ""
        End If
    End Sub

    Private Sub 参数Y_MouseMove(sender As Object, e As MouseEventArgs)

        If 输入类型 <> 输入类型.闲置 Then
            参数Y.ToolTip = "滚动鼠标滚轮可快速加减数字"
        Else
            参数Y.ToolTip = ""
        End If
    End Sub
#Region "属性"
    Public Property 项目名称 As String
        Get
            ' Setting the name also sets 选择项's group name. It rebuilds the tooltip as the name
            ' followed by a full-width colon and 提示 when 提示 is not empty.
            Return 名称.Content
        End Get
        Set(ByVal value As String)
            名称.Content = value
            名称.ToolTip = value + IIf(提示 = "", "", "：" & 提示)
            选择项.组名 = value
        End Set
    End Property
    ''' <summary>
    ''' Kept in a field so the tooltip can be rebuilt from either 项目名称 or 提示.
    ''' </summary>
    Private _提示 As String = ""
    Public Property 提示 As String
        Get
            Return _提示
        End Get
        Set(ByVal value As String)
            _提示 = value

            名称.ToolTip = 项目名称 + IIf(value = "", "", "：" & value)

        End Set
    End Property

    Private 返回提示 As String = ""
    ''' <summary>
    ''' These are re-entry guards: 改Y中 is True while the Y handler writes the X box, and 改X中 while
    ''' the X handler writes the Y box.
    ''' </summary>
    Private 改Y中 As Boolean = False
    Private 改X中 As Boolean = False
    Private _总宽 As Integer = 0
    ''' <summary>
    ''' 隐藏 restores this width when it expands the control; it is 0 until set.
    ''' </summary>
    Public Property 总宽 As Integer
        Get
            Return _总宽
        End Get
        Set(ByVal value As Integer)
            _总宽 = value
        End Set
    End Property

    Public Property 项目图标 As String
        Get
            Return ControlAttachProperty.GetMIcon(名称)
        End Get
        Set(ByVal value As String)
            ControlAttachProperty.SetMIcon(名称, value)
        End Set
    End Property
#End Region

    Private Sub 名称_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles 名称.MouseUp

        RaiseEvent 返回操作(RalnoLio.模板.属性控件类型.输入框, 项目名称, RalnoLio.模板.鼠标动作.单击)
    End Sub

    Public Event 返回操作(类型 As RalnoLio.模板.属性控件类型, 名称 As String, 操作 As RalnoLio.模板.鼠标动作)

    ''' <summary>
    ''' With True, it toggles between a collapsed square (width set to the current height, 名称 marked
    ''' read-only) and the full 总宽 width. The read-only flag is the collapsed-state marker. With
    ''' False, it always collapses.
    ''' </summary>
    Public Sub 隐藏(可视 As Boolean)
        If 可视 Then
            If ControlAttachProperty.GetReadOnly(名称) = False Then

                ControlAttachProperty.SetReadOnly(名称, True)
                Me.Width = Me.Height

            Else
                ControlAttachProperty.SetReadOnly(名称, False)
                Me.Width = 总宽
            End If
        Else
            ControlAttachProperty.SetReadOnly(名称, True)
            Me.Width = Me.Height
        End If
    End Sub

    ''' <summary>
    ''' Reporting on click lets 返回默认 carry the checkbox's new state.
    ''' </summary>
    Private Sub 默认值_Click(sender As Object, e As RoutedEventArgs)
        返回("默认值点击")
    End Sub


    ''' <summary>
    ''' Rebuilds the hint from both current box texts converted with 替换.像素为毫米 and then raises the
    ''' change event straight away.
    ''' </summary>
    Private Sub 返回(数据 As String)
        附加.Text = "  ≈ " & CStr(替换.像素为毫米(转数字(参数X.Text))) + "mm  X " & CStr(替换.像素为毫米(转数字(参数Y.Text))) & "mm"
        延迟执行()
    End Sub

    ''' <summary>
    ''' When v is True, runs 延迟执行 through the application dispatcher at SystemIdle, its lowest
    ''' priority. Invoke does not return until that call has run.
    ''' </summary>
    Private Sub QQ_可否执行(v As Boolean, Z As Integer)
        If v Then
            Trace.WriteLine("QQ_可否执行===")
            Application.Current.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.SystemIdle, New Action(Sub()
                                                                                                                         延迟执行()
                                                                                                                     End Sub))
        End If
    End Sub

    ''' <summary>
    ''' Raises exactly one of the two events, and only when 有返回 is set. Subscribers receive the live
    ''' 三. Exceptions thrown by subscriber handlers are swallowed here.
    ''' </summary>
    Private Sub 延迟执行()
        If 有返回 Then
            Try
                If 有默认 Then
                    RaiseEvent 返回默认(默认值.IsChecked.Value, 三)
                Else
                    RaiseEvent 返回三维(三)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

End Class
