''' <summary>
''' What the drag layer (ED_Drag) of an element lets the mouse do: setDZ shows the handles that fit.
''' </summary>
Public Enum DragZoom
    拖动缩放
    仅拖动
    仅缩放
    等比缩放
    仅删除
    不显示
    无操作
    锁定分层
    移动
    缩放
    弹性放大
    ''' <summary>The standard drag layer, the same as 拖动缩放.</summary>
    标准 = 拖动缩放
End Enum

''' <summary>
''' The drag layer's settings written in XAML (ED_SVG sets ED_Drag.Dv to one).
''' </summary>
Public Class ED_Drag_Data
    Inherits ED_Drag.Dvalue
End Class
