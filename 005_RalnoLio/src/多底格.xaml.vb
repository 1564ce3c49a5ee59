' Draws one block of DG_Pbox cells in MainBox, Col cells wide, with a border and per-cell text and
' 底格 settings. SetLen must run first: it rebuilds the cells and sizes the control, and setDige,
' SetCon and SetWop then push their values into those cells.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports CyvoTo

Public Class 多底格
    Public Property Id As Integer = 0
    Private Pli As New List(Of DG_Pbox)
    Public Property Col As Integer = 12
    Public Property Len As Integer = 4
    Public Property Eli As String = "" '文字留空
    Public Property Wop As Integer = 10 '文字透明度
    Public Property Dop As Integer = 100 '底格透明度
    Public Property Fsize As Double = 45 '文字大小

    Public Property FontF As FontFamily = 模板.字体库.楷体
    Public Property Con As String = "" '文字
    Public Property Dige As New List(Of String) '底格
    Public Property Csize As Size = New Size(55, 55) '单元格大小
    Public Property Last As Boolean = False '是否最后一行
    Public Property BordT As Thickness = New Thickness(1, 1, 0, 0)

    Private Kongxinzi As New StrKongxin
    Public Sub setDige()
        ' Cell i takes Dige item i, so Dige must not hold more names than SetLen built.
        For i = 0 To Dige.Count - 1
            Pli.Item(i).DName = Dige.Item(i)
        Next
    End Sub
    Public Sub SetCon()
        PboxSet.ConWop(Pli, Con, _Fsize, FontF, _Shiti, _Tcolor, _Wop, _Eli)
    End Sub
    Public Sub SetWop()
        PboxSet.WopEli(Pli, _Wop, _Eli)
    End Sub

    Private _Tcolor As Brush = New SolidColorBrush(System.Windows.Media.Color.FromRgb(0, 0, 0))
    Public Property Tcolor As Brush
        Set(value As Brush)
            _Tcolor = value
            ' Applies only to cells already built; SetLen does not reapply it.
            PboxSet.Foreground(Pli, _Shiti, value)
        End Set
        Get
            Return _Tcolor
        End Get
    End Property
    Private _Bcolor As Brush = New SolidColorBrush(System.Windows.Media.Color.FromRgb(0, 0, 0))
    Public Property Bcolor As Brush
        Set(value As Brush)
            _Bcolor = value
            Me.BorderBrush = value
        End Set
        Get
            Return _Bcolor
        End Get
    End Property
    Private _Shiti As Boolean = True '是否描红
    Public Property Shiti As Boolean
        Set(value As Boolean)
            _Shiti = value
            PboxSet.Shiti(Pli, value, _Tcolor)
        End Set
        Get
            Return _Shiti
        End Get
    End Property

    Public Sub SetLen()
        MainBox.Children.Clear()
        Pli.Clear()
        Try
            ' Cells whose index InArray.数字 matches in the comma-split Eli keep their default text
            ' opacity, and the rest get Wop / 100.
            Dim notr As Array = Split(Eli, ",")
            Dim c As New Size(0, 0)
            For i = 0 To Len - 1
                Dim b As New DG_Pbox
                ' Each cell draws only its right edge, and the block's own border closes the grid.
                b.BorderT = New Thickness(0, 0, 1, 0)
                b.Cs = Csize
                b.字号 = Fsize
                If Not InArray.数字(notr, i) Then
                    b.topc = Wop / 100
                End If

                Pli.Add(b)
                MainBox.Children.Add(b)
                If i < Col Then
                    c.Width += b.Width
                End If

            Next
            Me.BorderThickness = BordT
            If Last Then
                ' Only the last block draws a bottom edge, so stacked blocks share single lines.
                Me.BorderThickness = New Thickness(BordT.Left, BordT.Top, BordT.Right, 1)
            End If
            Me.BorderBrush = Bcolor
            Me.Width = c.Width + 1
            ' Rows are Int((Len - 1) / Col) + 1: Len 12 and Col 5 give 3 rows, so 55-high cells
            ' make 166; Len 0 gives Int(-0.2) = -1 and no rows.
            Me.Height = (Int((Len - 1) / Col) + 1) * Csize.Height + 1
        Catch ex As Exception
            ' On failure the error is logged and the cells built so far stay in place.
            Tlog.Msg(ex, "易字帖")
        End Try
    End Sub


End Class
