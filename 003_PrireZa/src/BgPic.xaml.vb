' Edits a list of background picture entries. Each entry gets a radio button, and checking one
' makes it the current entry (TopId, TopBg) and loads its path into the OPEN box. Path edits,
' positions from the move control, and stepped size, opacity and Ran changes all go to the current
' entry. Each of these changes raises ReBG with the whole list. Stepped changes run through Runth
' on its own thread: a button press sets Key and IsRun. Closing only hides the window, so the list
' is kept.
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports RalnoLio
Imports FenmetraControls
Imports CyvoTo

Public Class BgPic
    Inherits WindowBase
    ''' <summary>
    ''' TopId is the current entry's Name and TopBg is the entry itself; both stay unset until an
    ''' entry is added or checked.
    ''' </summary>
    Dim TopId As String = ""
    Dim TopBg As RalnoLio.Bgpic
    Dim Runth As New TimerTh(100)
    ''' <summary>
    ''' Selects the step Runth_OneTime applies: S+, S-, O+, O- or R+. Any other value changes
    ''' nothing.
    ''' </summary>
    Dim Key As String = ""
    Private BgList As New List(Of RalnoLio.Bgpic)
    Public Event ReBG(ByVal bl As List(Of RalnoLio.Bgpic))
    ''' <summary>
    ''' Assigning replaces the list by reference and rebuilds the radio buttons from it.
    ''' </summary>
    Public Property BgLi() As List(Of RalnoLio.Bgpic)
        Get
            Return BgList
        End Get
        Set(ByVal value As List(Of RalnoLio.Bgpic))
            BgList = value
            ReList()
        End Set
    End Property
    Private Sub ReList()
        ' Removing from the last index down keeps the remaining indexes valid while the collection
        ' shrinks.
        For i = RbList.Children.Count - 1 To 0 Step -1
            Try
                Dim r As RadioButton = RbList.Children(i)
                RbList.Children.Remove(r)
            Catch ex As Exception

            End Try
        Next
        For i = 0 To BgList.Count - 1
            Try
                ' Add_RBT checks each new button, so after the loop the last entry is current. Tag
                ' carries the entry's Name for RadioButton_Checked.
                Dim RBT As New RadioButton With {.Content = "背景", .Style = Me.FindResource("WBGRadioButton"), .Tag = BgList(i).Name}
                AddHandler RBT.Checked, AddressOf RadioButton_Checked
                Add_RBT(RBT.Name, RBT)
            Catch ex As Exception

            End Try
        Next

    End Sub
    Private Sub OPEN_TextChanged(sender As Object, e As TextChangedEventArgs) Handles OPEN.TextChanged
        Try
            ' If no entry is current, TopBg.Path throws and the catch skips raising ReBG.
            PicView.Source = OPEN.Text
            TopBg.Path = OPEN.Text
            RaiseEvent ReBG(BgList)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' An 18-digit timestamp down to ten-thousandths of a second serves as both the button
            ' Tag and the entry Name.
            Dim id As String = Format(Now, "yyyyMMddHHmmssffff")
            Dim RBT As New RadioButton With {.Content = "背景", .Style = Me.FindResource("WBGRadioButton"), .Tag = id}
            AddHandler RBT.Checked, AddressOf RadioButton_Checked
            ' Checking the button here runs RadioButton_Checked before the entry is in BgList, so
            ' TopBg becomes Nothing and OPEN is cleared. The assignments below then make the new
            ' entry current.
            Add_RBT(id, RBT)
            ' New entries start fully opaque, with Ran 0, a 1x1 size and the origin as position.
            Dim bg As New RalnoLio.Bgpic With {.Name = id, .Opc = 1, .Ran = 0, .Path = "", .XY = New Point(0, 0), .Size = New Size(1, 1)}
            BgList.Add(bg)
            TopId = id
            TopBg = bg
            Move_Ctrl.SetXy(New Point(0, 0))
            RaiseEvent ReBG(BgList)
        Catch ex As Exception

        End Try


    End Sub

    Private Sub Add_RBT(ByVal id As String, ByVal RBT As System.Windows.Controls.RadioButton)
        Me.RbList.Children.Add(RBT)
        RBT.IsChecked = True
    End Sub
    ''' <summary>
    ''' Searches BgList in order for TopId. A match also moves the move control to that entry's XY;
    ''' no match returns Nothing.
    ''' </summary>
    Private Function GetBg() As RalnoLio.Bgpic
        Try
            For Each bp In BgList
                If bp.Name = TopId Then
                    Move_Ctrl.SetXy(bp.XY)
                    Return bp
                End If
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    Private Sub RadioButton_Checked(sender As Object, e As RoutedEventArgs)
        TopId = CType(sender, RadioButton).Tag

        TopBg = GetBg()
        ' Setting OPEN.Text afterwards fires TextChanged when the text differs, and that reloads
        ' the preview from the path.
        PicView.Source = ""
        Try
            OPEN.Text = TopBg.Path
        Catch ex As Exception
            OPEN.Text = ""
        End Try

    End Sub

    Private Sub MoveCtl_ReMove(ByVal XY As String, ByVal Val As System.Windows.Point)
        ' Only Val is used; the XY string argument is ignored.
        TopBg.XY = Val
        RaiseEvent ReBG(BgList)
    End Sub

    Private Sub Move_Ctrl_Loaded(sender As Object, e As RoutedEventArgs)
        ' Raising AddBgBtn's Click as if it were pressed gives an empty list a first entry once
        ' the move control loads.
        If BgList.Count <= 0 Then
            AddBgBtn.RaiseEvent(New RoutedEventArgs(Primitives.ButtonBase.ClickEvent))
        End If
    End Sub

    Private Sub BgPic_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Cancelling the close and hiding instead keeps the window and its list alive for reuse.
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub MButton_Click_1(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub Fangda_Click(sender As Object, e As RoutedEventArgs) Handles Fangda.Click

    End Sub
    Private Sub MoveRun()
        AddHandler Runth.OneTime, AddressOf Runth_OneTime
        Dim td As New Thread(AddressOf Runth.Run)
        td.Start()
    End Sub
    ''' <summary>
    ''' Applies one step per call. S+ multiplies both sides by 1.01 (100x50 becomes 101x50.5), and
    ''' S- divides by 1.01, undoing one S+. Opacity moves by 0.01 only while it is below 1 or above
    ''' 0, so it can overshoot a little: 0.995 becomes 1.005. R+ only ever increments.
    ''' </summary>
    Private Sub Runth_OneTime(ByVal b As Boolean)
        Select Case Key
            Case "S+"
                TopBg.Size = New Size(TopBg.Size.Width * 1.01, TopBg.Size.Height * 1.01)
            Case "S-"
                TopBg.Size = New Size(TopBg.Size.Width / 1.01, TopBg.Size.Height / 1.01)
            Case "O+"
                If TopBg.Opc < 1 Then
                    TopBg.Opc += 0.01
                End If
            Case "O-"
                If TopBg.Opc > 0 Then
                    TopBg.Opc -= 0.01
                End If
            Case "R+"
                TopBg.Ran += 1
        End Select
        ' ReBG is raised on every call, even when Key matched nothing or a limit stopped the
        ' change.
        RaiseEvent ReBG(BgList)
    End Sub

    Private Sub Fangda_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
    End Sub
    Private Sub Fangda_MouseUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' Clearing IsRun is how a press-and-hold adjustment stops.
        Runth.IsRun = False
    End Sub

    Private Sub Fangda_PreviewMouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' Key is set before IsRun, so the first step already uses the new adjustment.
        Key = "S+"
        Trace.Write(Key)
        Runth.IsRun = True
    End Sub

    Private Sub BgPic_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        MoveRun()
    End Sub

    Private Sub Suoxiao_PreviewMouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Key = "S-"
        Trace.Write(Key)
        Runth.IsRun = True

    End Sub

    Private Sub Ran_PreviewMouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Key = "R+"
        Trace.Write(Key)
        Runth.IsRun = True

    End Sub

    Private Sub OLess_PreviewMouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Key = "O-"
        Runth.IsRun = True

    End Sub

    Private Sub OPlus_PreviewMouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Key = "O+"
        Runth.IsRun = True

    End Sub

    Private Sub Del_Click(sender As Object, e As RoutedEventArgs) Handles Del.Click
        ' Clearing the text also clears the current entry's Path through TextChanged; the entry
        ' itself stays in BgList.
        OPEN.Text = ""
        RaiseEvent ReBG(BgList)
    End Sub
End Class
