Imports System.Windows.Controls
Partial Public Class Test

End Class
