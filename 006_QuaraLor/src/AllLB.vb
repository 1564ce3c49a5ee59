' Builds a drawer of image buttons from a list of DLLi items and reports selection and hover
' through events. Load should run after Li is filled, because it creates one 60 by 60 button per
' item, carrying that item's id and picture. Hovering a button raises ReSenderId with the drawer's
' own Id, the item id, the button's bounds relative to the drawer and its image.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media

Public Class DrawerLi
    Public Property Id As Integer = 0
    Private _IsSelect As Boolean = False
    ''' <summary>
    ''' Setting the flag also sets Lhead's checked state, so the header always matches the stored
    ''' value.
    ''' </summary>
    Public Overloads Property IsSelect As Boolean
        Get
            Return _IsSelect
        End Get
        Set(ByVal value As Boolean)
            _IsSelect = value
            Me.Lhead.IsChecked = value
        End Set
    End Property
    Public Property Ltitie As String
        Get
            Return Me.Lhead.Content
        End Get
        Set(ByVal value As String)
            Me.Lhead.Content = value
        End Set
    End Property
    Public Property Li As New List(Of DLLi)
    Public Sub Load()
        ' Clearing first means repeated calls replace the buttons instead of adding duplicates.
        Me.BLI.Children.Clear()
        For i As Integer = 0 To Me.Li.Count - 1
            Dim wi As New FenmetraControls.IButton()
            AddHandler wi.PreviewMouseDown, AddressOf Me.IButton_MouseDown '单击
            AddHandler wi.MouseEnter, AddressOf Me.IButton_MouseEnter '鼠标悬停
            wi.Id = Me.Li(i).id
            wi.Width = 60
            wi.Height = 60
            wi.Margin = New Thickness(10)

            wi.ImageBg = Me.Li(i).Pic

            ' The style comes from the button's resource lookup. If the resource is not a Style,
            ' TryCast yields Nothing.
            wi.Style = TryCast(wi.FindResource("DragIButton"), Style)
            Me.BLI.Children.Add(wi)
        Next
    End Sub
    Public Delegate Sub ReSelectEventHandler(ByVal i As Integer)
    Public Event ReSelect As ReSelectEventHandler
    Private Sub RadioButton_Click(sender As Object, e As RoutedEventArgs)
        ' Sends this drawer's Id, so a listener can tell which drawer was chosen.
        RaiseEvent ReSelect(Me.Id)
    End Sub
    Public Delegate Sub ReSenderIdEventHandler(ByVal Fid As Integer, ByVal id As Integer, ByVal r As Rect, ByVal img As ImageSource)
    Public Event ReSenderId As ReSenderIdEventHandler
    Private Sub IButton_MouseEnter(sender As Object, e As MouseEventArgs)
        Dim bt = DirectCast(sender, FenmetraControls.IButton)

        Dim rect As New Rect()
        ' Takes the button's top-left corner in the drawer's coordinates, so the rectangle can be
        ' placed over the drawer.
        rect.X = bt.TranslatePoint(New Point(0, 0), Me).X
        rect.Y = bt.TranslatePoint(New Point(0, 0), Me).Y
        rect.Width = bt.ActualWidth
        rect.Height = bt.ActualHeight
        RaiseEvent ReSenderId(Me.Id, bt.Id, rect, bt.ImageBg)
    End Sub
    Private Sub IButton_MouseLeave(sender As Object, e As MouseEventArgs)
        Dim rect As New Rect()
        rect.X = 0
        rect.Y = 0
        rect.Width = 0
        rect.Height = 0
    End Sub
    Private Sub IButton_Click(sender As Object, e As RoutedEventArgs)
    End Sub
    Private Sub IButton_MouseDown(sender As Object, e As MouseButtonEventArgs)
    End Sub
End Class
Public Class DLLi
    Public Property id As Integer = 0
    Public Property Nm As String = ""
    Public Property Pic As System.Windows.Media.ImageSource = Nothing

End Class
Public Class pianPick

End Class
