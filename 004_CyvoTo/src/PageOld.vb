' Plain data holders for page settings: PageOld carries one page's layout, writing, font and
' content settings with their defaults, Spage pairs a PageOld with a string id and a Long value,
' and PageNum and ComboLi are small id/text records. None of the types has logic; all defaults are
' set as each instance is created.
Imports System.Windows
Imports System.Windows.Media

Namespace CyvoTo
Public Class PageOld
    ''' <summary>
    ''' Each PageOld gets its own new list here and for CardLi, so pages never share ActiveKey or
    ''' card lists.
    ''' </summary>
    Property ActiveKey As List(Of String) = New List(Of String)
    Property [Type] As String = "Auto"
    Property Style As String = ""
    Property Paper As String = ""
    Property Ftyp As String = "baxing"
    Property Snum As Integer = 0
    Property Psize As Size = New Size(100, 100)
    Property Pfx As String = "纵向"
    Property Tool As String = "硬笔"
    Property Shuti As String = "楷书"
    Property Dige As String = "回字格"
    Property Shuxie As String = "横向书写"
    Property XYN As New Size(5, 6)
    Property LTG As New Size(0, 0)
    Property Eli As String = ""
    Property Sli As String = ""
    Property Csize As Size = New Size(60, 50)
    Property Ziyang As String = "实心字"

    Property Fsize As Double = 50
    Property Content As String = "白日依山尽黄河入海流欲穷千里目更上一层楼"
    ''' <summary>
    ''' Every new PageOld loads this font file from the application base directory; without it the
    ''' system's 楷体 stands in.
    ''' </summary>
    Property Font As FontFamily = If(Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\硬楷.TTF").FirstOrDefault(), New FontFamily("楷体"))
    Property Padding As Thickness
    Property CardLi As List(Of Card) = New List(Of Card)
End Class

Public Class Spage
    Property Pid As String
    Property Otime As Long
    ''' <summary>
    ''' Each new Spage builds its own PageOld, which also means loading the font file again.
    ''' </summary>
    Property Page As New PageOld
End Class

Public Class PageNum
    Public Property ID As Integer
    Public Property Info As String
End Class

Public Class ComboLi
    Public Property Id As Integer = 72
    Public Property Key As String = ""
    Property Val As String = "低"

End Class

End Namespace
