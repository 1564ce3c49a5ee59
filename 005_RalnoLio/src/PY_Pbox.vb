Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports CyvoTo

''' <summary>
''' A pinyin card: the reading of 卡.卡片 in a band over a DWB cell drawing the character. The cell's M
''' is 卡 itself, so what is set on 卡 is what the cell draws. The card is 尺寸.Height tall; the band
''' takes the part above the square character cell.
''' </summary>
Public Class PY_Pbox
    Inherits UserControl

    Public Property 卡 As 模板.字卡
        Get
            Return _卡
        End Get
        Set(value As 模板.字卡)
            _卡 = value
            字.M = value
        End Set
    End Property
    Private _卡 As New 模板.字卡
    Public Property 版本 As 软件版本 = 0
    Public Event 返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)

    Private ReadOnly 音 As New TextBlock With {.HorizontalAlignment = HorizontalAlignment.Center, .VerticalAlignment = VerticalAlignment.Center}
    Private ReadOnly 音框 As New Border With {.Child = 音}
    Private ReadOnly 字 As New DWB
    Private ReadOnly 盒 As New DockPanel

    Public Sub New()
        字.M = _卡
        DockPanel.SetDock(音框, Dock.Top)
        盒.Children.Add(音框)
        盒.Children.Add(字)
        Content = 盒
        AddHandler 字.返回指令, Sub(指令, 内容) RaiseEvent 返回指令(指令, 内容)
        AddHandler 字.PreviewMouseDoubleClick, Sub(s, e) Li_Pbox.单元指令(s, 版本, Sub(z, n) RaiseEvent 返回指令(z, n))
    End Sub

    Public Property FontF As FontFamily
        Get
            Return 卡.字体
        End Get
        Set(value As FontFamily)
            卡.字体 = value
            SetT()
        End Set
    End Property
    Public Property Fsize As Double
        Get
            Return 卡.字号
        End Get
        Set(value As Double)
            卡.字号 = value
            SetT()
        End Set
    End Property
    ''' <summary>Text opacity as a fraction (1 = opaque).</summary>
    Public Property Wop As Double
        Get
            Return 卡.文字透明 / 100
        End Get
        Set(value As Double)
            卡.文字透明 = value * 100
            SetT()
        End Set
    End Property
    ''' <summary>Grid opacity as a fraction.</summary>
    Public Property Dop As Double
        Get
            Return 卡.底格透明 / 100
        End Get
        Set(value As Double)
            卡.底格透明 = value * 100
            SetD()
        End Set
    End Property
    Public Property Bcolor As SolidColorBrush
        Get
            Return 卡.线框颜色
        End Get
        Set(value As SolidColorBrush)
            卡.线框颜色 = value
            SetB()
        End Set
    End Property

    ''' <summary>The reading and the character of 卡.卡片.</summary>
    Public Sub SetCon()
        音.Text = 卡.卡片.读音
        字.SetCon()
    End Sub

    Public Sub SetT()
        音.FontFamily = 模板.字库.拼音
        音.FontSize = Math.Max(卡.尺寸.Height - 卡.尺寸.Width, 1) * 0.6
        音.Foreground = 卡.文字颜色
        音.Opacity = 卡.文字透明 / 100
        字.SetT()
    End Sub

    Public Sub SetS()
        Width = 卡.尺寸.Width
        Height = 卡.尺寸.Height
        字.Height = Math.Min(卡.尺寸.Width, 卡.尺寸.Height)
        音框.Height = Math.Max(卡.尺寸.Height - 字.Height, 0)
        字.M.尺寸 = New Size(卡.尺寸.Width, 字.Height)
    End Sub

    Public Sub SetBD()
        SetB()
        字.SetBD()
    End Sub

    ''' <summary>Frame colour, opacity and lines of the band and the cell.</summary>
    Public Sub SetB()
        音框.BorderBrush = 卡.线框颜色
        音框.BorderThickness = New Thickness(卡.边框.Left, 卡.边框.Top, 卡.边框.Right, 0)
        音框.Opacity = 卡.线框透明 / 100
        字.SetBcolor()
    End Sub

    Public Sub SetD()
        字.SetDcolor()
    End Sub

    ''' <summary>Frame lines and grid of the card after its 边框 or 底格 changed.</summary>
    Public Sub SetBI()
        SetB()
        字.SetBD()
    End Sub

    ''' <summary>Redraws the grid pattern of the character cell.</summary>
    Public Sub SetDI()
        字.SetDi(True)
    End Sub

    Public Sub SetHDI()
        SetDI()
    End Sub

    Public Sub SetDC()
        SetD()
    End Sub

    Public Sub SetBC()
        SetB()
    End Sub

    Public Sub SetWY()
        字.SetWY()
    End Sub

    Public Sub 状态选中()
        字.状态选中()
    End Sub

    Public Sub 取消多选()
        字.取消多选()
    End Sub
End Class
