' Lets the user place, drag, resize, replace and hide an image on a canvas. The Logo image, its
' SizeC corner handle, the Border outline and DelBtn are all repositioned from Logo's canvas
' coordinates. MLogo holds the current state: the NLogo setter loads it, the drag handlers update
' its Point and Size, and SaveTag serializes it and raises 返回指令. A mouse-button release or a newly
' chosen image also writes the state into the 标注.Eset file, while deleting only hides the logo and
' raises the event.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Markup
Imports CyvoTo
Imports FenmetraControls
Imports RalnoLio
Imports RalnoLio.模板
Imports Newtonsoft.Json

Public Class LogoEditor
    Public Property 版本 As 软件版本 = 软件版本.ToB
    Public Property MFontf As Media.FontFamily = 字体库.正楷
    Private 当前标签 As New EThumb

    Public Property WorkArea As New Thickness(0)
    Public Event 返回指令(ByVal 指令 As 单元事件, ByVal 编号 As 事件内容)
    Dim MyName As String = "Logo >> "
    Dim MLogo As New Elogo
    Dim Eli As New List(Of EThumb)
    ''' <summary>
    ''' Puts the handle 5 px inside the logo's lower-right corner and sizes the outline to the logo.
    ''' </summary>
    Private Sub Logo_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        SizeC.SetValue(Canvas.TopProperty, Canvas.GetTop(Logo) + Logo.Height - 5)
        SizeC.SetValue(Canvas.LeftProperty, Canvas.GetLeft(Logo) + Logo.Width - 5)
        Border.Width = Logo.Width
        Border.Height = Logo.Height
    End Sub


#Region "设置"

    ''' <summary>
    ''' The setter copies fields into the existing MLogo instead of keeping value, so the getter
    ''' always returns the same instance. The position is clamped by AglinPoint before it is
    ''' applied.
    ''' </summary>
    Public Property NLogo As Elogo
        Get
            Return MLogo
        End Get
        Set(value As Elogo)
            Dim np As Point
            np = AglinPoint(value.Point, value.Size)
            MLogo.Img = 文件.提取(value.Img)
            MLogo.IsShow = value.IsShow
            MLogo.Point = np
            MLogo.Size = value.Size
            ' An empty image path falls back to the built-in resource image.
            If MLogo.Img <> "" Then
                Logo.Source = MLogo.Img
            Else
                Logo.Source = "/RalnoLio;component/Resources/Elogo.png"
            End If

            Logo.Width = value.Size.Width
            Logo.Height = value.Size.Height


            Logo.Visibility = IIf(value.IsShow, Visibility.Visible, Visibility.Hidden)
            Canvas.SetLeft(Logo, np.X)
            Canvas.SetTop(Logo, np.Y)
            ' The 5 px inset matches every other handler that moves the handle, so resize
            ' arithmetic stays consistent.
            Canvas.SetTop(SizeC, Canvas.GetTop(Logo) + Logo.Height - 5)
            Canvas.SetLeft(SizeC, Canvas.GetLeft(Logo) + Logo.Width - 5)
            Canvas.SetTop(Border, Canvas.GetTop(Logo))
            Canvas.SetLeft(Border, Canvas.GetLeft(Logo))
        End Set
    End Property

    ''' <summary>
    ''' Negative coordinates become 0, and a coordinate past the control's edge is pulled back by
    ''' size plus 10, e.g. Width 400, X 450, size 50 gives 340.
    ''' </summary>
    Private Function ReXy(ByVal v As Point, ByVal s As Size) As Point
        Dim re As Point = v
        If re.X < 0 Then re.X = 0
        If re.Y < 0 Then re.Y = 0
        If re.X > Me.Width Then re.X = Me.Width - s.Width - 10
        If re.Y > Me.Height Then re.Y = Me.Height - s.Height - 10
        Return re
    End Function

    ''' <summary>
    ''' Moves the logo by the drag delta, then realigns the handle, outline and delete button.
    ''' MLogo.Point changes here, but it is written to file only on button release.
    ''' </summary>
    Private Sub Thumb_DragDelta(sender As Object, e As Primitives.DragDeltaEventArgs)
        Try
            Canvas.SetLeft(Logo, Canvas.GetLeft(Logo) + e.HorizontalChange)
            Canvas.SetTop(Logo, Canvas.GetTop(Logo) + e.VerticalChange)
            Canvas.SetTop(SizeC, Canvas.GetTop(Logo) + Logo.Height - 5)
            Canvas.SetLeft(SizeC, Canvas.GetLeft(Logo) + Logo.Width - 5)
            Canvas.SetTop(Border, Canvas.GetTop(Logo))
            Canvas.SetLeft(Border, Canvas.GetLeft(Logo))
            Dim p As New Point(Canvas.GetLeft(Logo), Canvas.GetTop(Logo))
            MLogo.Point = p
            ' The delete button sits on the logo's top edge, 18 px in from the right.
            Canvas.SetLeft(DelBtn, p.X + Logo.Width - 18)
            Canvas.SetTop(DelBtn, p.Y)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub SizeC_DragDelta(sender As Object, e As Primitives.DragDeltaEventArgs)
        Try
            Dim hc = e.HorizontalChange
            Dim vc = e.VerticalChange
            ' Within 20 px of the logo's origin the delta on that axis is forced to +1, so
            ' shrinking stops there. For example, an offset of 20 becomes 21, giving width 21 + 5
            ' = 26.
            If (Canvas.GetLeft(SizeC) - Canvas.GetLeft(Logo)) <= 20 Then
                hc = 1
            End If
            If (Canvas.GetTop(SizeC) - Canvas.GetTop(Logo)) <= 20 Then
                vc = 1
            End If
            Canvas.SetLeft(SizeC, Canvas.GetLeft(SizeC) + hc)
            Canvas.SetTop(SizeC, Canvas.GetTop(SizeC) + vc)

            Logo.Width = Canvas.GetLeft(SizeC) - Canvas.GetLeft(Logo) + 5
            Logo.Height = Canvas.GetTop(SizeC) - Canvas.GetTop(Logo) + 5


        Catch ex As Exception
            ' On any error, reset to a 21 px logo with the handle 21 px from its origin.
            Canvas.SetLeft(SizeC, Canvas.GetLeft(Logo) + 21)
            Canvas.SetTop(SizeC, Canvas.GetTop(Logo) + 21)
            Logo.Width = 21
            Logo.Height = 21
        End Try
        ' A separate Try makes the outline and MLogo.Size follow the logo even after the reset
        ' above.
        Try
            Canvas.SetTop(Border, Canvas.GetTop(Logo))
            Canvas.SetLeft(Border, Canvas.GetLeft(Logo))
            Border.Width = Logo.Width
            Border.Height = Logo.Height
            MLogo.Size = New Size(Logo.Width, Logo.Height)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub
