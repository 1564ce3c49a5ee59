' Nests seven delegate types in the partial UserControl FixBox: two take a CyvoTo.Card, others
' take strings, a Boolean, a key with an object, a Thickness, or a 模板 event and its content.
Imports CyvoTo

Partial Public Class FixBox
    Inherits System.Windows.Controls.UserControl

    Public Delegate Sub HanziHandler(h As CyvoTo.Card)
    Public Delegate Sub ReActionEventHandler(Act As String, msg As String)
    Public Delegate Sub ReEveEventHandler(b As Boolean)
    Public Delegate Sub ReObjEventHandler(k As String, o As Object)
    Public Delegate Sub ReWorkAreaEventHandler(W As System.Windows.Thickness)
    Public Delegate Sub RecardEventHandler(C As CyvoTo.Card)
    Public Delegate Sub 返回指令EventHandler(ByVal 指令 As 模板.单元事件, ByVal 编号 As 模板.事件内容)
End Class
