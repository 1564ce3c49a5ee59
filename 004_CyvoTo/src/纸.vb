Imports System.Windows

Namespace CyvoTo
Public Class 纸
    Enum 单位
        厘米
        毫米
        像素
        英寸
    End Enum
    Enum 纸型
        A3
        A4
        A5
        B5
        K8
        K16
        自定义
    End Enum
    Property 纸张 As 纸型 = 纸型.A4
    ''' <summary>
    ''' Width and height are in the unit named by 标准, which defaults to 毫米.
    ''' </summary>
    Property 尺寸 As Size = New Size(210, 296)
    Property 标准 As 单位 = 单位.毫米
    Property 像素 As Size = New Size(1, 1)
End Class
End Namespace
