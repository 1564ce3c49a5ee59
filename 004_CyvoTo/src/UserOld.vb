Imports CyvoTo

Namespace CyvoTo
''' <summary>
''' Older set of User properties; every string here defaults to empty, while User leaves WeixinId
''' and Succ as Nothing.
''' </summary>
Public Class UserOld
    Public Property SoftId As String = ""
    Public Property SoftMac As String = ""
    Public Property Bind As String = ""
    Public Property WeixinId As String = ""
    Public Property Vip As String = ""
    Public Property Succ As String = ""
    Public Property Allow As String = ""
    ''' <summary>
    ''' Defaults to the current Unix seconds at construction.
    ''' </summary>
    Public Property Ux As Long = Unix.bo(0)
    Public Property LY As Integer = 0
    Public Property SY As Boolean = False
    Public Property LT As Long = 0
    Public Property ST As Integer = 0


End Class
End Namespace
