' Lets the user manage a list of background pictures: add them, pick one, and set its image path,
' position, size, opacity and a counter named Ran. Each background gets a RadioButton in RbList
' whose Tag holds its Name. Checking a button makes that entry the current one (TopId and TopBg)
' and loads its path into OPEN. Edits from the path box, Move_Ctrl and the press-and-hold buttons
' go to TopBg. After each edit the whole BgList is raised through ReBG, and Runth, started on
' Loaded, applies the held-button adjustment on each of its ticks.
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Threading
Imports CyvoTo
Imports MoluControls
Imports MoluPic
Imports RalnoLio
Public Class BgPic
    Inherits WindowBase
    ''' <summary>
    ''' Name of the selected background, which GetBg uses to find TopBg in BgList.
    ''' </summary>
    Dim TopId As String = ""
    Dim TopBg As RalnoLio.Bgpic
    Dim Runth As New CyvoTo.TimerTh(100)
    ''' <summary>
    ''' Which adjustment Runth_OneTime applies; set by the PreviewMouseDown handlers.
    ''' </summary>
    Dim Key As String = ""
    Dim BgList As New List(Of RalnoLio.Bgpic)
    Public Event ReBG(bl As List(Of RalnoLio.Bgpic))
    ''' <summary>
    ''' Setting the list rebuilds the radio buttons to match it.
    ''' </summary>
    Public Property BgLi As List(Of RalnoLio.Bgpic)
        Get
            Return BgList
        End Get
        Set(value As List(Of RalnoLio.Bgpic))
            BgList = value
            ReList()
        End Set
    End Property
    Private Sub ReList()
        ' Walks backwards so that removing a child does not shift the indexes still to be visited.
        For i As Integer = RbList.Children.Count - 1 To 0 Step -1
            Try
                Dim ch As RadioButton = RbList.Children(i)
                RbList.Children.Remove(ch)
            Catch ex As Exception

            End Try
        Next
        For i As Integer = 0 To BgList.Count - 1
            Try
                Dim ch As RadioButton
                ' Tag carries the background's Name, which RadioButton_Checked copies into TopId.
                ch = New RadioButton With {.Content = "背景", .Style = Me.FindResource("WBGRadioButton"), .Tag = BgList(i).Name}
                AddHandler ch.Checked, AddressOf RadioButton_Checked
                ' Add_RBT checks each new button, so the last background in the list ends up
                ' selected.
                Add_RBT(ch.Name, ch)
            Catch ex As Exception

            End Try
        Next
    End Sub

    Private Sub OPEN_TextChanged(sender As Object, e As TextChangedEventArgs) Handles OPEN.TextChanged
        Try
            PicView.Source = OPEN.Text
            ' Paths under the application folder are stored with that prefix replaced by ">>>::",
            ' e.g. base "C:\App\" and "C:\App\img\a.png" give ">>>::img\a.png".
            TopBg.Path = OPEN.Text.Replace(System.AppDomain.CurrentDomain.BaseDirectory, ">>>::")
            RaiseEvent ReBG(BgList)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' The id is a timestamp down to ten-thousandths of a second, so buttons added in
            ' separate clicks get distinct Names.
            Dim id As String = Format(Now, "yyyyMMddHHmmssffff")
            Dim Rbt As RadioButton = New RadioButton With {.Content = "背景", .Style = Me.FindResource("WBGRadioButton"), .Tag = id}
            AddHandler Rbt.Checked, AddressOf RadioButton_Checked
            ' Checking the button here already runs RadioButton_Checked, before bb is in BgList,
            ' so TopId and TopBg are set again below.
            Add_RBT(id, Rbt)
            ' A new background starts fully opaque at the origin, with Ran 0, size 1×1 and no
            ' image.
            Dim bb As RalnoLio.Bgpic = New RalnoLio.Bgpic With {.Name = id, .Opc = 1, .Ran = 0, .Path = "", .XY = New Point(0, 0), .Size = New Size(1, 1)}
            BgList.Add(bb)
            TopId = id
            TopBg = bb
            Move_Ctrl.SetXy(New Point(0, 0))
            RaiseEvent ReBG(BgList)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Add_RBT(id As String, RBT As RadioButton)
        RbList.Children.Add(RBT)
        RBT.IsChecked = True
    End Sub
    ''' <summary>
    ''' If no entry matches TopId, returns a new Bgpic that is not in BgList. A match also moves
    ''' Move_Ctrl to that entry's position.
    ''' </summary>
    Private Function GetBg() As RalnoLio.Bgpic
        Dim BB As New RalnoLio.Bgpic
        Try
            For Each item In BgList
                If item.Name = TopId Then
                    Move_Ctrl.SetXy(item.XY)
                    BB = item
                    Return BB
                End If
            Next
            Return BB
        Catch ex As Exception
            Return BB
        End Try
    End Function
    Private Sub RadioButton_Checked(sender As Object, e As RoutedEventArgs)
        ' TopId must be set before GetBg, which looks the entry up by it.
        TopId = CType(sender, RadioButton).Tag
        TopBg = GetBg()
        PicView.Source = ""
        Try
            ' Setting OPEN.Text raises OPEN_TextChanged, which writes the path back into PicView
            ' and TopBg and raises ReBG.
            OPEN.Text = TopBg.Path
        Catch ex As Exception
            OPEN.Text = ""
        End Try
    End Sub

    Private Sub MoveCtl_ReMove(XY As String, Val As Point)
        TopBg.XY = Val
        RaiseEvent ReBG(BgList)
    End Sub

    Private Sub Move_Ctrl_Loaded(sender As Object, e As RoutedEventArgs)
        ' Makes sure there is always at least one background by raising a Click on AddBgBtn.
        If BgList.Count <= 0 Then
            AddBgBtn.RaiseEvent(New RoutedEventArgs(Button.ClickEvent))
        End If
    End Sub

    Private Sub BgPic_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Hides the window instead of closing it, so the instance and its BgList stay alive to be
        ' shown again.
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub MButton_Click_1(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub Fangda_Click(sender As Object, e As RoutedEventArgs) Handles Fangda.Click

    End Sub
    Private Sub MoveRun()
        AddHandler Runth.OneTime, AddressOf Runth_OneTime
        ' A background thread, so the never-ending timer loop doesn't keep the process alive after Shutdown.
        Dim th As New System.Threading.Thread(AddressOf Runth.Run) With {.IsBackground = True}
        th.Start()
    End Sub
    ''' <summary>
    ''' Raised by Runth on its thread. Each S tick scales by 1.01, so 1×1 becomes 1.01×1.01 and then
    ''' 1.0201×1.0201. Opacity moves in 0.01 steps, and the bound is tested before the step. ReBG is
    ''' raised on every call, even when Key matches no case.
    ''' </summary>
    Private Sub Runth_OneTime(b As Boolean)
        Select Case Key
            Case "S+"
                TopBg.Size = New Size(TopBg.Size.Width * 1.01, TopBg.Size.Height * 1.01)
            Case "S-"
                TopBg.Size = New Size(TopBg.Size.Width / 1.01, TopBg.Size.Height / 1.01)
            Case "O+"
                If TopBg.Opc < 1 Then TopBg.Opc += 0.01
            Case "O-"
                If TopBg.Opc > 0 Then TopBg.Opc -= 0.01
            Case "R+"
                TopBg.Ran += 1
        End Select
        RaiseEvent ReBG(BgList)
    End Sub

    Private Sub Fangda_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
    End Sub

    Private Sub Fangda_MouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        Runth.IsRun = False
    End Sub

    Private Sub Fangda_PreviewMouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' Key is set before IsRun so the first tick already uses the new adjustment.
        Key = "S+"
        Trace.Write(Key)
        Runth.IsRun = True
    End Sub

    Private Sub BgPic_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        MoveRun()
    End Sub

    Private Sub Suoxiao_PreviewMouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        Key = "S-"
        Trace.Write(Key)
        Runth.IsRun = True
    End Sub

    Private Sub Ran_PreviewMouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        Key = "R+"
        Trace.Write(Key)
        Runth.IsRun = True
    End Sub

    Private Sub OLess_PreviewMouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        Key = "O-"
        Runth.IsRun = True
    End Sub

    Private Sub OPlus_PreviewMouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        Key = "O+"
        Runth.IsRun = True
    End Sub

    Private Sub Del_Click(sender As Object, e As RoutedEventArgs) Handles Del.Click
        ' Clearing the box goes through OPEN_TextChanged, which empties TopBg.Path.
        OPEN.Text = ""
        RaiseEvent ReBG(BgList)
    End Sub
End Class
