''' <summary>
''' Six independent Boolean flags, all off by default, one for each synchronization scope from row
''' up to page.
''' </summary>
Public Class 同步规则
    Public Property 整行同步 As Boolean = False
    Public Property 整列同步 As Boolean = False
    Public Property 跨行同步 As Boolean = False
    Public Property 整格同步 As Boolean = False
    Public Property 整组同步 As Boolean = False
    Public Property 跨页同步 As Boolean = False
End Class
