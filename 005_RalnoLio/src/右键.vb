' Holds a context menu's button list. Each 按钮 carries a number, level, software edition, name,
' icon, parent name and two flags.
Imports CyvoTo

Public Class 右键
    Public Property 列表 As List(Of 右键.按钮) = New List(Of 右键.按钮)
    Public Class 按钮
        Public Property 编号 As Integer = -1
        Public Property 层级 As Integer = 0
        Public Property 版本 As 软件版本 = 软件版本.标准版
        Public Property 名称 As String = ""
        Public Property 图标 As String = ""
        Public Property 父名 As String = ""

        Public Property 点击 As Boolean = False

        Public Property Shift As Boolean = True
    End Class
End Class
