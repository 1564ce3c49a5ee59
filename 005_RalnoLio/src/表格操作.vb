' Bundles a row, its target and a hint; 赋值 sets all three, blanking the hint when omitted.
Imports CyvoTo

Public Class 表格操作
    Property 行 As 模板.行 = New 模板.行
    Property 目标 As 模板.操作对象 = 模板.操作对象.表格
    Property 提示 As String = ""
    Sub 赋值(L As 模板.行, M As 模板.操作对象, Optional T As String = "")
        行 = L
        目标 = M
        提示 = T
    End Sub
End Class
