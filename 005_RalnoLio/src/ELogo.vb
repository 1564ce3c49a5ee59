' Holds the logo's image source, size, position and visibility, which 标注.转图片库 turns into a page
' picture.
Imports System.Windows

Public Class Elogo
    Public Property Img As String = "/RalnoLio;component/Resources/Elogo.png"
    Public Property Size As Size = New Size(38, 50)
    Public Property Point As Point = New Point(70, 10)
    Public Property IsShow As Boolean = True

End Class
