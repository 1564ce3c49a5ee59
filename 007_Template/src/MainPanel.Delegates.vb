Imports CyvoTo
Imports RalnoLio

' The delegate types MainPanel's events and its Dispatcher calls are declared with.
Partial Public Class MainPanel
    Public Delegate Sub 返回指令EventHandler(事件 As 模板.单元事件, 内容 As 模板.事件内容)
    Public Delegate Sub 返回操作EventHandler(指令 As 模板.操作类型, 控件 As 模板.控件)
    Public Delegate Sub RePrEventHandler(s As String)
    Public Delegate Sub RePnumEventHandler(i As Integer)
    Public Delegate Sub ReActionEventHandler(a As String, s As String)
    Public Delegate Sub RecardEventHandler(Cs As CardLI)
    Public Delegate Sub ReEveEventHandler(s As Boolean)
    Public Delegate Sub RePageEventHandler(n As Object, i As Object)
    Public Delegate Sub HanziHandler(汉 As Card, 状态 As Dbconn.读取状态)
    Public Delegate Sub RunHandler(数据 As String, 目标 As 模板.操作对象)
    Public Delegate Sub 委托(事件 As 模板.单元事件, 内容 As 模板.事件内容)
End Class
