Imports System.Windows
Imports System.Windows.Controls
Imports CyvoTo

''' <summary>
''' The page as words ("SW", e.g. a dictation sheet): the text is split at spaces and each word gets
''' a block of one cell per character. Words run on in lines of L.列数 cells (a longer word takes a
''' line of its own) and L.行数 lines make a page; 间距 stands between words. Pnum is the page
''' counted from 0. A card set anew is handed back through ReCard.
''' </summary>
Public Class SWBox
    Inherits BoxBase

    Public Event ReCard(c As Card)
    ''' <summary>Start (in L.内容) and length of each word, and the page each starts on.</summary>
    Private 词 As New List(Of (起 As Integer, 长 As Integer, 页 As Integer))

    Public Sub New()
        MyBase.New(New WrapPanel)
    End Sub

    Public Property Pnum As Integer
        Get
            Return 页序
        End Get
        Set(value As Integer)
            页序 = value
        End Set
    End Property

    ''' <summary>The words of L.内容 are laid out in pages; cards are read for the text when L.音画 does not match it.</summary>
    Public Sub SetCon()
        If L.音画.Count <> Len(L.内容) Then L.内容转音画("SWBox")
        词.Clear()
        Dim 行宽 = Math.Max(L.列数, 1), 页高 = Math.Max(L.行数, 1)
        Dim 行 As Integer = 0, 余 As Integer = 行宽, i As Integer = 0
        For Each w In Split(L.内容, " ")
            If w.Length > 0 Then
                If w.Length > 余 AndAlso 余 < 行宽 Then 行 += 1 : 余 = 行宽
                词.Add((i, w.Length, 行 \ 页高))
                If w.Length >= 余 Then 行 += CInt(Math.Ceiling(w.Length / 行宽)) : 余 = 行宽 Else 余 -= w.Length
            End If
            i += w.Length + 1
        Next
        面板.Width = (L.尺寸.Width + L.间距) * 行宽
        填充()
    End Sub

    Public Sub SetPage()
        填充()
    End Sub

    Private Function 本页() As List(Of (起 As Integer, 长 As Integer, 页 As Integer))
        Return 词.Where(Function(x) x.页 = 页序).ToList()
    End Function

    Protected Overrides Function 块数() As Integer
        Return 本页().Count
    End Function

    Protected Overrides Function 页数() As Integer
        Return If(词.Count = 0, 1, 词.Last.页 + 1)
    End Function

    Protected Overrides Function 块卡(k As Integer, 行 As 模板.行) As List(Of Card)
        Dim w = 本页()(k)
        行.列数 = Math.Min(w.长, Math.Max(L.列数, 1))
        行.行数 = CInt(Math.Ceiling(w.长 / 行.列数))
        块(k).Margin = New Thickness(0, 0, L.间距, L.行距)
        Return Enumerable.Range(w.起, w.长).Select(Function(i) 卡(i)).ToList()
    End Function

    Public Overrides Sub SetCard(H As Card)
        MyBase.SetCard(H)
        RaiseEvent ReCard(H)
    End Sub
End Class
