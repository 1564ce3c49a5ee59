' Keeps a pool of PY_ID_LI items in MainBox in step with the cards in L.音画. Each item wraps a 字卡
' whose settings are copied from L. Setlen grows the pool when L.音画 has more cards than items,
' then re-binds every item. The pool never shrinks; extra items are collapsed instead. SetC, SetB,
' SetD and SetT each copy one group of L's settings into every item's K and call that item's
' matching refresh, so L must be updated before they are called.
Imports System.Windows
Imports System.Windows.Controls
Imports CyvoTo

Public Class PY_ID_UL
    Public Property L As New 模板.行 With {.间距 = 30.0, .形态 = 模板.笔画形态.追加}
    Dim YHLi As New List(Of PY_ID_LI)
    Public Sub Setlen()

        Dim h As Integer = YHLi.Count
        ' New items are created only for indexes from the current pool size up to the last card.
        ' With 3 items and 5 cards, items 3 and 4 are built. With 5 items and 2 cards, nothing is
        ' built.
        For z As Integer = h To Me.L.音画.Count - 1
            Try
                Dim t As New PY_ID_LI With {
                    .K = New 模板.字卡 With {
                    .尺寸 = New Windows.Size(60.0, 90.0),
                    .底格透明 = 100.0,
                    .间距 = 0,
                    .边框 = New System.Windows.Thickness(1.0),
                    .列数 = 10
                }
                }
                YHLi.Add(t)

                t.K.卡片 = L.音画(z)
                t.K.形态 = L.形态
                t.K.底格 = Me.L.底格
                t.Margin = New System.Windows.Thickness(L.间距, L.间距, L.间距, 0.0)

                t.K.文字颜色 = L.文字颜色


                t.SetCon()
                t.SetS()
                t.SetBD()


                Me.MainBox.Children.Add(t)

            Catch ex As Exception
                ' A failure is traced and the loop moves on to the next card, so one bad card does
                ' not stop the rest.
                Trace.WriteLine("Add" & ex.ToString)
            End Try
        Next




        For z As Integer = 0 To YHLi.Count - 1
            Try
                Dim t As PY_ID_LI = YHLi(z)
                ' Items whose index is past the last card stay in MainBox but take no space. A
                ' later Setlen with more cards makes them visible again.
                t.Visibility = IIf(z < L.音画.Count, Visibility.Visible, Visibility.Collapsed)

                t.K.卡片 = If(z < L.音画.Count, L.音画(z), New CyvoTo.Card)

                t.SetCon()


                t.SetS()

                t.SetBD()

            Catch ex As Exception
                Trace.WriteLine("Set" & ex.ToString)
            End Try
        Next

    End Sub
    Public Sub SetC()
        For z As Integer = 0 To YHLi.Count - 1
            Dim t As PY_ID_LI = YHLi(z)

            ' Cards past the end of L.音画 are collapsed surplus and get an empty card.
            t.K.卡片 = If(z < L.音画.Count, L.音画(z), New CyvoTo.Card)

            t.SetCon()
        Next
    End Sub
    Public Sub SetB()
        For z As Integer = 0 To YHLi.Count - 1
            Dim t As PY_ID_LI = YHLi(z)
            t.K.线框透明 = L.线框透明度
            t.K.线框颜色 = L.线框颜色
            t.SetB()
        Next
    End Sub
    Public Sub SetD()
        For z As Integer = 0 To YHLi.Count - 1
            Dim t As PY_ID_LI = YHLi(z)
            t.K.底格 = L.底格
            t.K.底格透明 = L.底格透明度
            t.K.底格颜色 = L.底格颜色
            t.SetD()
        Next
    End Sub
    Public Sub SetT()
        For z As Integer = 0 To YHLi.Count - 1
            Dim t As PY_ID_LI = YHLi(z)

            t.K.文字透明 = L.文字透明度
            t.K.文字颜色 = L.文字颜色
            t.K.字样 = L.字样
            t.SetT()
        Next
    End Sub
    Public Sub SetBD()
        SetB()
        SetD()
    End Sub
    Public Sub 取消多选()
        YHLi.ForEach(Sub(x)
                         x.取消多选()
                     End Sub)
    End Sub

End Class
