' Holds two private subs for drag values and points, both empty, so calls have no effect.
Imports System.Windows

Class ED_LINE

    Private Sub DG_ReDv(V As ED_Drag.Dvalue, 提示 As String)
    End Sub
    Private Sub DG_返回位移(P As Point)
        '移动时参数
    End Sub
End Class
