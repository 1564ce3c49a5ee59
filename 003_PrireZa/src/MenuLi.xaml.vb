' A UserControl that fills LiBox with buttons described by the comma-separated Li string and
' reports clicks through ReRa. Setting Li rebuilds the row, and setting Sli checks the radio
' button whose content matches. Enable decides what a click reports: Enable and Lock send those
' fixed words, UnLock sends the button's text, and Setting consumes one radio check without
' raising anything.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Partial Public Class MenuLi
    Inherits UserControl
    '定义一个收发消息事件。
    Public Delegate Sub ReRaEventHandler(ByVal S As String)
    Public Event ReRa As ReRaEventHandler
    Public Property Enable() As EnableType = EnableType.UnLock
    ''' <summary>
    ''' The default is only returned by the getter; LiBox stays empty until Li is assigned, because
    ''' only the setter calls Addli.
    ''' </summary>
    Private _li As String = "R_A3,R_A4"
    Property Li() As String
        Get
            Return _li
        End Get
        Set(ByVal value As String)
            _li = value
            Addli(_li)
        End Set
    End Property
    Private Sub Addli(L As String)
        ' The row is cleared first, so each new Li replaces the buttons rather than appending to
        ' them.
        LiBox.Children.Clear()
        Dim Par = Split(L, ",")
        For i = 0 To UBound(Par)
            Dim Tp = Par(i)
            ' The two-character prefix picks the kind: "R_A3" becomes a radio button showing "A3",
            ' and "B_Save" becomes an FButton showing "Save". Any other prefix, or an entry
            ' shorter than two characters, adds nothing.
            Select Case Left(Tp, 2)
                Case "R_"
                    Dim t As String = Right(Tp, Len(Tp) - 2)
                    ' A fresh ResourceDictionary is loaded for every radio entry to fetch the
                    ' style.
                    Dim RB As Style = TryCast(New ResourceDictionary() With {.Source = New System.Uri("/FenmetraControls;component/Style/Themes/RadioButton.xaml", UriKind.RelativeOrAbsolute)}.Item("BoxRadioButton"), Style)
                    Dim Brb As New RadioButton() With {.Style = RB, .Content = t, .Padding = New Thickness(10, 10, 10, 10), .Margin = New Thickness(10, 0, 10, 0), .BorderBrush = New SolidColorBrush(Color.FromRgb(13, 55, 89))}
                    AddHandler Brb.Checked, AddressOf RadioButton_Checked
                    LiBox.Children.Add(Brb)
                Case "B_"
                    Dim s As String = Right(Tp, Len(Tp) - 2)
                    Dim FBStyle As Style = TryCast(New ResourceDictionary() With {.Source = New System.Uri("/fenmetraControls;component/Control/FButton.xaml", UriKind.RelativeOrAbsolute)}.Item("FButton_Transparency"), Style)
                    Dim FB As New FenmetraControls.FButton With {.Style = FBStyle, .Content = s, .Padding = New Thickness(0, 10, 10, 10), .MouseOverForeground = New SolidColorBrush(Color.FromRgb(13, 55, 89)), .FIconMargin = New Thickness(0, 0, 0, 0), .FIcon = ""}
                    AddHandler FB.Click, AddressOf O_MouseLeftButtonUp
                    LiBox.Children.Add(FB)
            End Select

        Next
    End Sub
    Private _Sli As String
    Property Sli() As String
        Set(ByVal value As String)
            _Sli = value
            ' Checking a button here fires Checked, so in UnLock mode a programmatic selection
            ' also raises ReRa, but only if that button was not already checked.
            SelectLi(value)
        End Set
        Get
            Return _Sli
        End Get
    End Property

    Private Sub SelectLi(L As String)
        Try
            ' Children are walked in order, and any child that is not a RadioButton is skipped.
            For Each child As UIElement In LiBox.Children
                Dim rdi As RadioButton = TryCast(child, RadioButton)
                If rdi IsNot Nothing AndAlso rdi.Content = L Then
                    rdi.IsChecked = True
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub RadioButton_Checked(sender As Object, e As RoutedEventArgs)
        Dim ee As RadioButton = CType(sender, RadioButton)
        ' In Setting mode the check is swallowed and the mode returns to UnLock, so only the next
        ' click is reported.
        Select Case Enable
            Case EnableType.Enable
                RaiseEvent ReRa("Enable")
            Case EnableType.Lock
                RaiseEvent ReRa("Lock")
            Case EnableType.UnLock
                RaiseEvent ReRa(ee.Content)
            Case EnableType.Setting
                Enable = EnableType.UnLock
        End Select
    End Sub

    ''' <summary>
    ''' There is no Setting case here, so in that mode button clicks raise nothing and the mode is
    ''' left unchanged.
    ''' </summary>
    Private Sub O_MouseLeftButtonUp(sender As Object, e As RoutedEventArgs)
        Dim ee As FenmetraControls.FButton = CType(sender, FenmetraControls.FButton)
        Select Case Enable
            Case EnableType.Enable
                RaiseEvent ReRa("Enable")
            Case EnableType.Lock
                RaiseEvent ReRa("Lock")
            Case EnableType.UnLock
                RaiseEvent ReRa(ee.Content)
        End Select
    End Sub

End Class
