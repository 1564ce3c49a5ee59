' On load, adds a 20-by-20 label to ColorLib for each comma-separated CnColors entry, splitting it
' on "|" and using its third field for the background and its first field for the foreground.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class WarpColor
    Private Sub WarpColor_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim acl = Split(New CyvoTo.CnColors().ColorStr, ",")
        For i = 0 To UBound(acl)
            ' An entry with too few fields or an unconvertible colour throws, and the empty Catch
            ' skips it.
            Try
                Dim l As New Label
                Dim m = Split(acl(i), "|")
                l.Background = New SolidColorBrush(CyvoTo.ColorFn.C2Rgb(m(2)))

                l.Width = 20
                l.Height = 20
                l.HorizontalContentAlignment = HorizontalAlignment.Center
                l.Margin = New Thickness(2)
                l.Foreground = New SolidColorBrush(CyvoTo.ColorFn.C2Rgb(m(0)))

                ColorLib.Children.Add(l)
            Catch ex As Exception
            End Try
        Next
    End Sub
End Class
