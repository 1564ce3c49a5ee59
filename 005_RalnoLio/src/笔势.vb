Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports CyvoTo

''' <summary>
''' One stroke-trend mark of a character cell (drawn in the cell's 1024-unit layer): the Bezier curve
''' through BS.Points as a dotted line in BS.颜色 (dots BS.端点 wide, BS.密度 apart), with an arrow at the
''' last point when BS.箭头 is set, at BS.透明.
''' </summary>
Public Class 笔势
    Inherits Canvas

    Public Property BS As New 笔势字.笔势

    Private ReadOnly 线 As New Path
    Private ReadOnly 箭头 As New Path

    Public Sub New()
        Children.Add(线)
        Children.Add(箭头)
    End Sub

    Public Sub 连线绘制()
        If BS.Points.Count = 0 Then Return
        Dim 曲 As New 贝塞尔.综合(BS.Points)
        AddHandler 曲.返回曲线, AddressOf 画线
        AddHandler 曲.返回全部, Sub(集, P) 画线(P)
        曲.贝塞尔(BS.点样)
    End Sub

    Private Sub 画线(P As String)
        Try
            线.Data = Geometry.Parse(P)
        Catch ex As Exception
            Return
        End Try
        线.Stroke = BS.颜色
        线.StrokeThickness = BS.端点 * BS.缩放
        线.StrokeDashArray = New DoubleCollection From {1, Math.Max(BS.密度, 1)}
        线.StrokeDashCap = PenLineCap.Round
        线.Opacity = BS.透明
        箭头.Visibility = If(BS.箭头 AndAlso BS.Points.Count > 1, Visibility.Visible, Visibility.Collapsed)
        If 箭头.Visibility <> Visibility.Visible Then Return
        ' The arrow points along the last segment: 3 sizes long and 2 wide.
        Dim 末 = BS.Points.Last
        Dim 向 As System.Windows.Vector = 末 - BS.Points(BS.Points.Count - 2)
        Dim 大 As Double = BS.端点 * BS.缩放 * 3
        箭头.Data = Geometry.Parse("M0,0 L" & -大 * 3 & "," & 大 & " L" & -大 * 3 & "," & -大 & " Z")
        箭头.RenderTransform = New TransformGroup With {.Children = New TransformCollection From {
            New RotateTransform(System.Windows.Vector.AngleBetween(New System.Windows.Vector(1, 0), 向)), New TranslateTransform(末.X, 末.Y)}}
        箭头.Fill = BS.颜色
        箭头.Opacity = BS.透明
    End Sub
End Class
