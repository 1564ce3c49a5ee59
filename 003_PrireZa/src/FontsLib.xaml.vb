' Lets the user choose a font and a size, and reports each choice to listeners through the ReFont
' and ReFsize events. On load the window lists system fonts and sizes, and MyFlib lets a selected
' name be turned back into its font family for the FontShow preview. Closing only hides the
' window, so the instance and its lists survive between showings.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.ComponentModel
Imports MoluControls
Public Class FontsLib
    Inherits MoluControls.WindowBase
    ''' <summary>
    ''' Pairs each listed display name with its family; lookups by name return the first match.
    ''' </summary>
    Dim MyFlib As New List(Of MyFont)
    ''' <summary>
    ''' True only while Activated syncs the size list, so that programmatic change is not raised as
    ''' ReFsize.
    ''' </summary>
    Dim Showing As Boolean = False
    Public Event ReFont(ByVal f As FontFamily)
    Public Event ReFsize(ByVal s As Integer)
    Private Sub FontsLib_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        MyFlib.Clear()
        For Each f As FontFamily In Fonts.SystemFontFamilies
            Dim nameText As LanguageSpecificStringDictionary = f.FamilyNames
            ' Only families that carry a zh-cn name are listed, and they are shown by that name.
            If nameText.ContainsKey(System.Windows.Markup.XmlLanguage.GetLanguage("zh-cn")) Then
                Dim sourceFontName As String = Nothing
                If nameText.TryGetValue(System.Windows.Markup.XmlLanguage.GetLanguage("zh-cn"), sourceFontName) Then
                    SysFont.Items.Add(sourceFontName)
                    MyFlib.Add(New MyFont With {.Name = sourceFontName, .Font = f})
                End If
            End If
        Next
        '加载大小
        For i = 24 To 220 Step 2
            ' 24 to 220 in steps of 2 gives (220-24)/2+1 = 99 sizes.
            FontSize.Items.Add(i)
        Next
    End Sub

    Private Sub SysFont_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        FontShow.FontFamily = MyFlib.Find(Function(x) As Boolean
                                              If x.Name = SysFont.SelectedValue Then Return True Else Return False
                                          End Function).Font

        RaiseEvent ReFont(FontShow.FontFamily)
    End Sub

    Private Sub OpenFont_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles OpenFont.Click
        Try
            Dim Fpath As String = New CyvoTo.Ford().GetAs("字体文件 (*.TTF)|*.TTF")
            If Fpath <> "" Then
                ' A file may hold several families; only the first is used.
                FontShow.FontFamily = Fonts.GetFontFamilies(Fpath)(0)
            End If
            ' Raised even when no file was chosen, resending the current preview family.
            RaiseEvent ReFont(FontShow.FontFamily)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FontsLib_Closed(sender As Object, e As System.EventArgs) Handles MyBase.Closed

    End Sub

    Private Sub FontsLib_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.Hide()
        ' Cancelling the close keeps this instance, so it can be shown again without reloading.
        e.Cancel = True
    End Sub

    Private Sub FontSize_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not Showing Then RaiseEvent ReFsize(FontSize.SelectedValue)
    End Sub

    Private Sub FontsLib_Activated(sender As Object, e As System.EventArgs) Handles MyBase.Activated
        ' Sizes run from 24 in steps of 2, so size 30 maps to index (30-24)/2 = 3.
        ' Showing the sheet's size changes nothing: an odd size has no item of its own.
        Showing = True
        FontSize.SelectedIndex = CInt(Com.NewP.Fsize - 24) / 2
        Showing = False
    End Sub
End Class
