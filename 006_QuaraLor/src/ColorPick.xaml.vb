' Shows a palette of named colours as radio buttons laid out in rings on a canvas. It also has R,
' G and B sliders and a hex text box that are kept in step with each other. When the control
' loads, a background object reports colour indices one at a time, and each index is sent to the
' UI thread, which builds that colour's button. Clicking a button copies its colour into SelColor
' and the sliders. Any slider change composes a colour, refreshes the preview and rechecks the
' buttons, and it raises ReColor whenever the colour differs from the last one reported.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Public Class ColorPick
    Dim 中国色 As New List(Of CyvoTo.颜色.色彩)
    ''' <summary>
    ''' This instance is replaced in OneRun before any handler is attached, so its ReB is never
    ''' handled.
    ''' </summary>
    Dim Bu As New CyvoTo.Sleep(35, 10)
    Public Event ReColor(S As CyvoTo.颜色.色彩)
    Public Event ReAction(A As String)
    Private _SelColor As CyvoTo.颜色.色彩 = New CyvoTo.颜色.色彩
    Public Property SelColor As CyvoTo.颜色.色彩
        Get
            Return _SelColor
        End Get
        Set(value As CyvoTo.颜色.色彩)
            _SelColor = value
            ' Writing the hex text fires CValue_TextChanged, which moves the sliders to this
            ' colour.
            CValue.Text = value.色彩.ToString
        End Set
    End Property
    Private Sub ColorPick_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        OneRun()
        ' This is attached after OneRun because OneRun replaces Bu, and the handler has to go on
        ' the instance whose run was started.
        AddHandler Bu.ReB, AddressOf Bu_ReB
    End Sub
    Private Sub OneRun()
        中国色 = CyvoTo.颜色.中国.列表
        Bu = New CyvoTo.Sleep(中国色.Count - 1, 10)
        MainBox.Children.Clear()

        Dim tn As New System.Threading.Thread(AddressOf Bu.run)
        tn.Start()
    End Sub
    Private Sub Bu_ReB(i As Integer)
        Dim bul As New BulidA(AddressOf Bc)
        ' ReB is raised on the worker thread, so building the button is passed to the UI thread
        ' with Dispatcher.Invoke, which waits until Bc returns.
        Dispatcher.Invoke(bul, New Object() {i})
    End Sub
    Public Delegate Sub BulidA(i As Integer)
    Private Sub Bc(i As Integer)
        ' If building one button fails, the exception is swallowed and that colour is left out of
        ' the palette.
        Try
            Dim Ro As New RadioButton
            AddHandler Ro.Click, AddressOf RadioButton_Click
            ' This pre-checks the button whose colour equals the current selection.
            If SelColor.色彩 = 中国色(i).色彩 Then
                Ro.IsChecked = True
            End If
            Ro.Style = TryCast(Ro.FindResource("RadianRadioButton"), Style)
            Ro.Background = New SolidColorBrush(中国色(i).色彩)
            Ro.Foreground = New SolidColorBrush(中国色(i).反色)
            Ro.Content = 中国色(i).名称
            ' Each block of 40 buttons forms one ring, 45 longer than the last, and at 9° steps 40
            ' buttons make a full turn. For i = 45, 半径 = 245, the angle is 405° (45° on the
            ' second ring) and the top is 105.
            Dim 半径 As Double = Int(i / 40) * 45 + 200
            FenmetraControls.ControlAttachProperty.SetHSize(Ro, 半径)
            FenmetraControls.ControlAttachProperty.SetFIconMargin(Ro, New Thickness(0, 0, 0, 半径 - 60))
            ' The rotation pivots on the bottom centre, so each button swings 9° further per index
            ' around a point below it.
            Ro.RenderTransformOrigin = New Point(0.5, 1)
            Ro.RenderTransform = New RotateTransform(i * 9)
            Ro.VerticalAlignment = VerticalAlignment.Top
            ' Rli keeps every button that was built, so SelC can later recheck them against the
            ' preview colour.
            Rli.Add(Ro)
            MainBox.Children.Add(Ro)
            Canvas.SetLeft(Ro, 330)
            Canvas.SetTop(Ro, -半径 + 350)
        Catch ex As Exception

        End Try
    End Sub
    Dim Rli As New List(Of RadioButton)
    Private Sub SelC()
        Rli.ForEach(Sub(x)
                        ' Only the button whose background matches the preview stays checked; for
                        ' a composed colour that is not in the list, none is checked.
                        If CyvoTo.颜色.等色(ShowColor.Background, x.Background) Then
                            x.IsChecked = True
                        Else
                            x.IsChecked = False
                        End If
                    End Sub)
    End Sub
    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("Close")
    End Sub
    Private Sub RadioButton_Click(sender As Object, e As RoutedEventArgs)
        Dim nc As RadioButton = sender
        ' This mutates the existing SelColor object instead of assigning a new one, so the
        ' property setter and its CValue update do not run here.
        SelColor.反色 = CType(nc.Foreground, SolidColorBrush).Color
        SelColor.名称 = nc.Content
        SelColor.色彩 = CType(nc.Background, SolidColorBrush).Color
        Dim n As Color = SelColor.色彩
        ' Each slider assignment fires its ValueChanged and then SetColor, so colours that mix new
        ' and old channels are composed along the way.
        GetR.Value = n.R
        GetG.Value = n.G
        GetB.Value = n.B
        CValue.Text = n.ToString
    End Sub
    Dim Oc As String = ""
    Private Sub GetR_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        SetColor()
    End Sub
    Private Sub GetG_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        SetColor()
    End Sub
    Private Sub GetB_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        SetColor()
    End Sub
    Private Sub SetColor()
        Dim B As Color = Color.FromRgb(GetR.Value, GetG.Value, GetB.Value)
        ' True when the composed colour matches the selected colour, so the listed name and colour
        ' are reported instead of the hex text.
        Dim 库 As Boolean = B = SelColor.色彩
        ShowColor.Background = New SolidColorBrush(B)
        SelC()
        ' Oc holds the hex text of the last colour reported, so ReColor fires once per distinct
        ' colour.
        If Oc <> B.ToString Then
            Oc = B.ToString
            Dim m As New CyvoTo.颜色.色彩 With {.名称 = IIf(库, SelColor.名称, Oc), .反色 = SelColor.反色}
            m.色彩 = IIf(库, SelColor.色彩, B)
            RaiseEvent ReColor(m)
        End If
    End Sub
    Private Sub GetR_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)
        ' One wheel notch moves the channel by one in that direction; the hex text is then
        ' refreshed, which round-trips through CValue_TextChanged.
        GetR.Value = IIf(e.Delta > 0, GetR.Value + 1, GetR.Value - 1)
        Dim m As Color = Color.FromRgb(GetR.Value, GetG.Value, GetB.Value)

        CValue.Text = m.ToString
    End Sub
    Private Sub GetG_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)
        GetG.Value = IIf(e.Delta > 0, GetG.Value + 1, GetG.Value - 1)
        Dim m As Color = Color.FromRgb(GetR.Value, GetG.Value, GetB.Value)

        CValue.Text = m.ToString
    End Sub
    Private Sub GetB_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)
        GetB.Value = IIf(e.Delta > 0, GetB.Value + 1, GetB.Value - 1)
        Dim m As Color = Color.FromRgb(GetR.Value, GetG.Value, GetB.Value)

        CValue.Text = m.ToString
    End Sub
    Private Sub CValue_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            ' If C2Rgb throws, the exception is swallowed and the sliders keep their current
            ' values.
            Dim m As Color = CyvoTo.ColorFn.C2Rgb(CValue.Text)
            GetR.Value = m.R
            GetG.Value = m.G
            GetB.Value = m.B
        Catch ex As Exception

        End Try
    End Sub
End Class
