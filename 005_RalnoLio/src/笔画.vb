Imports System.Windows
Imports CyvoTo

''' <summary>
''' The stroke-order grid of a character card (生字卡): a BS_Pbox laid out by L (列数 × 行数 cells of
''' L.尺寸 on the grid pattern named Dige, at L.底格透明度), Weiyi from the top left. SetHua shows the
''' strokes of a full stroke path, one more in each cell.
''' </summary>
Public Class 笔画
    Inherits BS_Pbox

    Public Property L As New 模板.行
    ''' <summary>The layout kind the host names (生字卡 uses "Card").</summary>
    Public Property Type As String = ""
    Public Property Dige As String = "田字格"
    Public Property Weiyi As Thickness
        Get
            Return Margin
        End Get
        Set(value As Thickness)
            Margin = value
        End Set
    End Property

    Public Shadows Sub SetLen()
        B.列数 = L.列数
        B.行数 = L.行数
        B.尺寸 = L.尺寸
        B.底格 = New DLineS With {.Name = Dige}
        B.底格透明度 = L.底格透明度
        B.留白 = 模板.留白状态.占位
        MyBase.SetLen()
    End Sub

    ''' <summary>Shows the strokes of the full stroke path 全笔 from stroke 首笔 on.</summary>
    Public Sub SetHua(全笔 As String, 首笔 As Integer)
        Dim 笔 As New 笔顺库 With {.全笔 = 全笔}
        笔.拆分("SetHua")
        B.笔划 = 笔
        B.首笔 = 首笔
        SetLen()
    End Sub
End Class
