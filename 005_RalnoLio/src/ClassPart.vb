' Describes one layout element's numbering, ownership, geometry, rotation and locked edges with a
' margin. 分解编号 splits the packed 编号 into page, group, row and column fields, so call it after
' setting 编号.
Imports System.Windows

Public Class 基件
    Public Property 名称 As String = ""
    Public Property 页码 As Int64 = 1
    Public Property 组号 As Int64 = 1
    Public Property 行号 As Int64 = 1
    Public Property 列号 As Int64 = 1
    Public Property 编号 As Int64 = 1
    Public Property 从属 As 模板.从属类型 = 模板.从属类型.固定
    Public Property 为模 As Boolean = False
    Public Property 边界 As New 锁定边界
    Public Property 坐标 As New Point(0, 0)
    Public Property 尺寸 As New Size(56, 56)
    Public Property 矩阵 As New 矩阵排列
    Public Property 角度 As Double = 0

    Public Property 扩展 As New 模板.页码扩展

    Public Property 关联 As New 模板.关联组

    ''' <summary>
    ''' Overwrites 页码, 组号, 行号 and 列号 with the parts that CyvoTo.数据.编号 extracts from 编号.
    ''' </summary>
    Public Sub 分解编号()
        With New CyvoTo.数据.编号
            .分解(编号)
            页码 = .页
            组号 = .组
            行号 = .行
            列号 = .列
        End With
    End Sub
    ''' <summary>
    ''' Returns the result of CyvoTo.数据.编号.行号 for 编号, typed Object because no return type is
    ''' declared.
    ''' </summary>
    Public Function 控件编号()
        Return New CyvoTo.数据.编号().行号(编号)
    End Function

    Public Class 锁定边界
        Public Property 左 As Boolean = True
        Public Property 上 As Boolean = True
        Public Property 右 As Boolean = False
        Public Property 下 As Boolean = False
        Public Property 值 As New Thickness(10) '说明：负值仅在横纵对称边界时使用，其余情况取绝对值
        ''' <summary>
        ''' Writes each flag as 1 or 0, comma-separated, then === and the margin text, so the
        ''' defaults begin with 1,1,0,0===.
        ''' </summary>
        Public Function [ToString]()
            Return IIf(左, 1, 0) & "," & _
                   IIf(上, 1, 0) & "," & _
                   IIf(右, 1, 0) & "," & _
                   IIf(下, 1, 0) & "===" & 值.ToString
        End Function
    End Class
End Class
