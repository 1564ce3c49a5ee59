Namespace CyvoTo
''' <summary>
''' Property bag with defaults; Bind holds its flag as the text "false" rather than as a Boolean.
''' </summary>
Public Class User
    Public Property SoftId As String = ""
    Public Property SoftMac As String = ""
    Public Property Bind As String = "false"
    Public Property WeixinId As String
    Public Property Succ As String
    Public Property Vtype As 软件版本 = 软件版本.基础版
    ''' <summary>
    ''' Defaults to the current Unix seconds, computed when each instance is created.
    ''' </summary>
    Public Property Ux As Long = Unix.bo(0)
    Public Property Allow As String = ""
    Public Property Vip As String = ""
    Public Property Other As String = ""
    Public Property ST As Integer = 0
    Public Property Msg As String = ""
    Public Property MyVer As Integer = 0
    Public Property PubVer As String = ""

End Class
End Namespace
