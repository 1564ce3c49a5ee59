' Raises a control above its Canvas siblings by setting its ZIndex to the highest child ZIndex
' plus one, so 0, 3, 1 gives 4. A control whose parent is not a Canvas is ignored.
Imports System.Windows
Imports System.Windows.Controls
Namespace CyvoTo
Public Class 层控制
    Public Shared Sub 最高层(控件 As Object)
        Dim Panel As Canvas = TryCast(控件.Parent, Canvas)
        If Panel Is Nothing Then
            Return
        End If
        Dim childs = Panel.Children.OfType(Of UIElement)()
        If childs.Count <= 0 Then
            Return
        End If
        Dim maxZ = childs.Select(Function(x) Panel.GetZIndex(x)).Max()
        Panel.SetZIndex(控件, maxZ + 1)
    End Sub
End Class
End Namespace
