''' <summary>
''' An empty window type that adds no members to MoluControls.WindowBase.
''' </summary>
Public Class PageSetting
    Inherits MoluControls.WindowBase
End Class
