Imports System.Windows.Media
''' <summary>
''' The layout builders Intstyle calls and the full rebuild its hosts call. Each builder lays DWB cells
''' into its grid through FixSub.X_Y_DWB, with the row's style and font, as the other templates do.
''' </summary>
Partial Public Class FixBox

    ''' <summary>Rebuilds the page for the current style and page number, then its special cells.</summary>
    Public Sub 设置全部()
        Intstyle(MainGrid)
        特殊格设置()
    End Sub

    Private Function 格式(g As Grid, 列 As Integer, 行数 As Integer, W As Double, H As Double, 格 As Size) As FixClass
        Return New FixClass With {.Grid = g, .Column = 列, .Row = 行数, .GridSize = New Size(W, H), .CellSize = 格, .FontSize = 格.Width * 0.6,
            .Foreground = Brushes.Black, .DWBLI = MbLi, .BDLi = BDLi, .Shiti = 行.字样, .FontFamily = 行.字体, .Jinmi = True}
    End Function

    ''' <summary>
    ''' A block of 列 × 行数 cells of size 格 in W × H. 正文, 空白 and 空列 are the comma lists of
    ''' FixClass.CellElist, CellHlist and ColNull; 边 is the frame of each cell laid here.
    ''' </summary>
    Private Sub XY(g As Grid, 列 As Integer, 行数 As Integer, 进米 As Boolean, W As Double, H As Double, 格 As Size,
                   正文 As String, 空白 As String, 空列 As String, 边 As Thickness, Optional 间距 As Integer = 1, Optional 移 As Integer = 0)
        Dim F = 格式(g, 列, 行数, W, H, 格)
        F.Jinmi = 进米 : F.间距 = 间距 : F.Move = 移
        F.CellElist = F.Tolist(正文) : F.CellHlist = F.Tolist(空白) : F.ColNull = F.Tolist(空列)
        Dim 前 = MbLi.Count
        Fis.X_Y_DWB(F)
        For i = 前 To MbLi.Count - 1
            If MbLi(i).M.边框 <> New Thickness(0) Then MbLi(i).M.边框 = 边
        Next
    End Sub

    ''' <summary>A 7-character quatrain written across: 行数 rows of 列 cells, read row by row.</summary>
    Private Sub JueHeng7(g As Grid, 行数 As Integer, 列 As Integer)
        Dim F = 格式(g, 列, 行数, 列 * 60, 行数 * 60, New Size(60, 60))
        F.HengXie = True : F.CellType = "回字格"
        Fis.X_Y_DWB(F)
    End Sub

    ''' <summary>A column block of 列行 (columns × rows) cells in 尺寸.</summary>
    Private Sub Hua(g As Grid, 列行 As Size, 尺寸 As Size, 格 As Size)
        XY(g, 列行.Width, 列行.Height, True, 尺寸.Width, 尺寸.Height, 格, "", "", "", New Thickness(1, 1, 0, 0))
    End Sub

    ''' <summary>A couplet: two equal blocks of columns with an empty third in the middle.</summary>
    Private Sub Shuang(g As Grid, 列行 As Size, 尺寸 As Size, 格 As Size)
        Dim 边 As Integer = 列行.Width \ 3
        Dim 空 = String.Join(",", Enumerable.Range(边, 列行.Width - 2 * 边))
        XY(g, 列行.Width, 列行.Height, True, 尺寸.Width, 尺寸.Height, 格, "", "", 空, New Thickness(1, 1, 0, 0))
    End Sub

    ''' <summary>Seal-script sheet: as many whole cells as 尺寸 holds.</summary>
    Private Sub Zuanwen(g As Grid, 尺寸 As Size, 格 As Size)
        XY(g, Int(尺寸.Width / 格.Width), Int(尺寸.Height / 格.Height), True, 尺寸.Width, 尺寸.Height, 格, "", "", "", New Thickness(1, 1, 0, 0))
    End Sub

    ''' <summary>
    ''' A fan: 列行.Width columns of 列行.Height cells, turned about a centre 圆.Height below the top
    ''' (圆.Width from the top of the grid) and spread over 角度 degrees, 间距 apart; 反向 runs them
    ''' left to right.
    ''' </summary>
    Private Sub Shan(g As Grid, 列行 As Size, 尺寸 As Size, 圆 As Size, 格 As Size, 角度 As Double, 间距 As Integer, 反向 As Boolean)
        g.Width = 尺寸.Width : g.Height = 尺寸.Height
        Dim n As Integer = 列行.Width
        For k = 0 To n - 1
            Dim 列 As New Grid With {.HorizontalAlignment = HorizontalAlignment.Center, .VerticalAlignment = VerticalAlignment.Top, .Margin = New Thickness(0, 圆.Width, 0, 0)}
            XY(列, 1, 列行.Height, False, 格.Width, (格.Height + 间距) * 列行.Height, 格, "", "", "", New Thickness(1), 间距)
            Dim i = If(反向, k, n - 1 - k)
            列.RenderTransform = New RotateTransform(角度 * (i / Math.Max(1, n - 1) - 0.5), 格.Width / 2, 圆.Height)
            g.Children.Add(列)
        Next
    End Sub
End Class