#End Region
#Region "鼠标处理"
    ''' <summary>
    ''' Hover handlers lower the handle's opacity to 0.01 instead of hiding it, so it still receives
    ''' mouse input.
    ''' </summary>
    Private Sub SizeC_MouseEnter(sender As Object, e As MouseEventArgs)
        Canvas.SetTop(Border, Canvas.GetTop(Logo))
        Canvas.SetLeft(Border, Canvas.GetLeft(Logo))
        Border.Width = Logo.Width
        Border.Height = Logo.Height
        Border.Visibility = Visibility.Visible
        SizeC.Opacity = 1
    End Sub

    Private Sub SizeC_MouseLeave(sender As Object, e As MouseEventArgs)
        Border.Visibility = Visibility.Hidden
        SizeC.Opacity = 0.01
    End Sub

    Private Sub Logo_MouseEnter(sender As Object, e As MouseEventArgs)
        SizeC.Opacity = 1
        Dim p As New Point(Canvas.GetLeft(Logo), Canvas.GetTop(Logo))
        Canvas.SetLeft(DelBtn, p.X + Logo.Width - 18)
        Canvas.SetTop(DelBtn, p.Y)
        DelBtn.Visibility = Visibility.Visible
    End Sub

    Private Sub Logo_MouseLeave(sender As Object, e As MouseEventArgs)
        SizeC.Opacity = 0.01
        DelBtn.Visibility = Visibility.Collapsed
    End Sub
