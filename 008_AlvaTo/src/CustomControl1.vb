Imports System.Windows
Imports System.Windows.Controls

Public Class CustomControl1
    Inherits Control
    Shared Sub New()
        ' This OverrideMetadata call tells the system that this element wants to provide a style that is different than its base class.
        DefaultStyleKeyProperty.OverrideMetadata(GetType(CustomControl1), New FrameworkPropertyMetadata(GetType(CustomControl1)))

    End Sub

End Class
