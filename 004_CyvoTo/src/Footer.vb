' Holds five named text slots, each a Footer pairing display text with a visibility flag; the
' constructor fills every slot with default text and shows all of them.
Namespace CyvoTo
Public Class Footers
    Public Property MainHeader As Footer
    Public Property SuboHeader As Footer
    Public Property PageFooter As Footer
    Public Property PageCoder As Footer
    Public Property PageUrl As Footer
    Sub New()
        MainHeader = New Footer With {.Text = "易字帖 专业的字帖生成打印软件", .IsShow = True}
        SuboHeader = New Footer With {.Text = "专业的字帖生成打印软件", .IsShow = True}
        PageFooter = New Footer With {.Text = "『易字帖』", .IsShow = True}
        PageCoder = New Footer With {.Text = "X/Y", .IsShow = True}
        PageUrl = New Footer With {.Text = "http://www.copybook.example", .IsShow = True}
    End Sub
End Class

''' <summary>
''' A Footer created without initializers is shown with empty text.
''' </summary>
Public Class Footer
    Public Property Text As String = ""
    Public Property IsShow As Boolean = True
End Class
End Namespace
