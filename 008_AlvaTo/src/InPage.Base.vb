Partial Public Class InPage
    Inherits System.Windows.Controls.UserControl

End Class
