Imports System.Windows.Media
Imports CyvoTo

''' <summary>
''' One step of a character's stroke order: the cell shows the strokes written up to its own (SetIdHua).
''' </summary>
Public Class Id_Pbox
    Inherits DWB

    Public Sub New()
        M.形态 = 模板.笔画形态.递加
    End Sub

    ''' <summary>Shows strokes 1 to Id + 1 of the full stroke path 全笔.</summary>
    Public Sub SetIdHua(Id As Integer, 全笔 As String)
        Dim 笔 As New 笔顺库 With {.全笔 = 全笔}
        笔.拆分("SetIdHua")
        笔.起笔 = 1
        笔.落笔 = Id + 1
        M.卡片.笔顺 = 笔
        SetCon()
    End Sub

    Public WriteOnly Property Wop As Double
        Set(value As Double)
            M.文字透明 = value * 100
            SetT()
        End Set
    End Property
    Public WriteOnly Property Dop As Double
        Set(value As Double)
            M.底格透明 = value * 100
            SetDcolor()
        End Set
    End Property
    Public WriteOnly Property Bcolor As SolidColorBrush
        Set(value As SolidColorBrush)
            M.线框颜色 = value
            SetBcolor()
        End Set
    End Property
    Public WriteOnly Property Tcolor As SolidColorBrush
        Set(value As SolidColorBrush)
            M.文字颜色 = value
            SetT()
        End Set
    End Property
End Class
