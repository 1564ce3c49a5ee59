Imports System.Windows
Imports System.Windows.Controls
Imports CyvoTo

''' <summary>
''' The page as character blocks ("Wrap"): each character of the text gets a block of L.内行 by
''' L.内列 cells (one cell when not set), and XYN.Width blocks stand in a line, XYN.Height lines a
''' page, 组距 between blocks. The page is L.扩展.总页.当前 (from 1). LI is the page's card list
''' (its LI the same list as L.音画); a card set anew is handed back through ReCard.
''' </summary>
Public Class WrapBox
    Inherits BoxBase

    Public Property Snum As Integer = 0
    Public Property OLI As New CardLI
    Public Property LI As New CardLI
    Public Event ReCard(Cs As CardLI)

    Public Sub New()
        MyBase.New(New WrapPanel)
    End Sub

    Protected Overrides Function 块数() As Integer
        Return If(Snum > 0, Snum, L.列数 * L.行数)
    End Function

    Protected Overrides Function 页数() As Integer
        Return Math.Max(1, CInt(Math.Ceiling(L.音画.Count / Math.Max(块数(), 1))))
    End Function

    Protected Overrides Function 块卡(k As Integer, 行 As 模板.行) As List(Of Card)
        行.列数 = Math.Max(L.内列, 1)
        行.行数 = Math.Max(L.内行, 1)
        块(k).Margin = New Thickness(L.组距 / 2, L.行距 / 2, L.组距 / 2, L.行距 / 2)
        Return 重复卡(卡(页序 * 块数() + k), 行.列数 * 行.行数)
    End Function

    Public Sub SetAll()
        面板.Width = Double.NaN
        填充()
        If L.列数 > 0 AndAlso 块.Count > 0 Then 面板.Width = (块(0).Width + L.组距) * L.列数
        SetTit()
    End Sub

    Public Sub SetPage()
        页序 = L.扩展.总页.当前 - 1
        填充()
    End Sub

    ''' <summary>A card read in is stored at once; the blocks are filled again, and the list handed back, when no read is under way.</summary>
    Public Overloads Sub SetCard(H As Card, 状态 As Dbconn.读取状态)
        If 状态 = Dbconn.读取状态.过程 Then
            If H.编号 >= 0 AndAlso H.编号 < L.音画.Count Then L.音画(H.编号) = H
            Return
        End If
        SetCard(H)
        RaiseEvent ReCard(LI)
    End Sub
End Class
