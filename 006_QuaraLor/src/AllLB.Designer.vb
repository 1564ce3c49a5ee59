Imports System.Windows.Controls

Partial Public Class DrawerLi
    Inherits UserControl

End Class
Partial Public Class pianPick
    Inherits UserControl

End Class
