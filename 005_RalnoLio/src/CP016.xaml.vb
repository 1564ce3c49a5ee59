' Code-behind partial class exposing one 行 object, created with each instance.
Imports CyvoTo
Imports FenmetraControls
Imports 展示
Imports 模板

Public Class CP016
    Public Property 行 As New 行
End Class
