' A WPF page that keeps a reference to the window hosting it, set and read through ParentWin.
Imports System.Windows
Public Class BasePage
    Inherits System.Windows.Controls.Page
    Private _parentWindow As Window
    Public Property ParentWin() As Window
        Get
            Return _parentWindow
        End Get
        Set(ByVal value As Window)
            _parentWindow = value
        End Set
    End Property
End Class
