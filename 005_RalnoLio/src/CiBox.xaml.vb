' Lays out a word as a row of CpBox cells, one per character, and keeps the cell list Li in step
' with Ci. SetCi must be called after Ci changes. It sizes this control, updates existing cells in
' place, creates and wires any missing cells, and removes surplus ones. When a cell reports a new
' reading through ReHy, C_ReHy writes it back into Ci and raises ReCi with the whole word.
Imports System.Windows
Imports System.Windows.Controls.Primitives

''' <summary>
''' CiBox.xaml 的交互逻辑
''' </summary>
Partial Public Class CiBox
	Public Property Ci As New CyvoTo.Card.Zu
	Public Property Csize As Size = New Size(22.0, 36.0)
	Public Property Li As New List(Of CpBox)

	Public Property Ju As Integer = 4 '字之间的距离
	Public Property Just As Integer = 3 '字之间的微调距离

    Public Sub SetCi()
        Try
            If (Ci.Cizu.Count = 0) Then
                Me.Margin = New Thickness(0)
                Me.Width = 0
                Me.Height = Csize.Height
            Else
                Me.Margin = New Thickness(0, 0, 0 + Ju, 0)
                ' Each character takes the cell width plus Just, so with the defaults of 22 and 3
                ' a four-character word is 100 wide.
                Me.Width = (Csize.Width + Just) * Ci.Cizu.Count
                Me.Height = Csize.Height
            End If
            For i = 0 To Ci.Cizu.Count - 1
                Dim a = New CyvoTo.Card
                a.编号 = i
                a.汉字 = Ci.Cizu(i)
                a.读音 = Ci.Pinyin(i)
                Dim h = a
                If i < Li.Count Then
                    ' A cell with no reading gets only the character through Con; otherwise the
                    ' full card goes to Val.
                    If h.读音 = "" Then
                        Li(i).Con = h.汉字
                    Else
                        Li(i).Val = h
                    End If
                Else
                    Dim c As New CpBox
                    c.Id = i
                    AddHandler c.ReHy, AddressOf C_ReHy
                    c.AllShiti()
                    c.Tfsize = 10.0
                    c.Fsize = 24.0
                    c.Width = Csize.Width + Just
                    c.Height = Csize.Height
                    c.MLine = False
                    c.TopDige = ""
                    c.Dige = ""
                    c.Lock = True
                    If h.读音 = "" Then
                        c.Con = h.汉字
                    Else
                        c.Val = h
                    End If
                    c.Border = New Thickness(0)
                    Main.Children.Add(c)
                    Li.Add(c)
                End If
            Next
            ' Surplus cells are detached from ReHy before removal so they no longer write back
            ' into Ci.
            While Li.Count > Ci.Cizu.Count
                Dim last = Li(Li.Count - 1)
                RemoveHandler last.ReHy, AddressOf C_ReHy
                Main.Children.Remove(last)
                Li.RemoveAt(Li.Count - 1)
            End While
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Event ReCi(ByVal z As CyvoTo.Card.Zu)
    Private Sub C_ReHy(ByVal h As CyvoTo.Card)
        ' 编号 holds the cell index assigned in SetCi, so the reading lands at the matching position
        ' of Ci.Pinyin.
        Ci.Pinyin(h.编号) = h.读音
        RaiseEvent ReCi(Ci)
    End Sub
End Class
