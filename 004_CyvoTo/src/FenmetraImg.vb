Imports fs = System.Windows.Media

Namespace CyvoTo

''' <summary>
''' 工具箱图片操作类
''' </summary>
Public Class IMG
End Class
''' <summary>
''' imgAction declares no members; it exposes only what Object provides.
''' </summary>
Public Class imgAction

End Class

End Namespace
