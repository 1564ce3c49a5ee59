' Defines Mdlg subclasses that carry extra geometry and quantity data. DNO and 结构 override SetNsa,
' which first checks that C or Rect is set and only then builds a list of Geo_Rectz.
Imports System
Imports System.Windows
Imports System.Data.SqlClient
Imports System.Collections.Generic

Public Class NW
    Inherits Mdlg
    Public Cos() As Double
    Public Sins() As Double
    Public Pis() As Double
    Public Rust_list As List(Of RustRect)
End Class


Public Class DNO
    Inherits Mdlg

    Private _I As Integer

    Public Property 夹层面积 As Double

    Public Property 夹层方数 As Double


    ''' <summary>
    ''' The ! suffix makes Bl a Single, initialised to 1.
    ''' </summary>
    Public Property Bl! = 1
    Public Property 张数 As Double
    Public Property 板张数 As Double

    Public Overridable Shadows Property DB As DataBase

    Public Property 木骨线数量 As Integer
    Public Property KouMu As Integer = -1
    ''' <summary>
    ''' Shadows hides the base MDL, so code holding a Mdlg reference still reaches the base member.
    ''' </summary>
    Public Shadows Property MDL As Mdl

    ''' 上方皮数
    Public Property Pu_上方 As Double
    Public Property Pu_下 As Double
    Public Property Xi_牛牯1 As Double
    Public Property Xi_牛牯2 As Double


    Public Property Cross As Geo_CrossRectz
    Public Property ZL As List(Of Geo_Rectz)
    Public Property XL As List(Of Geo_Rectz)
    Public Property Gzu As List(Of LsNO)

    Public Overrides Sub SetNsa()
        If C Is Nothing Then Exit Sub
        ' With C.Y2 = 100 and 小面距离 = 5, the fourth argument is 100 − 1 − 5 = 94.
        Dim D As New Geo_Rectz(C.Z1, Z.Y + 小面距离, C.Z2 - Z.Z, C.Y2 - 1 - 小面距离)
        Dim a As New List(Of Geo_Rectz)

        a.Add(D)
    End Sub
    Public Overrides Sub ZL_Line()

    End Sub
End Class


Public Class 结构
    Inherits Mdlg

    Public Shadows Property MDL As Mdl

    Public Overrides Sub SetNsa()
        If Me.Rect Is Nothing Then Return
        Dim a As New List(Of Geo_Rectz)

#Region "隔栅仔"

#End Region
    End Sub


End Class
