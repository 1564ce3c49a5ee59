' Hosts four DrawerLi sections in Dbox as an accordion: selecting one animates it to fill most of
' the drawer and shrinks the others to 36 high. On load, the section with Id 0 is selected and the
' DY and ZH sections each get one entry. Item picks from any section are raised again with their
' rectangle moved into the drawer's own coordinates.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Partial Public Class Drawer
    Private Sub DrawerLi_ReSelect(i As Integer) Handles DY.ReSelect, TY.ReSelect, ZH.ReSelect, TP.ReSelect
        For Each it As DrawerLi In Dbox.Children
            If it.Id = i Then
                it.IsSelect = True
                ' For example, with ActualHeight 600 the selected section animates to a height of
                ' 492.
                Dim Fh As Double = Me.ActualHeight - 108
                CyvoTo.动画.DA(it, it.ActualHeight, Fh, CyvoTo.动画.PPATH.Height)
            Else
                it.IsSelect = False
                CyvoTo.动画.DA(it, it.ActualHeight, 36, CyvoTo.动画.PPATH.Height)
            End If
        Next
    End Sub
    Private Sub Drawer_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        DrawerLi_ReSelect(0)

        LoadDY()
        LoadZH()
    End Sub
    Public Event ReSenderId(Fid As Integer, Id As Integer, r As Rect, im As ImageSource)
    Private Sub DrawerLi_ReSenderId(Fid As Integer, id As Integer, r As Rect, img As ImageSource) Handles DY.ReSenderId, TY.ReSenderId, ZH.ReSenderId, TP.ReSenderId
        For Each it As DrawerLi In Dbox.Children
            If it.Id = Fid Then
                Dim tp As Rect = r
                ' r arrives relative to its section, so the section's offset inside the drawer is
                ' added; for example, X 10 in a section at (0, 72) becomes X 10, Y r.Y + 72.
                tp.X += it.TranslatePoint(New Point(0, 0), Me).X
                tp.Y += it.TranslatePoint(New Point(0, 0), Me).Y
                RaiseEvent ReSenderId(Fid, id, tp, img)
            End If
        Next
    End Sub
    Private Sub LoadDY()
        DY.Li.Add(New DLLi With {.id = 1, .Nm = "单元格", .Pic = New BitmapImage(New Uri("pack://application:,,,/QuaraLor;component/Resources/huimige.png"))})
        DY.Load()
    End Sub
    Private Sub LoadZH()
        ZH.Li.Add(New DLLi With {.id = 1, .Nm = "单元格", .Pic = New BitmapImage(New Uri("pack://application:,,,/QuaraLor;component/Resources/bishun.png"))})
        ZH.Load()
    End Sub
End Class
