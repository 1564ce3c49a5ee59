Imports System.Windows

''' <summary>
''' Pnum starts at 1 and Dli starts empty, so the caller must add every cell.
''' </summary>
Public Class DragList
    Public Pnum As Integer = 1
    Public Dli As New List(Of DragCell)
End Class
''' <summary>
''' A new cell defaults to a 100 by 100 Size and a 50 by 50 Csize at the origin, with empty text and
''' Tshow off.
''' </summary>
Public Class DragCell
    Public Size As New Size(100, 100)
    Public Csize As New Size(50, 50)
    Public DGrid As String = "米字格"
    Public Point As New Point(0, 0)
    Public Content As String = ""
    Public Title As String = ""
    Public Tshow As Boolean = False
End Class
Public Class Data
    Property Key As String = "Data"
    Property Con As String = ""
End Class
Public Class E_Logo
    ''' <summary>
    ''' This is a WPF pack URI, which points to a resource built into the application assembly.
    ''' </summary>
    Public Property Img As String = "pack://application:,,,/Resources/Elogo.png"
    Public Property Size As New Size(60, 60)
    Public Property Point As New Point(100, 20)
    Public Property IsShow As Boolean = True
End Class
