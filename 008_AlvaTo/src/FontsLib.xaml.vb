' Lists installed font families that carry a zh-cn name, plus a range of even font sizes, and
' raises ReFont or ReFsize when the user picks one. Loaded fills SysFont with names and MyFlib
' with name-to-family pairs, which selection uses to get the FontFamily back. A .TTF file can also
' supply the family. Closing only hides the window, so 字号 and the lists persist. Activated shows
' 字号 in the size list with 显示中 set to stop that from counting as a user choice.
Imports System.ComponentModel
Imports System.Windows.Media
Imports CyvoTo
Public Class FontsLib
    Inherits FenmetraControls.WindowBase
    ''' <summary>
    ''' SysFont holds only name strings, so this list is the lookup from a shown name to its
    ''' FontFamily.
    ''' </summary>
    Dim MyFlib As New List(Of MyFont)
    Public Event ReFont(ByVal f As System.Windows.Media.FontFamily)
    Public Event ReFsize(ByVal s As Integer)
    Private Sub FontsLib_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        MyFlib.Clear()
        For Each myfamily In System.Windows.Media.Fonts.SystemFontFamilies
            Dim familyName As String = Nothing
            Dim families = myfamily.FamilyNames

            ' Families without a zh-cn name are skipped and appear in neither list.
            If families.ContainsKey(System.Windows.Markup.XmlLanguage.GetLanguage("zh-cn")) Then
                Dim lang = System.Windows.Markup.XmlLanguage.GetLanguage("zh-cn")
                If families.TryGetValue(lang, familyName) Then
                    Me.SysFont.Items.Add(familyName)
                    MyFlib.Add(New MyFont With {.Name = familyName, .Font = myfamily})
                End If
            End If

        Next
        Dim MaxFsize As Integer = Setting.Read("Base", "MaxFsize", "")
        ' Item k is size 24 + 2k, which Activated relies on: MaxFsize 30 gives 24, 26, 28, 30, and
        ' anything below 24 gives no items.
        For i As Integer = 24 To MaxFsize Step 2
            Font_Size.Items.Add(i)
        Next
    End Sub

    Private Sub SysFont_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        ' Find returns the first match, so if two families share a zh-cn name the earlier one
        ' wins.
        FontShow.FontFamily = MyFlib.Find(Function(x) If(x.Name = Me.SysFont.SelectedValue, True, False)).Font
        RaiseEvent ReFont(FontShow.FontFamily)
    End Sub

    Private Sub OpenFont_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles OpenFont.Click
        Try
            Dim pf As String = (New Ford).GetAs("字体文件 (*.TTF)|*.TTF")
            ' An empty path leaves the current family, yet ReFont is still raised below; only the
            ' file's first family is used.
            If pf <> "" Then
                FontShow.FontFamily = System.Windows.Media.Fonts.GetFontFamilies(pf)(0)
            End If
            RaiseEvent ReFont(FontShow.FontFamily)
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message)

        End Try
    End Sub

    Private Sub FontsLib_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed

    End Sub

    ''' <summary>
    ''' Cancelling the close keeps this instance alive so the host can Show it again.
    ''' </summary>
    Private Sub FontsLib_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub FontSize_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        ' True only while Activated sets the index, so that selection neither overwrites 字号 nor
        ' raises ReFsize.
        If 显示中 Then Exit Sub
        字号 = Font_Size.SelectedValue
        RaiseEvent ReFsize(Font_Size.SelectedValue)
    End Sub
    ''' <summary>The page's size, given by the host before Show and kept at the size picked since.</summary>
    Public Property 字号 As Double = 50
    Dim 显示中 As Boolean
    Private Sub FontsLib_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Maps a size to its index: 50 gives (50-24)/2 = 13, the item 50; an odd size shows an even neighbour.
        ' Showing the size raises nothing, so the page keeps its own (45 stays 45).
        显示中 = True
        ' CInt rounds halves to even: 45 gives 21 / 2 = 10.5, then index 10, which is 44.
        Font_Size.SelectedIndex = CInt(CInt(字号 - 24) / 2)
        显示中 = False
    End Sub
End Class
