' Builds a row of radio buttons and FButtons inside LiBox from a comma-separated descriptor
' string, and reports clicks through the ReRa event. Setting Li rebuilds the children: each item's
' two-character prefix picks the kind of control, and the rest of the item becomes the Content
' that ReRa later passes on. Enable decides what ReRa carries, which is the clicked Content when
' unlocked, or the fixed words "Enable" or "Lock". Sli and 默认 check the child whose Content
' matches, and the 通知 flag lets 默认 do so without raising one notification. Vip shows or hides the
' items whose prefix carries a G.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports CyvoTo
Imports MoluControls
Public Class MenuLi
    ''' <summary>
    ''' Holds the radio buttons made from R prefixes and the FButtons made from B prefixes, so the
    ''' Vip setter can revisit them. Buttons with a C prefix are not tracked here.
    ''' </summary>
    Private Rli As New List(Of RadioButton)
    Private Bli As New List(Of FButton)
    ''' <summary>
    ''' Read only while Addli runs. When it is True, BotLine is Hidden, so it must be set before Li
    ''' to take effect.
    ''' </summary>
    Public Property 末尾 As Boolean = False

    Private _Vip As 软件版本 = 软件版本.个人版

    Public Property Vip() As 软件版本
        Get
            Return _Vip
        End Get
        Set(ByVal value As 软件版本)
            _Vip = value
            ' Items whose Uid is "G" (from an RG or BG prefix) are shown only under 小贴士. Every
            ' other tracked item is set Visible, whatever its earlier state was.
            Rli.ForEach(Sub(x) x.Visibility = IIf(x.Uid = "G", IIf(value = 软件版本.小贴士, Visibility.Visible, Visibility.Collapsed), Visibility.Visible))
            Bli.ForEach(Sub(x) x.Visibility = IIf(x.Uid = "G", IIf(value = 软件版本.小贴士, Visibility.Visible, Visibility.Collapsed), Visibility.Visible))
        End Set
    End Property
    Public Event ReRa(ByVal S As String)
    Private _Enable As EnableType = EnableType.UnLock
    ''' <summary>
    ''' 是否锁定
    ''' </summary>
    ''' <returns></returns>
    Public Property Enable() As EnableType
        Get
            Return _Enable
        End Get
        Set(ByVal value As EnableType)
            _Enable = value
        End Set
    End Property
    ''' <summary>
    ''' This default is turned into controls only when the Li setter runs, since Addli is called
    ''' from there alone.
    ''' </summary>
    Private _li As String = "R_A3,R_A4"
    ''' <summary>
    ''' 多选项
    ''' </summary>
    ''' <returns></returns>
    Public Property Li() As String
        Get
            Return _li
        End Get
        Set(ByVal value As String)
            _li = value
            Addli(_li)
        End Set
    End Property
    Private Sub Addli(ByVal L As String)
        ' Any exception ends the build silently and leaves the controls added so far in LiBox.
        Try
            LiBox.Children.Clear()
            ' Example: "R_A3,RGTips,B_Save" gives a radio button with Uid "_" and Content "A3", a
            ' radio button with Uid "G" and Content "Tips" that shows only under 小贴士, and an
            ' FButton with Uid "_" and Content "Save".
            Dim lis As Array = Split(L, ",")

            For a As Integer = 0 To UBound(lis)
                Dim S As String = lis(a)
                ' Items with an unknown prefix, or shorter than two characters, match no Case and
                ' are skipped. An item of exactly two characters gives empty Content.
                Dim T As String = Left(S, 2)
                Select Case T
                    Case "R_", "RJ", "RG", "RZ", "RN"
                        '单选
                        Dim S1 As String = Right(S, Len(S) - 2)
                        ' The style is looked up from a new ResourceDictionary for each item. If
                        ' the key is missing, TryCast yields Nothing instead of failing.
                        Dim Style As Style = TryCast((New ResourceDictionary() With {.Source = New Uri("/MoluControls;component/Style/Themes/RadioButton.xaml", UriKind.RelativeOrAbsolute)})("BoxRadioButton"), Style)
                        ' Uid keeps only the second prefix character, so RG becomes "G", which is
                        ' the value the Vip setter and this Visibility test rely on.
                        Dim r As New RadioButton With {.Uid = T.Replace("R", ""), .Style = Style, .Content = S1, .Padding = New Thickness(10, 10, 10, 10), .Margin = New Thickness(10, 0, 10, 0), .BorderBrush = New SolidColorBrush(Color.FromRgb(13, 55, 89)), .Visibility = IIf(T = "RG", IIf(Vip = 软件版本.小贴士, Visibility.Visible, Visibility.Collapsed), Visibility.Visible)}
                        AddHandler r.Click, AddressOf R_MouseLeftButtonUp
                        Rli.Add(r)
                        LiBox.Children.Add(r)
                    Case "B_", "BJ", "BG", "BZ", "BN"
                        '按钮
                        Dim S1 As String = Right(S, Len(S) - 2)
                        Dim Style As Style = TryCast((New ResourceDictionary() With {.Source = New Uri("/moluControls;component/Control/FButton.xaml", UriKind.RelativeOrAbsolute)})("FButton_Transparency"), Style)
                        Dim r As New FButton With {.Uid = T.Replace("B", ""), .Style = Style, .Content = S1, .Padding = New Thickness(10, 10, 10, 10), .FIconMargin = New Thickness(0, 0, 0, 0), .FIcon = "", .BorderThickness = New Thickness(1), .BorderBrush = New SolidColorBrush(Color.FromRgb(0, 0, 0)), .Margin = New Thickness(10, 8, 10, 8), .Visibility = IIf(T = "BG", IIf(Vip = 软件版本.小贴士, Visibility.Visible, Visibility.Collapsed), Visibility.Visible)}
                        AddHandler r.Click, AddressOf O_MouseLeftButtonUp
                        Bli.Add(r)
                        LiBox.Children.Add(r)
                    ' C items get no Uid and are not added to Bli, so Vip never changes their
                    ' visibility. Their clicks still go through the same handler as B items.
                    Case "C_", "CJ", "CG", "CZ", "CN"
                        '自定义控件
                        Dim S1 As String = Right(S, Len(S) - 2)
                        Dim Style As Style = TryCast((New ResourceDictionary() With {.Source = New Uri("/moluControls;component/Control/FButton.xaml", UriKind.RelativeOrAbsolute)})("FButton_Transparency"), Style)
                        Dim r As New FButton With {.Style = Style, .Content = S1, .Padding = New Thickness(10, 10, 10, 10), .FIconMargin = New Thickness(0, 0, 0, 0), .FIcon = "", .Margin = New Thickness(10, 8, 10, 8)}
                        AddHandler r.Click, AddressOf O_MouseLeftButtonUp
                        LiBox.Children.Add(r)
                End Select
            Next
            BotLine.Visibility = IIf(末尾, Visibility.Hidden, Visibility.Visible)
        Catch ex As Exception
        End Try
    End Sub
    Private _Sli As String
    ''' <summary>
    ''' 默认可通知选择值
    ''' </summary>
    ''' <returns></returns>
    Public Property Sli As String
        Get
            Return _Sli
        End Get
        Set(ByVal value As String)
            _Sli = value
            SelectLi(value)
        End Set
    End Property
    ''' <summary>
    ''' Works like Sli, but first clears 通知, so the Checked notification caused by this selection is
    ''' swallowed instead of raising ReRa.
    ''' </summary>
    Public Property 默认 As String
        Get
            Return _Sli
        End Get
        Set(ByVal value As String)
            通知 = False
            _Sli = value
            SelectLi(value)
        End Set
    End Property
    Private Sub SelectLi(ByVal L As String)
        Try
            ' Children are typed Object here, so Content and IsChecked are resolved late-bound at
            ' run time. Every child whose Content equals L is checked, and any exception ends the
            ' loop and is written to Trace.
            For Each ra In LiBox.Children
                If ra.Content = L Then
                    ra.IsChecked = True
                End If
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Only 默认 clears this flag. The next RadioButton_Checked call consumes it by setting it back
    ''' to True and returning, so it stays False until a Checked call arrives.
    ''' </summary>
    Private 通知 As Boolean = True
    ''' <summary>
    ''' In Setting mode a check raises nothing and only switches Enable back to UnLock, so later
    ''' checks report Content again.
    ''' </summary>
    Private Sub RadioButton_Checked(sender As Object, e As RoutedEventArgs)
        If Not 通知 Then
            通知 = True
            Return
        End If
        Select Case _Enable
            Case EnableType.Enable
                RaiseEvent ReRa("Enable")
            Case EnableType.Lock
                RaiseEvent ReRa("Lock")
            Case EnableType.UnLock
                RaiseEvent ReRa(DirectCast(sender, RadioButton).Content)
            Case EnableType.Setting
                Enable = EnableType.UnLock
        End Select
    End Sub
    ''' <summary>
    ''' Handles clicks from both B and C buttons. In Setting mode nothing is raised.
    ''' </summary>
    Private Sub O_MouseLeftButtonUp(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Select Case _Enable
            Case EnableType.Enable
                RaiseEvent ReRa("Enable")
            Case EnableType.Lock
                RaiseEvent ReRa("Lock")
            Case EnableType.UnLock
                RaiseEvent ReRa(DirectCast(sender, FButton).Content)
        End Select
    End Sub
    ''' <summary>
    ''' Click fires even on a radio button that is already checked, so the same Content can be
    ''' reported twice in a row.
    ''' </summary>
    Private Sub R_MouseLeftButtonUp(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Select Case _Enable
            Case EnableType.Enable
                RaiseEvent ReRa("Enable")
            Case EnableType.Lock
                RaiseEvent ReRa("Lock")
            Case EnableType.UnLock
                RaiseEvent ReRa(DirectCast(sender, RadioButton).Content)
        End Select
    End Sub
End Class
