''' <summary>
''' Which functions (支持纸张, 笔画笔顺 …) each kind of user may use: per function (单项) one setting for
''' home users (家庭) and one for institutions (机构), each open (可用), closed (禁用) or open with a note
''' of its own (自定, 内容). The table (开放) is built and saved by the template generator.
''' </summary>
Public Class 样式
    Public Enum 权限
        可用
        禁用
        自定
    End Enum

    Public Class 许可
        Public Property 开放 As 权限 = 权限.可用
        Public Property 内容 As String = ""
    End Class

    Public Class 单项
        Public Property 名称 As String = ""
        Public Property 有效 As Boolean = True
        Public Property 家庭 As New 许可
        Public Property 机构 As New 许可
    End Class

    Public Class 开放
        Public Property 列表 As New List(Of 单项)
    End Class
End Class

''' <summary>
''' The user permissions the generator's window imports (RalnoLio.用户权限); the table itself is a
''' 样式.开放.
''' </summary>
Public Class 用户权限
End Class
