' Property-row control for picking a color, with a title label, a swatch showing the current
' color's name and an optional default checkbox. Clicking the swatch opens a 颜色选择器 dialog whose
' ReColor callback repaints the swatch and reports the pick through 返回颜色. The checkbox reports
' through the same event, and title clicks raise 返回操作 instead.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports CyvoTo
Imports FenmetraControls
Imports Newtonsoft.Json
Imports RalnoLio
Imports RalnoLio.模板

Partial Public Class 颜色选择
    Public Event 返回颜色(色 As 颜色.色彩)
    ''' <summary>
    ''' 设定是否有默认
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property 有默认 As Boolean
        Get
            ' The default column counts as shown only when wider than 1, so the setter's widths of
            ' 69 and 0 read back as True and False.
            Return IIf(默认项.Width.Value > 1, True, False)
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                默认项.Width = New GridLength(69)
            Else
                默认项.Width = New GridLength(0)
            End If
            默认值.IsChecked = value
        End Set
    End Property
    Public Property 背色 As SolidColorBrush
        Get
            Return 名称.Background
        End Get
        Set(value As SolidColorBrush)
            名称.Background = value
        End Set
    End Property
    Public Property 字色 As SolidColorBrush
        Get
            Return 名称.Foreground
        End Get
        Set(value As SolidColorBrush)
            名称.Foreground = value
        End Set
    End Property
    Public Property 选色 As SolidColorBrush
        Get
            Return 当选色.Background
        End Get
        Set(value As SolidColorBrush)

            当选色.Background = value
            ' The swatch takes its name, contrasting text color and final background from the 色彩
            ' that 找色 returns, not from the brush passed in.
            Dim c As 颜色.色彩 = 颜色.找色(value)
            当选色.Foreground = New SolidColorBrush(c.反色)
            当选色.Content = c.名称
            当选色.Background = New SolidColorBrush(c.色彩)
        End Set
    End Property
    Public Property 边色 As SolidColorBrush
        Get
            Return 边框.BorderBrush
        End Get
        Set(value As SolidColorBrush)
            边框.BorderBrush = value
        End Set
    End Property
    Public Property 边线 As Thickness
        Get
            Return 边框.BorderThickness
        End Get
        Set(value As Thickness)
            边框.BorderThickness = value
        End Set
    End Property
    Private Sub Label_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Trace.WriteLine(选色.Color.ToString)
        Dim bb As 颜色.色彩 = New 颜色.色彩
        bb = 颜色.找色(选色)
        ' A new dialog is created on each click, seeded with the current swatch color; ShowDialog
        ' blocks until it closes.
        Dim cp As New 颜色选择器
        cp.SelColor = bb
        AddHandler cp.ReColor, AddressOf Cp_ReColor
        cp.ShowDialog()
    End Sub
    ''' <summary>
    ''' An explicit pick clears the default checkbox after the event fires.
    ''' </summary>
    Private Sub Cp_ReColor(s As 颜色.色彩)
        Try
            当选色.Foreground = New SolidColorBrush(s.反色)
            当选色.Content = s.名称
            当选色.Background = New SolidColorBrush(s.色彩)
            RaiseEvent 返回颜色(s)
            默认值.IsChecked = False
        Catch ex As Exception

        End Try

    End Sub
    Private Sub 默认值_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim s As 颜色.色彩 = 颜色.找色(选色)
            ' When checked, the transparent color is reported in place of the swatch color;
            ' unchecking reports the swatch color again.
            If 默认值.IsChecked = True Then
                s = 颜色.找色(颜色.透明笔刷)
            End If

            RaiseEvent 返回颜色(s)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The tooltip joins name and hint with a full-width colon, e.g. name "Fill" and hint "inner"
    ''' give "Fill：inner"; an empty hint leaves just "Fill".
    ''' </summary>
    Public Property 项目名称 As String
        Get
            Return 名称.Content
        End Get
        Set(value As String)
            名称.Content = value
            名称.ToolTip = value & IIf(提示 = "", "", "：" & 提示)
        End Set
    End Property
    Public Property 提示 As String
        Get
            Return _提示
        End Get
        Set(value As String)
            _提示 = value
            名称.ToolTip = 项目名称 & IIf(value = "", "", "：" & value)
        End Set
    End Property

    Public Property 项目图标 As String
        Get
            Return ControlAttachProperty.GetMIcon(名称)
        End Get
        Set(value As String)
            ControlAttachProperty.SetMIcon(名称, value)
        End Set
    End Property
    Private Sub 名称_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles 名称.MouseUp
        ' Title clicks are reported as a generic property-control action tagged as a color
        ' control.
        RaiseEvent 返回操作(属性控件类型.颜色, 项目名称, 鼠标动作.点击标题)
    End Sub
    Public Event 返回操作(类型 As 属性控件类型, 名称 As String, 操作 As 鼠标动作)
    ''' <summary>
    ''' Starts empty so the tooltip's empty-hint check holds before 提示 is ever set.
    ''' </summary>
    Private _提示 As String = ""
End Class
