' Portrait and landscape sizes of one paper, filled by 打印纸's size functions.
Imports System.Windows

Namespace CyvoTo
Public Class 纸张
    Property 纵向 As Size = New Size(1, 1)
    Property 横向 As Size = New Size(1, 1)
End Class
End Namespace
