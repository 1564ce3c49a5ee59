Imports Newtonsoft.Json

''' <summary>
''' A module: a group of page elements (控件库) kept as one reusable piece, with its parameters 参 (its
''' size is 参.列数 × 参.行数 pixels, its copies laid out over 参.行列). A page holds it as one 模组 element
''' whose data is this object's JSON.
''' </summary>
Public Class 模块
    Inherits 基件

    Public Property 参 As New 模板.行
    Public Property 控件库 As New List(Of 模板.控件)

    ''' <summary>The module's row parameters, the same object as 参.</summary>
    <JsonIgnore>
    Public Property 行 As 模板.行
        Get
            Return 参
        End Get
        Set(value As 模板.行)
            参 = value
        End Set
    End Property

    ''' <summary>Makes a module of the elements of page M with the parameters 参 (its 编号 and place).</summary>
    Public Shared Function 板转块(M As 模板, 参 As 模板.行) As 模块
        Return New 模块 With {.参 = 参, .编号 = 参.编号, .坐标 = 参.坐标, .尺寸 = New Size(参.列数, 参.行数),
            .控件库 = New List(Of 模板.控件)(M.控件库)}
    End Function
End Class
