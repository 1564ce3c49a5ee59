' Draws one character cell: a text element W above a guide layer DiGeQu of WPF Paths built from a
' DLineS. Setting DName loads a DLineS by name into Di. Setting Di or Cs redraws the guide paths,
' and setting Cs also resizes the control. Tcolor, 字号, BDcolor and BDop forward to W at once;
' Dcolor, Bcolor, Dop, Bop and BorderT only take effect through the Set… methods.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports CyvoTo

Public Class DG_Pbox
    Public Property id As Integer = 0
    Public Property Lock As Boolean = False
    ''' <summary>
    ''' _Di starts as a new DLineS rather than one loaded from this name; only setting DName loads
    ''' by name.
    ''' </summary>
    Dim _Dname As String = "回米格"
    Public Property topc As Double = 0.5
    Public Property DName As String
        Set(ByVal value As String)
            _Dname = value
            Dim h As New DLineS
            h.FromName(value, DLineS.类型.示例)
            Me.Di = h
        End Set
        Get
            Return _Dname
        End Get
    End Property
    Dim _Di As New DLineS
    Public Property Di As DLineS
        Get
            Return _Di
        End Get
        Set(ByVal value As DLineS)
            _Di = value
            SetDi()
        End Set
    End Property
    Dim _Cs As New Size(512, 512)
    Public Property Cs As Size
        Get
            Return _Cs
        End Get
        Set(ByVal value As Size)
            _Cs = value
            SetSize()
        End Set
    End Property
    Public 字 As String = "易"
    Public Sub SetCon()
        Trace.Write(字)
        W.IsPath = False
        W.Text = 字 + "一"
    End Sub
    Private _实心字 As String = "实心字"
    Public Property 实心字 As String
        Set(ByVal value As String)
            _实心字 = value
            ' Outline mode copies _Tcolor into the stroke when it is set, so set Tcolor first; a
            ' later Tcolor change only updates Foreground and replaces the white fill.
            If value = "实心字" Then
                W.KLine = 0
                W.Foreground = _Tcolor
                W.Stroke = 颜色.笔刷(颜色.中国.透明)
            Else
                If W.IsPath Then
                    W.KLine = 8
                Else
                    W.KLine = 1
                End If
                W.Foreground = 颜色.笔刷(颜色.中国.白)
                W.Stroke = _Tcolor
            End If
        End Set
        Get
            Return _实心字
        End Get
    End Property
    Private _字号 As Double = 200
    Public Property 字号 As Double
        Set(ByVal value As Double)
            _字号 = value
            W.FontSize = value
        End Set
        Get
            Return _字号
        End Get
    End Property
    Public Property BorderT As New Thickness(0)
    Private _Tcolor As SolidColorBrush = 颜色.笔刷(颜色.中国.黑)
    Public Property Tcolor As SolidColorBrush
        Set(ByVal value As SolidColorBrush)
            _Tcolor = value
            W.Foreground = value
        End Set
        Get
            Return _Tcolor
        End Get
    End Property
    Public Property Dcolor As SolidColorBrush = 颜色.笔刷(颜色.中国.黑)
    Public Property Bcolor As SolidColorBrush = 颜色.笔刷(颜色.中国.黑)
    Public Property Dop As Double = 1
    Public Property Bop As Double = 1
    Private _BDcolor As SolidColorBrush = 颜色.笔刷(颜色.中国.黑)
    Public Property BDcolor As SolidColorBrush
        Set(ByVal value As SolidColorBrush)
            ' BDcolor uses the same backing field as Bcolor, so setting either changes what both
            ' return; only this setter applies the brush to W at once.
            _Bcolor = value
            W.BorderBrush = value '设置边界色彩
        End Set
        Get
            Return _Bcolor
        End Get
    End Property
    Private _BDop As Double = 1
    Public Property BDop As Double
        Set(ByVal value As Double)
            _BDop = value
            W.Bopc = value
        End Set
        Get
            Return _BDop
        End Get
    End Property
    Private Sub SetSize()
        Dim cs = _Cs
        ' The control, the guide layer and W all take the content size plus the border on each
        ' side, e.g. 512 with a border of 4 all round gives 520; a BorderT change is not applied
        ' until Cs is set again.
        Me.Width = cs.Width + BorderT.Left + BorderT.Right
        Me.Height = cs.Height + BorderT.Top + BorderT.Bottom
        DiGeQu.Width = cs.Width + BorderT.Left + BorderT.Right
        DiGeQu.Height = cs.Height + BorderT.Top + BorderT.Bottom
        W.Width = cs.Width + BorderT.Left + BorderT.Right
        W.Height = cs.Height + BorderT.Top + BorderT.Bottom
        SetDi()
    End Sub
    Private Sub SetDi()
        Dim Di = Me.Di
        DiGeQu.Children.Clear()
        For i = 0 To Di.Item.Count - 1
            Dim Pa As New Path
            DiGeQu.Children.Add(Pa)

            Dim nS As New SvgPath
            ' The path is scaled to a square of Cs.Width on both axes, while the Path element's
            ' height is Cs.Height.
            nS.Nsize = New System.Drawing.Size(Cs.Width, Cs.Width)
            nS.Content = Di.Item(i).数据
            Dim Newsvg = nS.ZoomPath()
            Pa.Width = Cs.Width
            Pa.Height = Cs.Height
            Pa.Data = System.Windows.Media.Geometry.Parse(Newsvg)
            ' Geometry.Parse and DoubleCollection.Parse throw on malformed path or dash strings
            ' from the DLineS item.
            Pa.StrokeDashArray = System.Windows.Media.DoubleCollection.Parse(Di.Item(i).虚线)
            Pa.Stroke = Di.Item(i).线色
            Pa.Fill = Di.Item(i).填充
            Pa.StrokeThickness = Di.Item(i).粗细
            ' Paths start at Bop opacity; SetBord and SetBDOP later set them to Dop.
            Pa.Opacity = Bop
        Next
    End Sub
    Public Sub SetDcolor()
        ' The cast to Path holds because SetDi adds only Paths to DiGeQu.
        For Each p As Path In DiGeQu.Children
            p.Stroke = Dcolor
        Next
    End Sub
    Public Sub SetBord()
        W.BorderBrush = Bcolor
        W.BorderThickness = BorderT
        ' W's border uses Bop, while the guide paths use Dop.
        W.Bopc = Bop
        For Each p As Path In DiGeQu.Children
            p.Opacity = Dop
        Next
    End Sub
    Public Sub SetBDOP()
        W.Bopc = Bop
        For Each p As Path In DiGeQu.Children
            p.Opacity = Dop
        Next
    End Sub
    Public Sub SetBDC()
        W.BorderBrush = Bcolor
        For Each p As Path In DiGeQu.Children
            p.Stroke = Dcolor
        Next
    End Sub
    Public Sub SetTop()
        W.Wopc = topc
    End Sub
End Class
