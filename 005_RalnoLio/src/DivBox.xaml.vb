' DivBox lays out the controls of one template page on the canvas MainCV and reports pointer and
' drag activity to its host through events. Load sizes the box from the template and then calls
' Once, which rebuilds the canvas from the template's control list. Once places only text entries
' whose page number equals 页码. Move and Show find controls by Id in per-type lists, keyed by the
' same "BS" and "DY" type strings that ReSenderId reports.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class DivBox
    Public Property M As 模板 = New 模板

    ''' <summary>
    ''' Page filter read by Once, so set it before calling Load.
    ''' </summary>
    Property 页码 As Integer = -1
    ''' <summary>
    ''' Carries the element's Id, a type tag ("BS" or "DY"), its bounds as model position plus size,
    ''' and its angle.
    ''' </summary>
    Public Event ReSenderId(id As Integer, 类型 As String, r As Rect, A As Double)

    Dim BsLi As New List(Of ED_BSP)
    Dim WbLi As New List(Of ED_Text)
    Dim DyLi As New List(Of ED_DWB)
    Dim BgLi As New List(Of Li_Pbox)

    Public Sub Load()
        Me.Width = M.尺寸.Width
        Me.Height = M.尺寸.Height
        Once()
    End Sub

    Sub Once()
        ' Clearing the canvas and WbLi first lets Once run again without duplicating text
        ' elements.
        MainCV.Children.Clear()
        WbLi.Clear()
        Load_单元库()
        Load_表格库()
        For i = 0 To M.控件库.Count - 1
            Dim ks As 模板.控件 = M.控件库(i)

            Select Case ks.类型
                Case 模板.控件类型.文本
                    ' Each control keeps its payload as JSON text in 数据, and 类型 decides which
                    ' model type it is read into.
                    Dim k As 模板.文本 = Newtonsoft.Json.JsonConvert.DeserializeObject(Of 模板.文本)(ks.数据)
                    Dim w As New ED_Text
                    If k.页码 = 页码 Then
                        w.文 = k
                        AddHandler w.MouseEnter, AddressOf 文本_MouseEnter
                        WbLi.Add(w)
                        MainCV.Children.Add(w)
                        ' Canvas offsets come from the entry's saved 坐标, so on-screen placement
                        ' matches template coordinates.
                        Canvas.SetTop(w, w.文.坐标.Y)
                        Canvas.SetLeft(w, w.文.坐标.X)
                    End If

            End Select

        Next

    End Sub
    Private Sub Load_单元库()

    End Sub
    Private Sub Load_表格库()

    End Sub

    Private Sub 笔顺_MouseEnter(sender As Object, e As MouseEventArgs)
        Dim k As ED_BSP = sender
        ' Size comes from the control's current RenderSize, so the reported bounds reflect its
        ' laid-out size.
        RaiseEvent ReSenderId(k.行.Id, "BS", New Rect(k.行.坐标, k.RenderSize), k.行.角度)
    End Sub
    Private Sub 文本_MouseEnter(sender As Object, e As MouseEventArgs)
        Dim k As ED_Text = sender
    End Sub
    Private Sub 单元_MouseEnter(sender As Object, e As MouseEventArgs)
        Dim k As ED_DWB = sender
        RaiseEvent ReSenderId(k.M.Id, "DY", New Rect(k.M.坐标, k.RenderSize), k.M.角度)
    End Sub
    Private Sub 行_MouseEnter(sender As Object, e As MouseEventArgs)

    End Sub



    Sub Show(id As Integer, Typ As String)
        Select Case Typ
            Case "BS"
                Try
                    Dim k = BsLi.Find(Function(x As ED_BSP) x.行.Id = id)
                Catch ex As Exception

                End Try
            Case "DY"
                Try
                    ' Find returns Nothing when no Id matches, and the resulting exception is
                    ' caught, so an unknown Id has no effect.
                    DyLi.Find(Function(x As ED_DWB) x.M.Id = id).DGShow()
                Catch ex As Exception

                End Try
        End Select
    End Sub
    Public Sub Move(id As Integer, Typ As String, P As Point)
        Select Case Typ
            Case "BS"
                Try
                    Dim k = BsLi.Find(Function(x As ED_BSP) x.行.Id = id)
                    ' The model point is updated before the canvas offsets, so later events report
                    ' the new position.
                    k.行.坐标 = P
                    Canvas.SetTop(k, k.行.坐标.Y)
                    Canvas.SetLeft(k, k.行.坐标.X)
                Catch ex As Exception

                End Try
            Case "DY"
                Try
                    Dim k = DyLi.Find(Function(x As ED_DWB) x.M.Id = id)
                    k.M.坐标 = P
                    Canvas.SetTop(k, k.M.坐标.Y)
                    Canvas.SetLeft(k, k.M.坐标.X)
                Catch ex As Exception

                End Try
        End Select
    End Sub

    Sub Add(Typ As String, 坐标 As Point, 页码 As Integer)
    End Sub

    Public Event ReAction(A As String)

    Private Sub DivBox_MouseLeave(sender As Object, e As MouseEventArgs)
        RaiseEvent ReAction("MouseLeave")
    End Sub


    ''' <summary>
    ''' During a drag, size and angle come from the drag value instead of RenderSize, so the host
    ''' sees the live geometry.
    ''' </summary>
    Private Sub C_ReDv(i As Integer, t As String, v As ED_Drag.Dvalue)
        Select Case t
            Case "DY"
                Dim ks = DyLi.Find(Function(X As ED_DWB) X.M.Id = i)
                RaiseEvent ReSenderId(ks.M.Id, "DY", New Rect(ks.M.坐标, v.尺寸), v.角度)
        End Select

    End Sub
End Class
