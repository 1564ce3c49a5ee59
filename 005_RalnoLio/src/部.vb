' Six parallel record classes, each pairing a string Z with an S of its own type and a timestamp
' T.
Imports CyvoTo

Public Class 部
    Property Z As String = ""
    Property S As New 部首字
    ''' <summary>
    ''' Now is evaluated per instance, so T holds each object's creation time.
    ''' </summary>
    Property T As DateTime = Now
End Class
Public Class 笔
    Property Z As String = ""
    Property S As New 笔画字
    Property T As DateTime = Now
End Class
Public Class 势
    Property Z As String = ""
    Property S As New 笔势字
    Property T As DateTime = Now
End Class
Public Class 手
    Property Z As String = ""
    Property S As New 手写字
    Property T As DateTime = Now
End Class
Public Class 解
    Property Z As String = ""
    Property S As New 解析字
    Property T As DateTime = Now
End Class
Public Class 散
    Property Z As String = ""
    Property S As New 散点字
    Property T As DateTime = Now
End Class