#End Region
    Public Event ReTag()
    ''' <summary>
    ''' The chosen path has the application base directory stripped so it is stored relative to it,
    ''' and an empty result leaves the logo unchanged.
    ''' </summary>
    Private Sub Logo_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Dim f As New Ford
        Dim img As String = f.GetAs("图片文件 (*.png)|*.png|图片文件 (*.jpg)|*.jpg|图片文件 (*.jpeg)|*.jpeg|All files (*.*)|*.*")
        '上面功能不是很完善，
        '令用户无法停止选择状态，仍然可以选择不是文件类型的文件
        img = img.Replace(AppDomain.CurrentDomain.BaseDirectory, "")
        If img <> "" Then
            MLogo.Img = img
            Logo.Source = 文件.提取(MLogo.Img)
            SaveTag(True)
        End If
    End Sub
    ''' <summary>
    ''' Reads 标注.Eset from the application directory, converts it with 替换.学名印注 and deserializes it.
    ''' It then puts the current NLogo into it and raises 翻页 with number 0 and the logo JSON. Any
    ''' exception is swallowed, so an unreadable file also suppresses the event.
    ''' </summary>
    Private Sub SaveTag(Optional ByVal 自动 As Boolean = False)
        Try
            Dim s As String = AppDomain.CurrentDomain.BaseDirectory & "标注.Eset"
            Dim 标注数据 As 标注 = JsonConvert.DeserializeObject(Of 标注)(替换.学名印注.UTSTR转标注(New MyDes With {.Fname = s}.ReadStrFn))
            标注数据.Logo = NLogo
            Dim sid As Long = 0
            Dim sdata As String = JsonConvert.SerializeObject(NLogo)
            RaiseEvent 返回指令(单元事件.翻页, New 事件内容 With {.编号 = sid, .信息 = sdata})
            ' Without 自动 the event is raised but the file is left unchanged.
            If Not 自动 Then Exit Sub
            Dim jss = JsonConvert.SerializeObject(标注数据)
            jss = 替换.学名印注.标注转UTSTR(jss)
            Call New MyDes(jss, s).WriteStr()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Negative coordinates become 1, and one past the control's edge is pulled back by size plus
    ''' 100, e.g. Width 800, X 900, size 120 gives 580.
    ''' </summary>
    Private Function AglinPoint(ByVal v As Point, ByVal S As Size, Optional ByVal Act As String = "Add") As Point
        Dim NewP As New Point(0, 0)
        If v.X < 0 Then
            NewP.X = 1
        Else
            If v.X > Me.Width Then
                NewP.X = Me.Width - S.Width - 100
            Else
                NewP.X = v.X
            End If
        End If


        If v.Y < 0 Then
            NewP.Y = 1
        Else
            If v.Y > Me.Height Then
                NewP.Y = Me.Height - S.Height - 100
            Else
                NewP.Y = v.Y
            End If
        End If
        Return NewP
    End Function

    ''' <summary>
    ''' Releasing the mouse after a drag or resize persists the new position and size.
    ''' </summary>
    Private Sub Logo_PreviewMouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        SaveTag(True)
    End Sub

    Private Sub SizeC_PreviewMouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        SaveTag(True)
    End Sub
#Region "删除部分"
    ''' <summary>
    ''' After confirmation the entry is only hidden with IsShow False. SaveTag runs without 自动, so
    ''' listeners are notified but the file is not rewritten.
    ''' </summary>
    Private Sub DelBtn_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If Msg.询问("是否删除当前表组？") Then
            Try
                Msg.Warning("此条目为不可删除信息，系统将操作此条目为不可见模式")
                Logo.Visibility = Visibility.Collapsed
                MLogo.IsShow = False
                SaveTag()
            Catch ex As Exception
            End Try
        End If
    End Sub

#End Region


    ''' <summary>
    ''' True while the pointer is over the delete button; DelHide reads it to keep the button shown.
    ''' </summary>
    Dim BS As Boolean = False
    Private Sub DelBtn_MouseEnter(sender As Object, e As MouseEventArgs)
        BS = True
    End Sub

    Private Sub DelBtn_MouseLeave(sender As Object, e As MouseEventArgs)
        BS = False
        DelBtn.Visibility = Visibility.Collapsed
    End Sub

    Private Sub L_MouseEnter(sender As Object, e As MouseEventArgs)
        DelBtn.Visibility = Visibility.Visible
        当前标签 = CType(sender, EThumb)
        ' Places the delete button at the hovered thumb's right edge, 9 px above its top.
        DelBtn.SetValue(Canvas.LeftProperty, Canvas.GetLeft(sender) + 当前标签.ActualWidth)
        DelBtn.SetValue(Canvas.TopProperty, Canvas.GetTop(sender) - 9)
    End Sub
    Private Sub L_MouseLeave(sender As Object, e As MouseEventArgs)
        ' Runs TimerTh's 2000 wait on a worker thread so the UI is not blocked before the delayed
        ' hide.
        Dim TH As New TimerTh(2000)
        AddHandler TH.StopSleep, AddressOf THH_StopSleep
        Dim T As New System.Threading.Thread(AddressOf TH.Sleep)
        T.Start()
    End Sub
    Delegate Sub DelHandle()
    Private Sub THH_StopSleep(ByVal B As Boolean)

        ' Dispatcher.Invoke runs DelHide on the UI thread, since the handler may be called from
        ' the worker thread and DelBtn belongs to the UI thread.
        Me.Dispatcher.Invoke(New DelHandle(AddressOf DelHide))
    End Sub
    Private Sub DelHide()
        If BS Then
            Exit Sub
        End If
        DelBtn.Visibility = Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Moving over the button re-shows it if a delayed hide has already collapsed it.
    ''' </summary>
    Private Sub DelBtn_MouseMove(sender As Object, e As MouseEventArgs)
        DelBtn.Visibility = Visibility.Visible
    End Sub
End Class
